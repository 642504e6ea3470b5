Namespace DesignerUI.FieldEditor

    Partial Class TablePropertiesPage
        Inherits UserControl

        'UserControl overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (Components Is Nothing) Then
                    Components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Friend Components As System.ComponentModel.IContainer
        Friend WithEvents PropertiesPageTabPanel As Panel

        Friend WithEvents QueryTabPage As TabPage
        Friend WithEvents DisplayTabPage As TabPage
        Friend WithEvents FormatTabPage As TabPage
        Friend WithEvents KeysTab As TabPage
        Friend WithEvents ConstraintsTab As TabPage
        Friend WithEvents TablePropertiesTabs As TabControl
        Friend WithEvents QueryPageHost As FieldPropertiesPanel
        Friend WithEvents DisplayPageHost As FieldPropertiesPanel
        Friend WithEvents DeleteButton As Button
        Friend WithEvents EditButton As Button
        Friend WithEvents NewButton As Button
        Friend WithEvents KeyLinkField As LinkLabel
        Friend WithEvents KeyLabelField As Label
        Friend WithEvents NewTip As InfoIconControl


        Public Sub New()
            MyBase.New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Components = New System.ComponentModel.Container()
            Me.PropertiesPageTabPanel = New Panel()
            Me.QueryTabPage = New TabPage()
            Me.DisplayTabPage = New TabPage()
            Me.FormatTabPage = New TabPage()
            Me.KeysTab = New TabPage()
            Me.ConstraintsTab = New TabPage()
            Me.TablePropertiesTabs = New TabControl()
            Me.DeleteButton = New Button()
            Me.EditButton = New Button()
            Me.NewButton = New Button()
            Me.KeyLinkField = New LinkLabel()
            Me.KeyLabelField = New Label()
            Me.NewTip = New InfoIconControl()
            Me.SuspendLayout()
            '
            'PropertiesPageTabPanel
            '
            Me.PropertiesPageTabPanel.Name = "PropertiesPageTabPanel"
            Me.PropertiesPageTabPanel.Location = New System.Drawing.Point(8, 8)
            Me.PropertiesPageTabPanel.Size = New System.Drawing.Size(320, 96)
            Me.PropertiesPageTabPanel.TabIndex = 0
            Me.Controls.Add(Me.PropertiesPageTabPanel)
            '
            'QueryTabPage
            '
            Me.QueryTabPage.Name = "QueryTabPage"
            Me.QueryTabPage.Text = "Query Tab Page"
            Me.TablePropertiesTabs.Controls.Add(Me.QueryTabPage)
            '
            'DisplayTabPage
            '
            Me.DisplayTabPage.Name = "DisplayTabPage"
            Me.DisplayTabPage.Text = "Display Tab Page"
            Me.TablePropertiesTabs.Controls.Add(Me.DisplayTabPage)
            '
            'FormatTabPage
            '
            Me.FormatTabPage.Name = "FormatTabPage"
            Me.FormatTabPage.Text = "Format Tab Page"
            Me.TablePropertiesTabs.Controls.Add(Me.FormatTabPage)
            '
            'KeysTab
            '
            Me.KeysTab.Name = "KeysTab"
            Me.KeysTab.Text = "Keys Tab"
            Me.TablePropertiesTabs.Controls.Add(Me.KeysTab)
            '
            'ConstraintsTab
            '
            Me.ConstraintsTab.Name = "ConstraintsTab"
            Me.ConstraintsTab.Text = "Constraints Tab"
            Me.TablePropertiesTabs.Controls.Add(Me.ConstraintsTab)
            '
            'TablePropertiesTabs
            '
            Me.TablePropertiesTabs.Name = "TablePropertiesTabs"
            Me.TablePropertiesTabs.Location = New System.Drawing.Point(8, 110)
            Me.TablePropertiesTabs.Size = New System.Drawing.Size(320, 96)
            Me.TablePropertiesTabs.TabIndex = 1
            Me.Controls.Add(Me.TablePropertiesTabs)
            '
            'DeleteButton
            '
            Me.DeleteButton.Name = "DeleteButton"
            Me.DeleteButton.Location = New System.Drawing.Point(8, 212)
            Me.DeleteButton.Size = New System.Drawing.Size(90, 24)
            Me.DeleteButton.TabIndex = 2
            Me.DeleteButton.Text = "Delete"
            Me.Controls.Add(Me.DeleteButton)
            '
            'EditButton
            '
            Me.EditButton.Name = "EditButton"
            Me.EditButton.Location = New System.Drawing.Point(8, 242)
            Me.EditButton.Size = New System.Drawing.Size(90, 24)
            Me.EditButton.TabIndex = 3
            Me.EditButton.Text = "Edit"
            Me.Controls.Add(Me.EditButton)
            '
            'NewButton
            '
            Me.NewButton.Name = "NewButton"
            Me.NewButton.Location = New System.Drawing.Point(8, 272)
            Me.NewButton.Size = New System.Drawing.Size(90, 24)
            Me.NewButton.TabIndex = 4
            Me.NewButton.Text = "New"
            Me.Controls.Add(Me.NewButton)
            '
            'KeyLinkField
            '
            Me.KeyLinkField.Name = "KeyLinkField"
            Me.KeyLinkField.Location = New System.Drawing.Point(8, 302)
            Me.KeyLinkField.Size = New System.Drawing.Size(320, 20)
            Me.KeyLinkField.TabIndex = 5
            Me.KeyLinkField.Text = "Key"
            Me.Controls.Add(Me.KeyLinkField)
            '
            'KeyLabelField
            '
            Me.KeyLabelField.Name = "KeyLabelField"
            Me.KeyLabelField.Location = New System.Drawing.Point(8, 328)
            Me.KeyLabelField.Size = New System.Drawing.Size(320, 20)
            Me.KeyLabelField.TabIndex = 6
            Me.KeyLabelField.Text = "Key"
            Me.Controls.Add(Me.KeyLabelField)
            '
            'NewTip
            '
            Me.NewTip.Name = "NewTip"
            Me.NewTip.Location = New System.Drawing.Point(8, 354)
            Me.NewTip.Size = New System.Drawing.Size(16, 16)
            Me.NewTip.TabIndex = 7
            Me.Controls.Add(Me.NewTip)
            '
            'TablePropertiesPage
            '
            Me.QueryPageHost = New FieldPropertiesPanel()
            Me.QueryPageHost.Name = "QueryPageHost"
            Me.QueryPageHost.Location = New System.Drawing.Point(8, 376)
            Me.QueryPageHost.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.QueryPageHost)
            Me.DisplayPageHost = New FieldPropertiesPanel()
            Me.DisplayPageHost.Name = "DisplayPageHost"
            Me.DisplayPageHost.Location = New System.Drawing.Point(8, 478)
            Me.DisplayPageHost.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.DisplayPageHost)
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 384)
            Me.Name = "TablePropertiesPage"
            Me.ResumeLayout(False)
        End Sub
    End Class

End Namespace
