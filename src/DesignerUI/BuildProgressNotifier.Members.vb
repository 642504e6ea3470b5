Namespace DesignerUI
    Partial Friend Class BuildProgressNotifier
        ''' <summary>Set while a debugging run of the application is under way; pages are not edited then.</summary>
        Friend Shared StartDebugging As Boolean
    End Class
End Namespace
