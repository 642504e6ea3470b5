Namespace Designer

    Partial Friend Class ApplicationFunctions

        ''' <summary>
        ''' Whether the folder is one of the page folders the designer itself keeps in every
        ''' application (Shared, Security), ignoring case. With useFullPath the argument is the
        ''' folder's full path, else its bare name.
        ''' </summary>
        Friend Shared Function IsReservedPageFolder(ByVal folderName As String, ByVal useFullPath As Boolean) As Boolean
            If String.IsNullOrEmpty(folderName) Then Return False
            For Each reserved As String In New String() {"Shared", "Security"}
                Dim candidate As String = If(useFullPath, SharedUtils.GetApplicationPath(reserved, ""), reserved)
                If String.Equals(folderName.TrimEnd("\"c, "/"c), candidate.TrimEnd("\"c, "/"c), StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

    End Class

End Namespace
