Namespace DesignerUI
    Partial Class FieldTreePage
        Partial Class TotalsDragItem
            Private _columnTitle As String
            Private _sourceName As String
            Private _canDrop As Boolean
            Private _statisticKind As String
            Private _fieldName As String
            Private _tableName As String
            Private _table As GalvaVik.Designer.ColumnInfo
        End Class
    End Class
End Namespace
