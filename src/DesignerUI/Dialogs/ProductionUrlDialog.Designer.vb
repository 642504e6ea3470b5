Namespace DesignerUI.Dialogs
Partial Class ProductionUrlDialog
    Inherits System.Windows.Forms.Form

    Friend ComponentsField As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (ComponentsField Is Nothing) Then
                ComponentsField.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents UrlLHS As System.Windows.Forms.Label
    Friend WithEvents UrlRhsLabel As System.Windows.Forms.Label
    Friend WithEvents ProductionServerName As System.Windows.Forms.TextBox

End Class
End Namespace
