Namespace DesignerUI
Partial Class ThumbnailPanelForm
    Inherits PanelWizardStep

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PanelTypeCaption As System.Windows.Forms.Label
    Friend WithEvents PanelTypeValue As System.Windows.Forms.Label
    Friend WithEvents ThumbnailCaption As System.Windows.Forms.Label
    Friend ThumbnailHost As System.Windows.Forms.Panel
    Friend WithEvents ThumbnailImage As System.Windows.Forms.PictureBox
End Class
End Namespace
