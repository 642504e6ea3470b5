Namespace DesignerUI
Partial Class PageToolbarControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso ComponentsHost IsNot Nothing Then
            ComponentsHost.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend ComponentsHost As System.ComponentModel.IContainer

    Friend WithEvents MainPanelControl As System.Windows.Forms.Panel
    Friend WithEvents ToolTipProviderControl As System.Windows.Forms.ToolTip
    Friend WithEvents TutorialButtonControl As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents DocumentationButtonControl As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents CcwButtonControl As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents TabImageListControl As System.Windows.Forms.ImageList
    Friend WithEvents LockImageControl As System.Windows.Forms.PictureBox
End Class
End Namespace
