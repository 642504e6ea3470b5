Namespace Designer
Partial Friend Class WizardHelpers

    ''' <summary>
    ''' Whether a quick button of the given action may be put on a panel of table: buttons that add,
    ''' edit, delete or view records need the table to allow that operation (set by the database or
    ''' by the user); every other action is always allowed.
    ''' </summary>
    Friend Shared Function CanAddQuickButton(ByVal table As Schema.TableDefinition2, ByVal buttonActionName As String, ByVal dataCache As Object) As Boolean
        If table Is Nothing Then
            Return False
        End If
        Select Case buttonActionName
            Case "AddButton", "NewButton", "CopyButton", "SaveAndNewButton", "RowNewButton", "RowCopyButton", "AddRecordLink", "ImportButton"
                Return table(DefinitionDocument.DataSources.Database) OrElse table(DefinitionDocument.DataSources.User)
            Case "EditButton", "DialogEditButton", "RowEditButton", "SaveButton"
                Return table.CanEditRecords(DefinitionDocument.DataSources.Database) OrElse table.CanEditRecords(DefinitionDocument.DataSources.User)
            Case "DeleteButton", "RowDeleteButton"
                Return table.CanDeleteRecords(DefinitionDocument.DataSources.Database) OrElse table.CanDeleteRecords(DefinitionDocument.DataSources.User)
            Case "ViewButton", "RowViewButton"
                Return table.CanViewRecords(DefinitionDocument.DataSources.Database) OrElse table.CanViewRecords(DefinitionDocument.DataSources.User)
        End Select
        Return True
    End Function

End Class
End Namespace
