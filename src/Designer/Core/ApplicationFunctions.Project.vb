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

    End Class

End Namespace
