Namespace Designer

    ''' <summary>
    ''' Builds the panels of generated pages. The names of the controls it generates are the field or
    ''' table name made an identifier, followed by what the control is: a field's value control takes
    ''' the field's name ("UnitPrice"), its label "UnitPriceLabel", its filter "UnitPriceFilter", a
    ''' table's search "OrdersSearch", totals "UnitPricePageTotal", "OrdersPageTotalGroup" and so on.
    ''' </summary>
    Public Class PanelBuilder

        Public Shared Function GetFieldValueName(ByVal fieldName As String) As String
            Return NameFormatter.ToIdentifier(fieldName)
        End Function

        Public Shared Function GetFieldLabelName(ByVal fieldName As String) As String
            Return NameFormatter.ToIdentifier(fieldName) & "Label"
        End Function

        Public Shared Function GetFieldFilterName(ByVal fieldName As String) As String
            Return NameFormatter.ToIdentifier(fieldName) & "Filter"
        End Function

        Public Shared Function GetSearchName(ByVal tableName As String) As String
            Return NameFormatter.ToIdentifier(tableName) & "Search"
        End Function

        Public Shared Function GetPageTotalName(ByVal fieldName As String) As String
            Return NameFormatter.ToIdentifier(fieldName) & "PageTotal"
        End Function

        Public Shared Function GetPageTotalHeaderName(ByVal fieldName As String) As String
            Return NameFormatter.ToIdentifier(fieldName) & "PageTotalHeader"
        End Function

        Public Shared Function GetPageTotalGroupName(ByVal tableName As String) As String
            Return NameFormatter.ToIdentifier(tableName) & "PageTotalGroup"
        End Function

        Public Shared Function GetGrandTotalName(ByVal fieldName As String) As String
            Return NameFormatter.ToIdentifier(fieldName) & "GrandTotal"
        End Function

        Public Shared Function GetGrandTotalHeaderName(ByVal fieldName As String) As String
            Return NameFormatter.ToIdentifier(fieldName) & "GrandTotalHeader"
        End Function

        Public Shared Function GetGrandTotalGroupName(ByVal tableName As String) As String
            Return NameFormatter.ToIdentifier(tableName) & "GrandTotalGroup"
        End Function

    End Class

End Namespace
