' Progress dialog holding the worker's settings and three callbacks. It exposes the title and two
' of the callbacks, and sends a completion message to the progress callback on the dialog's
' thread.
Imports System.Windows.Forms
Namespace DesignerUI
Partial Class ProgressDialog

  Friend ProgressSettings As GalvaVik.Designer.ProcessingThreadBase
  Friend ItemCallbackField As ItemHandler
  Friend CompleteCallbackField As CompleteHandler
  Friend ProgressCallbackField As ProgressHandler

  Friend Property Title() As String
    Get
      Return MyBase.Text
    End Get
    Set(ByVal Value As String)
      MyBase.Text = Value
    End Set

  End Property ' Title

  Friend ReadOnly Property ItemCallback() As ItemHandler
    Get
      Return ItemCallbackField
    End Get
  End Property

  Friend ReadOnly Property CompletionCallback() As CompleteHandler
    Get
      Return CompleteCallbackField
    End Get
  End Property

  Friend Sub CompleteCallback(ByVal message As String)
    ' Two slots, matching ProgressHandler's message and stepSize.
    Dim args(1) As Object
    args(0) = message
    args(1) = 1
    ' Invoke runs the delegate on the dialog's thread and waits for it to finish.
    Me.Invoke(ProgressCallbackField, args)
  End Sub

  Private Sub CloseDialog()
    Close()
  End Sub

  Public Delegate Sub ItemHandler(ByVal e As GalvaVik.Designer.StatusMessageEventArgs)
  Public Delegate Sub CompleteHandler()
  Public Delegate Sub ProgressHandler(ByVal message As String, ByVal stepSize As Integer)
End Class
End Namespace
