Namespace Designer

    Partial Friend Class ButtonLabelBuilder

        ''' <summary>
        ''' The address a button redirects to for an action on a table's records, built like the
        ''' page addresses of PanelBuilder: ("'Orders'", "Copy", "Page") gives
        ''' "../Orders/CopyOrdersPage.aspx?Orders={PK}". The ids may come quoted (QuoteIDs); the
        ''' first one names the table.
        ''' </summary>
        Friend Shared Function GetRedirectString(ByVal ids As String, ByVal pagePrefix As String, ByVal pageSuffix As String) As String
            Dim tableName As String = If(ids, "").Split(","c)(0).Trim().Trim("'"c)
            Dim table As String = NameFormatter.ToIdentifier(tableName)
            Return "../" & table & "/" & pagePrefix & table & pageSuffix & ".aspx?" & table & "={PK}"
        End Function

    End Class

End Namespace
