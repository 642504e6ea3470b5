' Result of a table lookup: success and exception go to the base constructor, while the table name
' and the FoundVpk and FoundVfk flags are set once here and exposed read-only, though their Friend
' backing fields stay writable within the assembly.
Namespace Designer

    Friend Class TableLookupResult : Inherits AppCreator

        Friend Sub New(ByVal success As Boolean, ByVal processingException As System.Exception, ByVal foundVPK As Boolean, ByVal foundVFK As Boolean, ByVal tablename As String)
            MyBase.New(success, processingException)
            Me._foundVpk = foundVPK
            Me._foundVfk = foundVFK
            Me._tableName = tablename
        End Sub

        Friend ReadOnly Property TableName() As String
            Get
                Return Me._tableName
            End Get
        End Property

        Friend ReadOnly Property FoundVpk() As Boolean
            Get
                Return Me._foundVpk
            End Get
        End Property

        Friend ReadOnly Property FoundVfk() As Boolean
            Get
                Return Me._foundVfk
            End Get
        End Property

        Friend _foundVpk As Boolean
        Friend _foundVfk As Boolean
        Friend _tableName As String

    End Class

End Namespace
