Namespace DesignerUI
    ''' <summary>
    ''' The settings the code telescope's helpers share (DesignerContext builds one and hands it to
    ''' each). It also turns the node type named in the telescope's hierarchy file into the tree's
    ''' node type.
    ''' </summary>
    Friend Class PageSettings

        ''' <summary>
        ''' The node type whose name (in any case) the hierarchy file gives; Invalid for an empty
        ''' or unknown name.
        ''' </summary>
        Friend Shared Function GetNodeTypeNumber(ByVal typeName As String) As DesignerCatalog.NodeTypes
            If String.IsNullOrEmpty(typeName) Then Return DesignerCatalog.NodeTypes.Invalid
            For Each name As String In [Enum].GetNames(GetType(DesignerCatalog.NodeTypes))
                If String.Compare(name, typeName.Trim(), StringComparison.OrdinalIgnoreCase) = 0 Then
                    Return CType([Enum].Parse(GetType(DesignerCatalog.NodeTypes), name), DesignerCatalog.NodeTypes)
                End If
            Next
            Return DesignerCatalog.NodeTypes.Invalid
        End Function
    End Class
End Namespace
