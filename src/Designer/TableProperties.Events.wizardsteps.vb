Namespace Designer

Partial Friend Class TableProperties

    Partial Friend Class TabUtils

        ''' <summary>
        ''' Tells the main window's entity change hub (when the main window exists) that an
        ''' entity changed; defer lets the receivers handle it later.
        ''' </summary>
        Friend Shared Sub RaiseEntityChangeEvent(ByVal type As DesignerUI.EntityChangeEventArgs.EntityType, ByVal action As DesignerUI.EntityChangeEventArgs.EntityAction, ByVal name As String, ByVal defer As Boolean)
            Dim main As DesignerUI.Main.MainForm = DesignerUI.Main.MainForm.Instance
            If main Is Nothing Then Return
            main.MainEntityChangeHandler.RaiseEntityChangeEvent(Nothing, New DesignerUI.EntityChangeEventArgs(type, action, name, defer))
        End Sub

    End Class

End Class

End Namespace
