Namespace Designer
    ''' <summary>
    ''' The navigator over the open application's routes that the permission panels are handed
    ''' (IronSecurityPermissionsBase.RoutesNavigator). The panels only keep it.
    ''' </summary>
    Public Class ApplicationNavigator
    End Class
End Namespace
