' Keeps a shared flag for whether the build dialog is open and raises instance events when it
' opens and closes. Any exception a handler throws is written to the event log instead of
' propagating.
Namespace DesignerUI

Friend Class BuildProgressNotifier

    ''' <summary>
    ''' Shared by all instances and exposed as AllowEventsInSameThread, which
    ''' RegenerationManager.Start sets to True.
    ''' </summary>
    Friend Shared DialogsSuppressed As Boolean = False
    Friend Shared IsDialogOpen As Boolean = False

    Friend Shared ReadOnly Property BuildDialogIsOpen() As Boolean
        Get
            Return IsDialogOpen
        End Get
    End Property

    Friend Shared Property AllowEventsInSameThread() As Boolean
        Get
            Return DialogsSuppressed
        End Get
        Set(ByVal Value As Boolean)
            DialogsSuppressed = Value
        End Set
    End Property

    Friend Event BuildDialogOpened As DialogOpenedHandler
    Friend Event BuildDialogClosed As DialogClosedHandler

    Friend Sub RaiseDialogOpened()
        Try
            ' The flag is set before handlers run, so they already see the dialog as open.
            IsDialogOpen = True
            RaiseEvent BuildDialogOpened()
        Catch ex As Exception
            Designer.DesignerUtilities.WriteEventLog("Error while raising BuildDialogOpenedEvent event", "", "BuildProgressEventHandler.RaiseBuildDialogOpenedEvent", ex, EventLogEntryType.Error)
        End Try
    End Sub

    Friend Sub RaiseDialogClosed()
        Try
            ' Blocks the calling thread for 250 ms before the flag clears and the handlers run, so
            ' BuildDialogIsOpen stays True during that pause.
            Threading.Thread.Sleep(250)
            IsDialogOpen = False
            RaiseEvent BuildDialogClosed()
        Catch ex As Exception
            Designer.DesignerUtilities.WriteEventLog("Error while raising BuildDialogClosedEvent event", "", "BuildProgressEventHandler.RaiseBuildDialogClosedEvent", ex, EventLogEntryType.Error)
        End Try
    End Sub

    Friend Delegate Sub DialogOpenedHandler()
    Friend Delegate Sub DialogClosedHandler()

End Class ' Class BuildProgressNotifier

End Namespace
