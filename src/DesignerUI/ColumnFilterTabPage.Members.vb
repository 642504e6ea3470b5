Namespace DesignerUI
    Partial Class ColumnFilterTabPage
        Partial Class ColumnFilterDragItem
            ''' <summary>
            ''' After construction only _caption, _controlType, _fieldName, _table and _canDrop hold
            ''' the values passed in; every other field here starts as Nothing.
            ''' </summary>
            Private _caption As String
            Private _controlType As String
            Private _columnName As String
            Private _canDrop As Boolean
            Private _filterField As String
            Private _buttonName As String
            Private _labelName As String
            Private _secondFilterName As String
            Private _fieldName As String
            Private _table As GalvaVik.Designer.ColumnInfo

            ''' <summary>
            ''' The fieldName argument goes into _fieldName, not _columnName, and table is kept as
            ''' the ColumnInfo reference it is given.
            ''' </summary>
            Friend Sub New(ByVal caption As String, ByVal controlType As String, ByVal fieldName As String, ByVal table As GalvaVik.Designer.ColumnInfo, ByVal canDrop As Boolean)
                _caption = caption
                _controlType = controlType
                _fieldName = fieldName
                _table = table
                _canDrop = canDrop
            End Sub
        End Class
    End Class
End Namespace
