Namespace DesignerUI.Dialogs
Partial Class TableAliasDialog
    Inherits System.Windows.Forms.Form

    Friend ComponentsField As System.ComponentModel.IContainer

    '--------------------------------------------------------------------------
    ' Dispose of the form
    '--------------------------------------------------------------------------
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (ComponentsField Is Nothing) Then
                ComponentsField.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents tbxName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents pnlTop As System.Windows.Forms.Panel

End Class
End Namespace
