Partial Friend Class InstallPromptForm
    Inherits System.Windows.Forms.Form
End Class
