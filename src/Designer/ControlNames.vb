Namespace Designer
    ''' <summary>
    ''' Values are element and parameter names and must be written exactly, case included.
    ''' </summary>
    Friend Class ControlNames
        Friend Const UniqueIdName As String = "UniqueId"
        Friend Const ResourceValueName As String = "ResourceValue"
        ''' <summary>
        ''' Despite the constant's name, the value is the name "File", not a path.
        ''' </summary>
        Friend Const FileName As String = "File"
        ''' <summary>
        ''' Distinct from ButtonControlName ("ButtonControl") below; the two are not
        ''' interchangeable.
        ''' </summary>
        Friend Const ButtonName As String = "Button"
        Friend Const ColumnTypeName As String = "ColumnType"
        ''' <summary>
        ''' ControlName here is "Control", while CodeCustomization.ControlNameNode is a different
        ''' string, "ControlName".
        ''' </summary>
        Friend Const ControlName As String = "Control"
        Friend Const FieldLabelName As String = "FieldLabel"
        Friend Const FieldNameName As String = "FieldName"
        Friend Const FieldValueName As String = "FieldValue"
        Friend Const FilterName As String = "Filter"
        Friend Const DropDownListName As String = "DropDownList"
        ''' <summary>
        ''' TableTag and TableNameTag share the "Table" prefix, so a prefix or contains match on
        ''' "Table" would hit both.
        ''' </summary>
        Friend Const TableTag As String = "Table"
        Friend Const TableNameTag As String = "TableName"
        Friend Const ListItemTag As String = "ListItem"
        Friend Const CrystalReportsClassName As String = "CrystalReportsClass"

        ''' <summary>
        ''' Each control kind has a tag and a class name that differ only by a "Class" suffix, as in
        ''' "RecordControl" and "RecordControlClass"; swapping them changes which name is matched.
        ''' </summary>
        Friend Const RecordControlTag As String = "RecordControl"
        Friend Const TableControlTag As String = "TableControl"
        Friend Const RecordControlClassName As String = "RecordControlClass"
        Friend Const TableControlClassName As String = "TableControlClass"
        Friend Const ButtonControlName As String = "ButtonControl"

    End Class

End Namespace
