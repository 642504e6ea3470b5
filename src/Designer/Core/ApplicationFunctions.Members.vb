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

        ''' <summary>
        ''' Whether the file (a layout, .html) is a page not built yet: its page definition (.xml with
        ''' Type Page) stands beside it.
        ''' </summary>
        Friend Shared Function IsPageLayout(ByVal layoutPath As String) As Boolean
            Dim definitionPath As String = System.IO.Path.ChangeExtension(layoutPath, ".xml")
            Return System.IO.File.Exists(definitionPath) AndAlso ComponentDefinitionCache.GetComponentDefinition(definitionPath, False).GetSelfAttribute("Type") = "Page"
        End Function

        ''' <summary>
        ''' The name a column goes by in generated code: the Visual Basic name of the table's column
        ''' found by any of its names, or of columnName itself when the table has no such column.
        ''' </summary>
        Friend Shared Function GetColumnCodeName(ByVal table As BaseClasses.Data.TableDefinition, ByVal columnName As String) As String
            Dim column As BaseClasses.Data.BaseColumn = Nothing
            If table IsNot Nothing Then column = table.ColumnList.GetByAnyName(columnName)
            Return BaseClasses.Data.BaseColumn.GetVbName(If(column Is Nothing, columnName, column.UniqueName))
        End Function

    End Class

End Namespace
