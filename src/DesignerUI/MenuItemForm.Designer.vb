Option Strict Off
Option Explicit On

Namespace DesignerUI
Partial Friend Class MenuItemForm
    Inherits System.Windows.Forms.Form

    Friend Components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents MenuNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RedirectUrlTextBox As System.Windows.Forms.TextBox
    Friend Shadows WithEvents HelpButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents MenuNameLabel As System.Windows.Forms.Label
    Friend WithEvents UrlLabel As System.Windows.Forms.Label
    Friend WithEvents UserFilesTree As Genghis.Windows.Forms.CustomStateTreeView
    Friend WithEvents FilesLabel As System.Windows.Forms.Label
    Friend WithEvents FileDescriptionLabel As System.Windows.Forms.Label
End Class
End Namespace
