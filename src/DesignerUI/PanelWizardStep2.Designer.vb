Option Strict On
Option Explicit On

Namespace DesignerUI
Friend Partial Class PanelWizardStep2
    Inherits PageCreationBaseStep

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'Control overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlPictureBox As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

End Class
End Namespace
