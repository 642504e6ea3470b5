' A single shared MessageHub is created in the shared constructor and exposed through Instance;
' Notified raises StatusMessage with a Nothing sender, forwarding the given arguments to every
' subscriber.
Namespace Designer
  Class MessageHub
    Friend Shared SharedInstance As MessageHub

    Shared Sub New()
      SharedInstance = New MessageHub()
    End Sub

    Friend Shared ReadOnly Property Instance() As MessageHub
      Get
        Return SharedInstance
      End Get
    End Property

    Friend Event StatusMessage As SectionHandler

    Friend Enum MessageLevel
      Information
      Success
      Warning
      InternalError
    End Enum

    Friend Enum MessagePriority
      Trace
      Low
      Normal
      High
    End Enum

    Friend Sub Notified(ByVal e As StatusMessageEventArgs)
      RaiseEvent StatusMessage(Nothing, e)
    End Sub

  End Class
End Namespace
