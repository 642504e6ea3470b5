' Exception carrying an activation error message, also kept in a private field.
Namespace Tools
Class ActivationException
  Inherits Exception

  Private _message As String
  Friend Sub New(ByVal msg As String)
    MyBase.New(msg)
    _message = msg
  End Sub

End Class
End Namespace
