Namespace DesignerUI
    Partial Class FieldValueTabPage
        Partial Class FieldValueDragItem
            ''' <summary>
            ''' The values are kept in private fields; besides the strings, the item holds a drop
            ''' flag and a ColumnInfo.
            ''' </summary>
            Private _bindingName As String
            Private _fieldName As String
            Private _valueField As String
            Private _canDrop As Boolean
            Private _table As GalvaVik.Designer.ColumnInfo
        End Class
    End Class
End Namespace
