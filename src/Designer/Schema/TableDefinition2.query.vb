Namespace Designer.Schema

    Partial Friend Class TableDefinition2

        ''' <summary>The table's name, as GetTableName gives it.</summary>
        Friend ReadOnly Property Name() As String
            Get
                Return GetTableName()
            End Get
        End Property

        ''' <summary>The query definition XML of a custom query ("" when the table has none).</summary>
        Friend Function GetQueryDefinition() As String
            Return _xml.GetQueryDefinition
        End Function

        Friend Sub SetQueryDefinition(ByVal queryXml As String)
            _xml.SetQueryDefinition(queryXml)
        End Sub

    End Class

End Namespace
