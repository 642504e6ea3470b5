Namespace DesignerUI
    ''' <summary>
    ''' Where the permission panels run: set when a console hosts them, in which case the security
    ''' settings come from ConsoleApplication instead of the application's Web.config. The designer
    ''' leaves it False.
    ''' </summary>
    Friend NotInheritable Class BaseApplicationForm
        Friend Shared isRunningInGalvaVikConsole As Boolean
    End Class
End Namespace
