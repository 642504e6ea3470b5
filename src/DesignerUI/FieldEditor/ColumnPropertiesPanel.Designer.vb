Namespace DesignerUI.FieldEditor

    Partial Class ColumnPropertiesPanel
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

        Friend WithEvents ColumnGroup As GroupBox
        Friend WithEvents DisplayNameHost As Panel
        Friend WithEvents DisplayNameField As TextBox
        Friend WithEvents DisplayNameLabelField As Label
        Friend WithEvents RelinkPanelHost As Panel
        Friend WithEvents WidthPanelHost As Panel
        Friend WithEvents MaximumWidthField As TextBox
        Friend WithEvents MaximumWidthLabelField As Label
        Friend WithEvents DefaultValuePanel As Panel
        Friend WithEvents DefaultValueField As TextBox
        Friend WithEvents DefaultValueLabelField As Label
        Friend WithEvents RelinkPicture As PictureBox
        Friend WithEvents DisplayNameCombo As ComboBox


        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Components = New System.ComponentModel.Container()
            Me.ColumnGroup = New GroupBox()
            Me.DisplayNameHost = New Panel()
            Me.DisplayNameField = New TextBox()
            Me.DisplayNameLabelField = New Label()
            Me.RelinkPanelHost = New Panel()
            Me.WidthPanelHost = New Panel()
            Me.MaximumWidthField = New TextBox()
            Me.MaximumWidthLabelField = New Label()
            Me.DefaultValuePanel = New Panel()
            Me.DefaultValueField = New TextBox()
            Me.DefaultValueLabelField = New Label()
            Me.RelinkPicture = New PictureBox()
            Me.DisplayNameCombo = New ComboBox()
            Me.SuspendLayout()
            '
            'ColumnGroup
            '
            Me.ColumnGroup.Name = "ColumnGroup"
            Me.ColumnGroup.Location = New System.Drawing.Point(8, 8)
            Me.ColumnGroup.Size = New System.Drawing.Size(320, 96)
            Me.ColumnGroup.TabIndex = 0
            Me.ColumnGroup.Text = "Column Group"
            Me.Controls.Add(Me.ColumnGroup)
            '
            'DisplayNameHost
            '
            Me.DisplayNameHost.Name = "DisplayNameHost"
            Me.DisplayNameHost.Location = New System.Drawing.Point(8, 110)
            Me.DisplayNameHost.Size = New System.Drawing.Size(320, 96)
            Me.DisplayNameHost.TabIndex = 1
            Me.Controls.Add(Me.DisplayNameHost)
            '
            'DisplayNameField
            '
            Me.DisplayNameField.Name = "DisplayNameField"
            Me.DisplayNameField.Location = New System.Drawing.Point(8, 212)
            Me.DisplayNameField.Size = New System.Drawing.Size(320, 20)
            Me.DisplayNameField.TabIndex = 2
            Me.Controls.Add(Me.DisplayNameField)
            '
            'DisplayNameLabelField
            '
            Me.DisplayNameLabelField.Name = "DisplayNameLabelField"
            Me.DisplayNameLabelField.Location = New System.Drawing.Point(8, 238)
            Me.DisplayNameLabelField.Size = New System.Drawing.Size(320, 20)
            Me.DisplayNameLabelField.TabIndex = 3
            Me.DisplayNameLabelField.Text = "Display Name"
            Me.Controls.Add(Me.DisplayNameLabelField)
            '
            'RelinkPanelHost
            '
            Me.RelinkPanelHost.Name = "RelinkPanelHost"
            Me.RelinkPanelHost.Location = New System.Drawing.Point(8, 264)
            Me.RelinkPanelHost.Size = New System.Drawing.Size(320, 96)
            Me.RelinkPanelHost.TabIndex = 4
            Me.Controls.Add(Me.RelinkPanelHost)
            '
            'WidthPanelHost
            '
            Me.WidthPanelHost.Name = "WidthPanelHost"
            Me.WidthPanelHost.Location = New System.Drawing.Point(8, 366)
            Me.WidthPanelHost.Size = New System.Drawing.Size(320, 96)
            Me.WidthPanelHost.TabIndex = 5
            Me.Controls.Add(Me.WidthPanelHost)
            '
            'MaximumWidthField
            '
            Me.MaximumWidthField.Name = "MaximumWidthField"
            Me.MaximumWidthField.Location = New System.Drawing.Point(8, 468)
            Me.MaximumWidthField.Size = New System.Drawing.Size(320, 20)
            Me.MaximumWidthField.TabIndex = 6
            Me.Controls.Add(Me.MaximumWidthField)
            '
            'MaximumWidthLabelField
            '
            Me.MaximumWidthLabelField.Name = "MaximumWidthLabelField"
            Me.MaximumWidthLabelField.Location = New System.Drawing.Point(8, 494)
            Me.MaximumWidthLabelField.Size = New System.Drawing.Size(320, 20)
            Me.MaximumWidthLabelField.TabIndex = 7
            Me.MaximumWidthLabelField.Text = "Maximum Width"
            Me.Controls.Add(Me.MaximumWidthLabelField)
            '
            'DefaultValuePanel
            '
            Me.DefaultValuePanel.Name = "DefaultValuePanel"
            Me.DefaultValuePanel.Location = New System.Drawing.Point(8, 520)
            Me.DefaultValuePanel.Size = New System.Drawing.Size(320, 96)
            Me.DefaultValuePanel.TabIndex = 8
            Me.Controls.Add(Me.DefaultValuePanel)
            '
            'DefaultValueField
            '
            Me.DefaultValueField.Name = "DefaultValueField"
            Me.DefaultValueField.Location = New System.Drawing.Point(8, 622)
            Me.DefaultValueField.Size = New System.Drawing.Size(320, 20)
            Me.DefaultValueField.TabIndex = 9
            Me.Controls.Add(Me.DefaultValueField)
            '
            'DefaultValueLabelField
            '
            Me.DefaultValueLabelField.Name = "DefaultValueLabelField"
            Me.DefaultValueLabelField.Location = New System.Drawing.Point(8, 648)
            Me.DefaultValueLabelField.Size = New System.Drawing.Size(320, 20)
            Me.DefaultValueLabelField.TabIndex = 10
            Me.DefaultValueLabelField.Text = "Default Value"
            Me.Controls.Add(Me.DefaultValueLabelField)
            '
            'RelinkPicture
            '
            Me.RelinkPicture.Name = "RelinkPicture"
            Me.RelinkPicture.Location = New System.Drawing.Point(8, 674)
            Me.RelinkPicture.Size = New System.Drawing.Size(16, 16)
            Me.RelinkPicture.TabIndex = 11
            Me.Controls.Add(Me.RelinkPicture)
            '
            'DisplayNameCombo
            '
            Me.DisplayNameCombo.Name = "DisplayNameCombo"
            Me.DisplayNameCombo.Location = New System.Drawing.Point(8, 696)
            Me.DisplayNameCombo.Size = New System.Drawing.Size(320, 21)
            Me.DisplayNameCombo.TabIndex = 12
            Me.Controls.Add(Me.DisplayNameCombo)
            '
            'ColumnPropertiesPanel
            '
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 640)
            Me.Name = "ColumnPropertiesPanel"
            Me.ResumeLayout(False)
        End Sub
    End Class

End Namespace
