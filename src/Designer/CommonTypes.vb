' Shared enums and one handler signature for the designer. The enums are produced from an XML
' schema by the xsd tool and marked Serializable. Member order sets the underlying values starting
' at zero, so reordering members changes their numbers.
Namespace Designer

    Public Delegate Sub SectionHandler(ByVal sender As Object, ByVal e As StatusMessageEventArgs)

    <Global.System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
    Public Enum EditedRegionsType
        SearchandFilter
        Button
        DataGrid
    End Enum

    <Global.System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
    Public Enum FieldsLayoutType
        Automatic
        OneColumn
        TwoColumns
        ThreeColumns
    End Enum

    <Global.System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
    Public Enum InitialRowDisplayStyleType
        AllRowsCollapsed
        AllRowsExpanded
        FirstRowExpanded
    End Enum

    <Global.System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
    Public Enum RowDisplayActionType
        ExpandSelectedRow
        ExpandSelectedRowAndCollapseOtherRows
    End Enum

    <Global.System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
    Public Enum FilterFormatType
        AboveTable
        AboveColumn
        ''' <summary>
        ''' None is an explicit choice here, not the default: an unset FilterFormatType is zero,
        ''' which is AboveTable.
        ''' </summary>
        None
    End Enum

    <Global.System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
    Public Enum PanelsLocationType
        InColumn
        OnSide
        SameRow
        AltRow
        Below
        ''' <summary>
        ''' Likewise, an unset PanelsLocationType is InColumn, because None is the last member.
        ''' </summary>
        None
    End Enum

    <Global.System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
    Public Enum QueryContentTypeType
        Control
        TableField
        ''' <summary>
        ''' Unknown is last, so an unset QueryContentTypeType is Control.
        ''' </summary>
        Unknown
    End Enum

End Namespace
