Imports GalvaVik.Designer
Imports GalvaVik.Tools

Namespace DesignerUI
Partial Class NewPageDialog
    Inherits Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not Components Is Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents DescriptionLabelControl As System.Windows.Forms.Label
    Friend WithEvents AspxLabelControl As System.Windows.Forms.Label
    Friend WithEvents PageNameBoxControl As System.Windows.Forms.TextBox
    Friend WithEvents BrowseFolderButtonControl As System.Windows.Forms.Button
    Friend WithEvents PageFolderBoxControl As System.Windows.Forms.TextBox
    Friend WithEvents PageFolderLabelControl As System.Windows.Forms.Label
    Friend WithEvents PageNameLabelControl As System.Windows.Forms.Label
    Friend WithEvents OkButtonControl As System.Windows.Forms.Button
    Friend WithEvents CancelButtonControl As System.Windows.Forms.Button
    Friend WithEvents TemplatesPanelControl As System.Windows.Forms.Panel
    Friend WithEvents HelpButtonControl As System.Windows.Forms.Button

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.DescriptionLabelControl = New System.Windows.Forms.Label()
        Me.AspxLabelControl = New System.Windows.Forms.Label()
        Me.PageNameBoxControl = New System.Windows.Forms.TextBox()
        Me.BrowseFolderButtonControl = New System.Windows.Forms.Button()
        Me.PageFolderBoxControl = New System.Windows.Forms.TextBox()
        Me.PageFolderLabelControl = New System.Windows.Forms.Label()
        Me.PageNameLabelControl = New System.Windows.Forms.Label()
        Me.OkButtonControl = New System.Windows.Forms.Button()
        Me.CancelButtonControl = New System.Windows.Forms.Button()
        Me.TemplatesPanelControl = New System.Windows.Forms.Panel()
        Me.HelpButtonControl = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'DescriptionLabelControl
        '
        Me.DescriptionLabelControl.Name = "DescriptionLabelControl"
        Me.DescriptionLabelControl.Location = New System.Drawing.Point(8, 8)
        Me.DescriptionLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.DescriptionLabelControl.TabIndex = 0
        Me.DescriptionLabelControl.Text = "Description Label"
        Me.Controls.Add(Me.DescriptionLabelControl)
        '
        'AspxLabelControl
        '
        Me.AspxLabelControl.Name = "AspxLabelControl"
        Me.AspxLabelControl.Location = New System.Drawing.Point(8, 34)
        Me.AspxLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.AspxLabelControl.TabIndex = 1
        Me.AspxLabelControl.Text = "Aspx Label"
        Me.Controls.Add(Me.AspxLabelControl)
        '
        'PageNameBoxControl
        '
        Me.PageNameBoxControl.Name = "PageNameBoxControl"
        Me.PageNameBoxControl.Location = New System.Drawing.Point(8, 60)
        Me.PageNameBoxControl.Size = New System.Drawing.Size(320, 20)
        Me.PageNameBoxControl.TabIndex = 2
        Me.Controls.Add(Me.PageNameBoxControl)
        '
        'BrowseFolderButtonControl
        '
        Me.BrowseFolderButtonControl.Name = "BrowseFolderButtonControl"
        Me.BrowseFolderButtonControl.Location = New System.Drawing.Point(8, 86)
        Me.BrowseFolderButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.BrowseFolderButtonControl.TabIndex = 3
        Me.BrowseFolderButtonControl.Text = "Browse Folder Button"
        Me.Controls.Add(Me.BrowseFolderButtonControl)
        '
        'PageFolderBoxControl
        '
        Me.PageFolderBoxControl.Name = "PageFolderBoxControl"
        Me.PageFolderBoxControl.Location = New System.Drawing.Point(8, 116)
        Me.PageFolderBoxControl.Size = New System.Drawing.Size(320, 20)
        Me.PageFolderBoxControl.TabIndex = 4
        Me.Controls.Add(Me.PageFolderBoxControl)
        '
        'PageFolderLabelControl
        '
        Me.PageFolderLabelControl.Name = "PageFolderLabelControl"
        Me.PageFolderLabelControl.Location = New System.Drawing.Point(8, 142)
        Me.PageFolderLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.PageFolderLabelControl.TabIndex = 5
        Me.PageFolderLabelControl.Text = "Page Folder Label"
        Me.Controls.Add(Me.PageFolderLabelControl)
        '
        'PageNameLabelControl
        '
        Me.PageNameLabelControl.Name = "PageNameLabelControl"
        Me.PageNameLabelControl.Location = New System.Drawing.Point(8, 168)
        Me.PageNameLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.PageNameLabelControl.TabIndex = 6
        Me.PageNameLabelControl.Text = "Page Name Label"
        Me.Controls.Add(Me.PageNameLabelControl)
        '
        'OkButtonControl
        '
        Me.OkButtonControl.Name = "OkButtonControl"
        Me.OkButtonControl.Location = New System.Drawing.Point(8, 194)
        Me.OkButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.OkButtonControl.TabIndex = 7
        Me.OkButtonControl.Text = "Ok Button"
        Me.Controls.Add(Me.OkButtonControl)
        '
        'CancelButtonControl
        '
        Me.CancelButtonControl.Name = "CancelButtonControl"
        Me.CancelButtonControl.Location = New System.Drawing.Point(8, 224)
        Me.CancelButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.CancelButtonControl.TabIndex = 8
        Me.CancelButtonControl.Text = "Cancel Button"
        Me.Controls.Add(Me.CancelButtonControl)
        '
        'TemplatesPanelControl
        '
        Me.TemplatesPanelControl.Name = "TemplatesPanelControl"
        Me.TemplatesPanelControl.Location = New System.Drawing.Point(8, 254)
        Me.TemplatesPanelControl.Size = New System.Drawing.Size(320, 96)
        Me.TemplatesPanelControl.TabIndex = 9
        Me.Controls.Add(Me.TemplatesPanelControl)
        '
        'HelpButtonControl
        '
        Me.HelpButtonControl.Name = "HelpButtonControl"
        Me.HelpButtonControl.Location = New System.Drawing.Point(8, 356)
        Me.HelpButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.HelpButtonControl.TabIndex = 10
        Me.HelpButtonControl.Text = "Help Button"
        Me.Controls.Add(Me.HelpButtonControl)
        '
        'NewPageDialog
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 394)
        Me.Name = "NewPageDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
