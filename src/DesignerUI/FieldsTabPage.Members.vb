Namespace DesignerUI
    Partial Class FieldsTabPage
        Partial Class RowButtonsDragItem
            Private _displayText As String
            Private _sourceField As String
            Private _itemName As String
            Private _dropAllowed As Boolean
            ''' <summary>
            ''' The button's settings, as a PageDesignerPanel.ButtonInfo; the other fields are
            ''' strings except _dropAllowed, which is the item's only Boolean.
            ''' </summary>
            Private _buttonSpec As PageDesignerPanel.ButtonInfo
            Private _tableName As String
            Private _annotation As String
        End Class
    End Class
End Namespace
