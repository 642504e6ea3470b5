Namespace Designer

    Partial Friend Class ApplicationFunctions

        ''' <summary>The folder of the open application's business layer classes.</summary>
        Friend Shared Function GetBussinessLayerPath() As String
            Return DesignerUtilities.GetBusinessLayerPath("", "")
        End Function

        ''' <summary>The folder of the open application's data access classes.</summary>
        Friend Shared Function GetDataAccessPath() As String
            Return DesignerUtilities.GetDataAccessPath("", "")
        End Function

        ''' <summary>
        ''' Opens the application in the folder; False when it cannot be opened. The backup folder
        ''' belongs to the conversion of older applications, which runs before this.
        ''' </summary>
        Friend Shared Function OpenApplicationByDirectory(ByVal applicationDirectory As String, ByVal backupDirectory As String) As Boolean
            Return DesignerContext.OpenApplicationDirectory(applicationDirectory, Nothing)
        End Function

    End Class

End Namespace
