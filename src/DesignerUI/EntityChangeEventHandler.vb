Namespace DesignerUI

    ''' <summary>
    ''' The main window's hub for entity changes: wizard steps and panes subscribe to
    ''' EntityChangeEvent, and whoever changes a table, page, menu or theme raises it through
    ''' RaiseEntityChangeEvent.
    ''' </summary>
    Friend Class EntityChangeEventHandler

        Friend Delegate Sub EntityChangeDelegate(ByVal sender As Object, ByVal e As EntityChangeEventArgs)

        Friend Event EntityChangeEvent As EntityChangeDelegate

        ''' <summary>
        ''' Calls every subscriber in turn with the sender and the change.
        ''' </summary>
        Friend Sub RaiseEntityChangeEvent(ByVal sender As Object, ByVal e As EntityChangeEventArgs)
            RaiseEvent EntityChangeEvent(sender, e)
        End Sub

    End Class

End Namespace
