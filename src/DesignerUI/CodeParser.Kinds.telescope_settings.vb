Namespace DesignerUI

    Partial Public Class CodeParser

        Partial Public Class ClassInfo

            ''' <summary>
            ''' The kind of class, as the code telescope shows it (see ClassKind); Invalid for a
            ''' class of no known kind.
            ''' </summary>
            Public ReadOnly Property Type() As DesignerCatalog.NodeTypes
                Get
                    Return ClassKind(Name, BaseTypeName)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' The kind of a generated application's class. A class inheriting a page (a base type
        ''' named ...Page) is a page class; otherwise the name's ending tells: ...TableControl and
        ''' ...RecordControl (BaseTableControl and BaseRecordControl with a "Base" prefix),
        ''' ...SqlTable, ...SqlView, ...SqlQuery, ...Record, ...Table, ...View and ...Query.
        ''' Any other class is Invalid.
        ''' </summary>
        Friend Shared Function ClassKind(ByVal className As String, ByVal baseTypeName As String) As DesignerCatalog.NodeTypes
            Dim baseName As String = If(baseTypeName, "")
            If baseName.Contains(".") Then baseName = baseName.Substring(baseName.LastIndexOf("."c) + 1)
            If baseName.EndsWith("Page", StringComparison.OrdinalIgnoreCase) Then Return DesignerCatalog.NodeTypes.PageClass
            Dim name As String = If(className, "")
            Dim isBase As Boolean = name.StartsWith("Base", StringComparison.Ordinal)
            If name.EndsWith("TableControl", StringComparison.Ordinal) Then
                Return If(isBase, DesignerCatalog.NodeTypes.BaseTableControl, DesignerCatalog.NodeTypes.TableControl)
            End If
            If name.EndsWith("RecordControl", StringComparison.Ordinal) Then
                Return If(isBase, DesignerCatalog.NodeTypes.BaseRecordControl, DesignerCatalog.NodeTypes.RecordControl)
            End If
            Dim endings As String() = {"SqlTable", "SqlView", "SqlQuery", "Record", "Table", "View", "Query"}
            Dim kinds As DesignerCatalog.NodeTypes() = {DesignerCatalog.NodeTypes.SqlTable, DesignerCatalog.NodeTypes.SqlView, DesignerCatalog.NodeTypes.SqlQuery, _
                DesignerCatalog.NodeTypes.Record, DesignerCatalog.NodeTypes.Table, DesignerCatalog.NodeTypes.View, DesignerCatalog.NodeTypes.Query}
            For i As Integer = 0 To endings.Length - 1
                If name.EndsWith(endings(i), StringComparison.Ordinal) AndAlso name.Length > endings(i).Length Then Return kinds(i)
            Next
            Return DesignerCatalog.NodeTypes.Invalid
        End Function

    End Class

End Namespace
