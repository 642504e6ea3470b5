Namespace DesignerUI
    ''' <summary>
    ''' The security settings of the console hosting the permission panels
    ''' (BaseApplicationForm.isRunningInGalvaVikConsole): the ProprietoryRoles and
    ''' ProprietorySecurity values it uses in place of the Web.config ones.
    ''' </summary>
    Friend NotInheritable Class ConsoleApplication
        Friend Shared ProprietoryRoles As String
        Friend Shared ProprietorySecurity As String
    End Class
End Namespace
