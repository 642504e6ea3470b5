Namespace DesignerUI.FieldEditor

    Partial Class TableSettingsPage
        Inherits UserControl

        'UserControl overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                Dim className As String = Me.GetType().ToString()
                HandlerRegistry.Unregister(className)

                If Not (Components Is Nothing) Then
                    Components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Friend Components As System.ComponentModel.IContainer

        Friend WithEvents PageHost As Panel
        Friend WithEvents QueryPageField As QueryDesignerControl
        Friend WithEvents DisplayPageField As FieldPropertiesPanel
        Friend WithEvents PageTabs As Crownwood.DotNetMagic.Controls.TabControl
        Friend WithEvents QueryTab As Crownwood.DotNetMagic.Controls.TabPage
        Friend WithEvents DisplayTab As Crownwood.DotNetMagic.Controls.TabPage


        Public Sub New()
            MyBase.New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Components = New System.ComponentModel.Container()
            Me.PageHost = New Panel()
            Me.PageTabs = New Crownwood.DotNetMagic.Controls.TabControl()
            Me.QueryTab = New Crownwood.DotNetMagic.Controls.TabPage()
            Me.DisplayTab = New Crownwood.DotNetMagic.Controls.TabPage()
            Me.SuspendLayout()
            '
            'PageHost
            '
            Me.PageHost.Name = "PageHost"
            Me.PageHost.Location = New System.Drawing.Point(8, 8)
            Me.PageHost.Size = New System.Drawing.Size(320, 96)
            Me.PageHost.TabIndex = 0
            Me.Controls.Add(Me.PageHost)
            '
            'PageTabs
            '
            Me.PageTabs.Name = "PageTabs"
            Me.PageTabs.Location = New System.Drawing.Point(8, 110)
            Me.PageTabs.Size = New System.Drawing.Size(320, 96)
            Me.PageTabs.TabIndex = 1
            Me.Controls.Add(Me.PageTabs)
            '
            'QueryTab
            '
            Me.QueryTab.Name = "QueryTab"
            Me.QueryTab.Text = "Query Tab"
            Me.PageTabs.Controls.Add(Me.QueryTab)
            '
            'DisplayTab
            '
            Me.DisplayTab.Name = "DisplayTab"
            Me.DisplayTab.Text = "Display Tab"
            Me.PageTabs.Controls.Add(Me.DisplayTab)
            '
            'TableSettingsPage
            '
            Me.QueryPageField = New QueryDesignerControl(Me)
            Me.QueryPageField.Name = "QueryPageField"
            Me.QueryPageField.Location = New System.Drawing.Point(8, 212)
            Me.QueryPageField.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.QueryPageField)
            Me.DisplayPageField = New FieldPropertiesPanel()
            Me.DisplayPageField.Name = "DisplayPageField"
            Me.DisplayPageField.Location = New System.Drawing.Point(8, 314)
            Me.DisplayPageField.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.DisplayPageField)
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 220)
            Me.Name = "TableSettingsPage"
            Me.ResumeLayout(False)
        End Sub
    End Class

End Namespace
