Namespace Designer

    Partial Friend Class ApplicationFunctions

        ''' <summary>
        ''' Makes the application in applicationDirectory the open one (OpenApplicationThread runs
        ''' this on its worker). The backup folder of a migration plays no part in opening: the
        ''' model conversion (ApplicationBuildTask) is what reads it.
        ''' </summary>
        Friend Shared Function OpenApplicationByDirectory(ByVal applicationDirectory As String, ByVal backupDirectory As String) As Boolean
            Return DesignerContext.OpenApplicationDirectory(applicationDirectory, Nothing)
        End Function

    End Class

End Namespace
