Namespace DesignerUI
Partial Friend Class OverwriteConfirmDialog
    Inherits System.Windows.Forms.Form
    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer
    Friend WithEvents AlwaysOverwriteCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ErrorMessageLabel As System.Windows.Forms.Label
    Friend WithEvents YesButton As System.Windows.Forms.Button
    Friend WithEvents NoButton As System.Windows.Forms.Button

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
