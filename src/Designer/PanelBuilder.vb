Namespace Designer

    ''' <summary>
    ''' Builds the panels of generated pages. The names of the controls it generates are the field or
    ''' table name made an identifier, followed by what the control is: a field's value control takes
    ''' the field's name ("UnitPrice"), its label "UnitPriceLabel", its filter "UnitPriceFilter", a
    ''' table's search "OrdersSearch", totals "UnitPricePageTotal", "OrdersPageTotalGroup" and so on.
    ''' </summary>
    Partial Public Class PanelBuilder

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

        ''' <summary>
        ''' The address a button goes to for the generated page of a table's record: the page
        ''' prefix, table and suffix name it in the table's folder, and the record's key is passed
        ''' under the table's name; "Edit", "Orders", "Record" give "../Orders/EditOrdersRecord.aspx?Orders={PK}".
        ''' </summary>
        Public Shared Function GetEditPageRedirectURL(ByVal tableName As String, ByVal pagePrefix As String, ByVal pageSuffix As String) As String
            Return GetPageURL(tableName, pagePrefix, pageSuffix) & "?" & NameFormatter.ToIdentifier(tableName) & "={PK}"
        End Function

        Public Shared Function GetViewPageRedirectURL(ByVal tableName As String, ByVal pagePrefix As String, ByVal pageSuffix As String) As String
            Return GetPageURL(tableName, pagePrefix, pageSuffix) & "?" & NameFormatter.ToIdentifier(tableName) & "={PK}"
        End Function

        ''' <summary>The page that adds a record takes no key: "../Orders/AddOrdersRecord.aspx".</summary>
        Public Shared Function GetNewPageRedirectURL(ByVal tableName As String, ByVal pagePrefix As String, ByVal pageSuffix As String) As String
            Return GetPageURL(tableName, pagePrefix, pageSuffix)
        End Function

        Private Shared Function GetPageURL(ByVal tableName As String, ByVal pagePrefix As String, ByVal pageSuffix As String) As String
            Dim table As String = NameFormatter.ToIdentifier(tableName)
            Return "../" & table & "/" & pagePrefix & table & pageSuffix & ".aspx"
        End Function


    End Class

End Namespace
