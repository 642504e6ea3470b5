Partial Friend Class MessageDialog
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer

    Friend WithEvents _messageLabel As System.Windows.Forms.Label
    Friend WithEvents _messageLink As System.Windows.Forms.LinkLabel
    Friend WithEvents _okButton As System.Windows.Forms.Button

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
