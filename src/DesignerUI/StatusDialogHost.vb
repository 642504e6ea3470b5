' Holds a protected WithEvents progress dialog for derived classes to handle.
Namespace DesignerUI
Friend Class StatusDialogHost

    Protected WithEvents StatusDialog As ProgressDialog

    Public Sub New()
    End Sub

End Class
End Namespace
