Namespace DesignerUI
Partial Class ForeignKeyOptionsForm
    Inherits TagBinderBase

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Windows Form Designer generated code "
    Friend _components As System.ComponentModel.IContainer
    Friend WithEvents FieldSettings As GalvaVik.DesignerUI.LineEditorControl
    Friend WithEvents FieldSelector As System.Windows.Forms.ComboBox
    Friend WithEvents QuerySelector As System.Windows.Forms.ComboBox
    Friend WithEvents FieldLabel As System.Windows.Forms.Label
    Friend WithEvents QueryLabel As System.Windows.Forms.Label
    Friend WithEvents ForeignKeyLabel As System.Windows.Forms.Label
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents DisplayForeignKeysLink As System.Windows.Forms.LinkLabel
    Friend WithEvents ViewStateCheckBox As System.Windows.Forms.CheckBox
#End Region

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.FieldSettings = New GalvaVik.DesignerUI.LineEditorControl()
        Me.FieldSelector = New System.Windows.Forms.ComboBox()
        Me.QuerySelector = New System.Windows.Forms.ComboBox()
        Me.FieldLabel = New System.Windows.Forms.Label()
        Me.QueryLabel = New System.Windows.Forms.Label()
        Me.ForeignKeyLabel = New System.Windows.Forms.Label()
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me._components)
        Me.DisplayForeignKeysLink = New System.Windows.Forms.LinkLabel()
        Me.ViewStateCheckBox = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'FieldSettings
        '
        Me.FieldSettings.Name = "FieldSettings"
        Me.FieldSettings.Location = New System.Drawing.Point(8, 8)
        Me.FieldSettings.Size = New System.Drawing.Size(320, 96)
        Me.FieldSettings.TabIndex = 0
        Me.Controls.Add(Me.FieldSettings)
        '
        'FieldSelector
        '
        Me.FieldSelector.Name = "FieldSelector"
        Me.FieldSelector.Location = New System.Drawing.Point(8, 110)
        Me.FieldSelector.Size = New System.Drawing.Size(320, 20)
        Me.FieldSelector.TabIndex = 1
        Me.Controls.Add(Me.FieldSelector)
        '
        'QuerySelector
        '
        Me.QuerySelector.Name = "QuerySelector"
        Me.QuerySelector.Location = New System.Drawing.Point(8, 136)
        Me.QuerySelector.Size = New System.Drawing.Size(320, 20)
        Me.QuerySelector.TabIndex = 2
        Me.Controls.Add(Me.QuerySelector)
        '
        'FieldLabel
        '
        Me.FieldLabel.Name = "FieldLabel"
        Me.FieldLabel.Location = New System.Drawing.Point(8, 162)
        Me.FieldLabel.Size = New System.Drawing.Size(320, 20)
        Me.FieldLabel.TabIndex = 3
        Me.FieldLabel.Text = "Field"
        Me.Controls.Add(Me.FieldLabel)
        '
        'QueryLabel
        '
        Me.QueryLabel.Name = "QueryLabel"
        Me.QueryLabel.Location = New System.Drawing.Point(8, 188)
        Me.QueryLabel.Size = New System.Drawing.Size(320, 20)
        Me.QueryLabel.TabIndex = 4
        Me.QueryLabel.Text = "Query"
        Me.Controls.Add(Me.QueryLabel)
        '
        'ForeignKeyLabel
        '
        Me.ForeignKeyLabel.Name = "ForeignKeyLabel"
        Me.ForeignKeyLabel.Location = New System.Drawing.Point(8, 214)
        Me.ForeignKeyLabel.Size = New System.Drawing.Size(320, 20)
        Me.ForeignKeyLabel.TabIndex = 5
        Me.ForeignKeyLabel.Text = "Foreign Key"
        Me.Controls.Add(Me.ForeignKeyLabel)
        '
        'DisplayForeignKeysLink
        '
        Me.DisplayForeignKeysLink.Name = "DisplayForeignKeysLink"
        Me.DisplayForeignKeysLink.Location = New System.Drawing.Point(8, 240)
        Me.DisplayForeignKeysLink.Size = New System.Drawing.Size(320, 20)
        Me.DisplayForeignKeysLink.TabIndex = 6
        Me.DisplayForeignKeysLink.Text = "Display Foreign Keys"
        Me.Controls.Add(Me.DisplayForeignKeysLink)
        '
        'ViewStateCheckBox
        '
        Me.ViewStateCheckBox.Name = "ViewStateCheckBox"
        Me.ViewStateCheckBox.Location = New System.Drawing.Point(8, 266)
        Me.ViewStateCheckBox.Size = New System.Drawing.Size(320, 20)
        Me.ViewStateCheckBox.TabIndex = 7
        Me.ViewStateCheckBox.Text = "View State"
        Me.Controls.Add(Me.ViewStateCheckBox)
        '
        'ForeignKeyOptionsForm
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 300)
        Me.Name = "ForeignKeyOptionsForm"
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace
