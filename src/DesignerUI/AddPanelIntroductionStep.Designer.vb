Namespace DesignerUI

Partial Class AddPanelIntroductionStep
    Inherits GalvaVik.DesignerUI.AddPanelBaseStep

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents PictureBoxPanelControl As System.Windows.Forms.Panel
    Friend WithEvents PictureControl As System.Windows.Forms.PictureBox

#End Region

End Class
End Namespace
