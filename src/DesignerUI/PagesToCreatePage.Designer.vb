Namespace DesignerUI
Partial Friend Class PagesToCreatePage
    Inherits GalvaVik.DesignerUI.WizardStep
    Friend WithEvents PagesToCreate As System.Windows.Forms.TreeView
    Friend WithEvents PageCountLabel As System.Windows.Forms.Label
    Friend WithEvents NotAllPageTypesLabel As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ContentsPanel As System.Windows.Forms.Panel
    Friend WithEvents CalloutPictureBox As System.Windows.Forms.PictureBox
End Class
End Namespace
