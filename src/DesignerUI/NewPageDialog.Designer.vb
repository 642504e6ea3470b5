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
End Class
End Namespace
