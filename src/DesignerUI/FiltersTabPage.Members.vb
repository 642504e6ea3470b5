Namespace DesignerUI
    Partial Class FiltersTabPage
        Partial Class FilterDragItem
            ''' <summary>
            ''' Every value is kept as a String except _canDrop, a Boolean, and _table, a
            ''' ColumnInfo.
            ''' </summary>
            Private _filterCaption As String
            Private _filterField As String
            Private _controlType As String
            Private _filterName As String
            Private _columnField As String
            Private _buttonName As String
            Private _labelName As String
            Private _secondFilterName As String
            Private _fieldName As String
            Private _mode As String
            Private _canDrop As Boolean
            ''' <summary>
            ''' The same ColumnInfo type the other drag items keep in their _table field.
            ''' </summary>
            Private _table As GalvaVik.Designer.ColumnInfo
        End Class
    End Class
End Namespace
