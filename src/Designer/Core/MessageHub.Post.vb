Namespace Designer

  Partial Class MessageHub

    ''' <summary>
    ''' Sends a status message to every listener of StatusMessage (the output area, the wizards'
    ''' status lines). With showNow the user interface gets to draw it before the caller goes on.
    ''' </summary>
    Friend Shared Sub PostMessage(ByVal level As MessageLevel, ByVal message As String, ByVal priority As MessagePriority, ByVal showNow As Boolean)
      Instance.Notified(New StatusMessageEventArgs(message, level, priority))
      If showNow Then Application.DoEvents()
    End Sub

    ''' <summary>Sends an error message of high priority.</summary>
    Friend Shared Sub [Error](ByVal message As String)
      PostMessage(MessageLevel.InternalError, message, MessagePriority.High, False)
    End Sub

  End Class

End Namespace
