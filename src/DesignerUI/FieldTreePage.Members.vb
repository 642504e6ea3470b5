Namespace DesignerUI
    Partial Class FieldTreePage
        Partial Class TotalsDragItem
            ''' <summary>
            ''' Each drag item keeps these values only in its own private fields; the constructor
            ''' fills every one of them except _tableName.
            ''' </summary>
            Private _columnTitle As String
            Private _sourceName As String
            Private _canDrop As Boolean
            Private _statisticKind As String
            Private _fieldName As String
            Private _tableName As String
            Private _table As GalvaVik.Designer.ColumnInfo

            ''' <summary>
            ''' Stores each argument as passed, with no checks, so a Nothing title, source or table
            ''' is kept as Nothing.
            ''' </summary>
            Friend Sub New(ByVal columnTitle As String, ByVal sourceName As String, ByVal statisticKind As String, ByVal fieldName As String, ByVal table As GalvaVik.Designer.ColumnInfo, ByVal canDrop As Boolean)
                _columnTitle = columnTitle
                _sourceName = sourceName
                _statisticKind = statisticKind
                _fieldName = fieldName
                _table = table
                _canDrop = canDrop
            End Sub
        End Class
    End Class
End Namespace
