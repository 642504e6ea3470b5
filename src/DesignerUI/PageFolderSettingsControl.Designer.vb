Namespace DesignerUI
Partial Class PageFolderSettingsControl
    Inherits PageCreationBaseStep

    Friend WithEvents PageFolderDialogField As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PageFolderBoxField As System.Windows.Forms.TextBox
    Friend WithEvents BrowseFolderButtonField As System.Windows.Forms.Button
    Friend WithEvents PageFolderLabelField As System.Windows.Forms.Label
    Friend WithEvents PageNameBoxField As System.Windows.Forms.TextBox
    Friend WithEvents PageNameLabelField As System.Windows.Forms.Label
    Friend WithEvents PageTypeLabelField As System.Windows.Forms.Label
    Friend WithEvents AspxRadioField As System.Windows.Forms.RadioButton
    Friend WithEvents AscxRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FieldGroupField As GalvaVik.FieldSelectorControl

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PageFolderDialogField = New System.Windows.Forms.OpenFileDialog()
        Me.PageFolderBoxField = New System.Windows.Forms.TextBox()
        Me.BrowseFolderButtonField = New System.Windows.Forms.Button()
        Me.PageFolderLabelField = New System.Windows.Forms.Label()
        Me.PageNameBoxField = New System.Windows.Forms.TextBox()
        Me.PageNameLabelField = New System.Windows.Forms.Label()
        Me.PageTypeLabelField = New System.Windows.Forms.Label()
        Me.AspxRadioField = New System.Windows.Forms.RadioButton()
        Me.AscxRadioButton = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'PageFolderBoxField
        '
        Me.PageFolderBoxField.Name = "PageFolderBoxField"
        Me.PageFolderBoxField.Location = New System.Drawing.Point(100, 48)
        Me.PageFolderBoxField.Size = New System.Drawing.Size(300, 20)
        Me.PageFolderBoxField.TabIndex = 0
        Me.Controls.Add(Me.PageFolderBoxField)
        '
        'BrowseFolderButtonField
        '
        Me.BrowseFolderButtonField.Name = "BrowseFolderButtonField"
        Me.BrowseFolderButtonField.Location = New System.Drawing.Point(406, 46)
        Me.BrowseFolderButtonField.Size = New System.Drawing.Size(90, 24)
        Me.BrowseFolderButtonField.TabIndex = 1
        Me.BrowseFolderButtonField.Text = "Browse..."
        Me.Controls.Add(Me.BrowseFolderButtonField)
        '
        'PageFolderLabelField
        '
        Me.PageFolderLabelField.Name = "PageFolderLabelField"
        Me.PageFolderLabelField.Location = New System.Drawing.Point(8, 51)
        Me.PageFolderLabelField.Size = New System.Drawing.Size(90, 20)
        Me.PageFolderLabelField.TabIndex = 2
        Me.PageFolderLabelField.Text = "Page folder:"
        Me.Controls.Add(Me.PageFolderLabelField)
        '
        'PageNameBoxField
        '
        Me.PageNameBoxField.Name = "PageNameBoxField"
        Me.PageNameBoxField.Location = New System.Drawing.Point(100, 75)
        Me.PageNameBoxField.Size = New System.Drawing.Size(300, 20)
        Me.PageNameBoxField.TabIndex = 3
        Me.Controls.Add(Me.PageNameBoxField)
        '
        'PageNameLabelField
        '
        Me.PageNameLabelField.Name = "PageNameLabelField"
        Me.PageNameLabelField.Location = New System.Drawing.Point(8, 78)
        Me.PageNameLabelField.Size = New System.Drawing.Size(90, 20)
        Me.PageNameLabelField.TabIndex = 4
        Me.PageNameLabelField.Text = "Page name:"
        Me.Controls.Add(Me.PageNameLabelField)
        '
        'PageTypeLabelField
        '
        Me.PageTypeLabelField.Name = "PageTypeLabelField"
        Me.PageTypeLabelField.Location = New System.Drawing.Point(8, 104)
        Me.PageTypeLabelField.Size = New System.Drawing.Size(90, 20)
        Me.PageTypeLabelField.TabIndex = 5
        Me.PageTypeLabelField.Text = "Page type:"
        Me.Controls.Add(Me.PageTypeLabelField)
        '
        'AspxRadioField
        '
        Me.AspxRadioField.Name = "AspxRadioField"
        Me.AspxRadioField.Location = New System.Drawing.Point(100, 102)
        Me.AspxRadioField.Size = New System.Drawing.Size(150, 20)
        Me.AspxRadioField.TabIndex = 6
        Me.AspxRadioField.Text = "Page (.aspx)"
        Me.AspxRadioField.Checked = True
        Me.Controls.Add(Me.AspxRadioField)
        '
        'AscxRadioButton
        '
        Me.AscxRadioButton.Name = "AscxRadioButton"
        Me.AscxRadioButton.Location = New System.Drawing.Point(260, 102)
        Me.AscxRadioButton.Size = New System.Drawing.Size(170, 20)
        Me.AscxRadioButton.TabIndex = 7
        Me.AscxRadioButton.Text = "User control (.ascx)"
        Me.Controls.Add(Me.AscxRadioButton)
        '
        'PageFolderSettingsControl
        '
        Me.FieldGroupField = New GalvaVik.FieldSelectorControl()
        Me.FieldGroupField.Name = "FieldGroupField"
        Me.FieldGroupField.Location = New System.Drawing.Point(0, 130)
        Me.FieldGroupField.Size = New System.Drawing.Size(400, 112)
        Me.Controls.Add(Me.FieldGroupField)
        Me.AutoScroll = True
        Me.StepDescription = "Enter the name and folder of the page, and choose the table it shows."
        Me.Size = New System.Drawing.Size(576, 250)
        Me.Name = "PageFolderSettingsControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
