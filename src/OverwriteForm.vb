' Sets 800 as the maximum file-name length for this form.
Partial Class OverwriteForm

  Friend Const MaxFileNameLength As Integer = 800

End Class
