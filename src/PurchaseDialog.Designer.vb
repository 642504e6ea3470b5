Partial Friend Class PurchaseDialog
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer

    Friend WithEvents _buyLink As System.Windows.Forms.LinkLabel
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _logo As System.Windows.Forms.PictureBox

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
