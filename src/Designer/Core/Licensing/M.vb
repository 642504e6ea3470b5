Namespace Tools

    ''' <summary>
    ''' The licence checks of the command line (the uninstaller's "deactivate"). This build holds
    ''' no licence store, so no licence is ever found valid.
    ''' </summary>
    Friend NotInheritable Class M

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Loads the licence of this machine; True when a valid one was found. None ever is.
        ''' </summary>
        Friend Shared Function A(ByVal showErrors As Boolean) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' True when the given licence (an Xheo.Licensing.ExtendedLicense, or Nothing for the
        ''' licence of this machine) is missing or not valid, so there is nothing to give back to
        ''' the activation server. No licence is valid here.
        ''' </summary>
        Friend Shared Function A(ByVal license As Object) As Boolean
            Return True
        End Function

    End Class

End Namespace
