Imports GalvaVik.Designer.SchemaManagement

Namespace Designer

    ''' <summary>A table of a database picked in a wizard, under the alias it has there.</summary>
    Public Class DatabaseTable

        Private ReadOnly _databaseServer As String
        Private ReadOnly _databaseName As String
        Private ReadOnly _tableAlias As String
        Private ReadOnly _tableName As String
        Private ReadOnly _type As Definition.TABLETYPES

        Friend Sub New(ByVal databaseServer As String, ByVal databaseName As String, ByVal tableAlias As String, ByVal tableName As String, ByVal type As Definition.TABLETYPES)
            _databaseServer = databaseServer
            _databaseName = databaseName
            _tableAlias = tableAlias
            _tableName = tableName
            _type = type
        End Sub

        Friend ReadOnly Property DatabaseServer() As String
            Get
                Return _databaseServer
            End Get
        End Property

        Friend ReadOnly Property DatabaseName() As String
            Get
                Return _databaseName
            End Get
        End Property

        Friend ReadOnly Property TableAlias() As String
            Get
                Return _tableAlias
            End Get
        End Property

        Friend ReadOnly Property TableName() As String
            Get
                Return _tableName
            End Get
        End Property

        Friend ReadOnly Property Type() As Definition.TABLETYPES
            Get
                Return _type
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A column picked for a query, with the alias of the table it is taken from (AliasName;
    ''' empty when the table is used under its own name).
    ''' </summary>
    Public Class AliasColumnDefinition

        Private ReadOnly _column As Schema.ColumnDefinition
        Private _aliasName As String = ""

        Friend Sub New(ByVal column As Schema.ColumnDefinition)
            _column = column
        End Sub

        Friend ReadOnly Property Column() As Schema.ColumnDefinition
            Get
                Return _column
            End Get
        End Property

        Friend Property AliasName() As String
            Get
                Return _aliasName
            End Get
            Set(ByVal value As String)
                _aliasName = value
            End Set
        End Property

        Friend ReadOnly Property TableDef() As XmlTableDefinition
            Get
                Return _column.TableDef
            End Get
        End Property

        Friend ReadOnly Property DisplayName() As String
            Get
                Return _column.DisplayName
            End Get
        End Property

        Friend ReadOnly Property UniqueName() As String
            Get
                Return _column.UniqueName
            End Get
        End Property

        Friend ReadOnly Property ForeignKeyName() As String
            Get
                Return _column.ForeignKeyName
            End Get
        End Property

        Friend ReadOnly Property Type() As String
            Get
                Return _column.Type
            End Get
        End Property

        Friend ReadOnly Property PrimaryKey() As Boolean
            Get
                Return _column.PrimaryKey
            End Get
        End Property

        ''' <summary>The alias given here, else the column's own table alias.</summary>
        Friend ReadOnly Property TableAliasName() As String
            Get
                If _aliasName IsNot Nothing AndAlso _aliasName <> "" Then Return _aliasName
                Return _column.TableAliasName
            End Get
        End Property

        ''' <summary>
        ''' The table the column really belongs to: for a column of a query, the table it was
        ''' taken from; else its own table.
        ''' </summary>
        Friend ReadOnly Property TableClassName() As String
            Get
                Dim className As String = Definition.ReadColumnTag(_column.Element, Definition.columnTags.TABLE_CLASS_NAME)
                If className <> "" Then Return className
                Return _column.TableDef.TableName
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A table in the table selection tree: rawTableName is the name it is shown under (its
    ''' alias), rawCanonicalTableName its real name; the two differ only for an alias.
    ''' </summary>
    Public Class TableInfo
        Inherits DatabaseTable

        Friend Sub New(ByVal databaseServer As String, ByVal databaseName As String, ByVal tableAlias As String, ByVal tableName As String, ByVal type As Definition.TABLETYPES)
            MyBase.New(databaseServer, databaseName, tableAlias, tableName, type)
        End Sub

        Friend ReadOnly Property rawTableName() As String
            Get
                Return TableAlias
            End Get
        End Property

        Friend ReadOnly Property rawCanonicalTableName() As String
            Get
                Return TableName
            End Get
        End Property

    End Class

End Namespace
