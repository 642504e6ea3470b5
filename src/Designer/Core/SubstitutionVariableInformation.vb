Namespace Designer

    ''' <summary>
    ''' The value chosen for one substitution variable of a code customization (a table, a
    ''' field, a database ...), with the table and connection it belongs to.
    ''' </summary>
    Friend Class SubstitutionVariableInformation
        ''' <summary>
        ''' Only the type and value are set by the constructor; the table, connection, database and
        ''' server fields stay Nothing until their setters run, so any reader of them has to allow
        ''' for Nothing.
        ''' </summary>
        Private _substitutionType As String
        Private _substitutionValue As String
        Private _tableName As String
        Private _connection As BaseClasses.Configuration.DatabaseConnection
        Private _databaseName As String
        Private _serverName As String
        Private _databaseConnectionName As String
        Private _serverDisplayName As String

        ''' <summary>
        ''' Neither argument is checked, so Nothing or "" is stored as given.
        ''' </summary>
        Friend Sub New(ByVal substitutionType As String, ByVal substitutionValue As String)
            _substitutionType = substitutionType
            _substitutionValue = substitutionValue
        End Sub

        ''' <summary>
        ''' The type can still be replaced after construction; the setter stores any string without
        ''' validation.
        ''' </summary>
        Friend Property SubstitutionType() As String
            Get
                Return _substitutionType
            End Get
            Set(ByVal value As String)
                _substitutionType = value
            End Set
        End Property

        Friend Property SubstitutionValue() As String
            Get
                Return _substitutionValue
            End Get
            Set(ByVal value As String)
                _substitutionValue = value
            End Set
        End Property

        ''' <summary>
        ''' The table name is stored apart from Connection; setting one leaves the other unchanged.
        ''' </summary>
        Friend Property TableName() As String
            Get
                Return _tableName
            End Get
            Set(ByVal value As String)
                _tableName = value
            End Set
        End Property

        Friend Property Connection() As BaseClasses.Configuration.DatabaseConnection
            Get
                Return _connection
            End Get
            Set(ByVal value As BaseClasses.Configuration.DatabaseConnection)
                _connection = value
            End Set
        End Property

        ''' <summary>
        ''' DatabaseName, ServerName, DatabaseConnectionName and ServerDisplayName are independent
        ''' fields with no link to Connection; a caller that changes the connection must set these
        ''' too if they should match it.
        ''' </summary>
        Friend Property DatabaseName() As String
            Get
                Return _databaseName
            End Get
            Set(ByVal value As String)
                _databaseName = value
            End Set
        End Property

        Friend Property ServerName() As String
            Get
                Return _serverName
            End Get
            Set(ByVal value As String)
                _serverName = value
            End Set
        End Property

        Friend Property DatabaseConnectionName() As String
            Get
                Return _databaseConnectionName
            End Get
            Set(ByVal value As String)
                _databaseConnectionName = value
            End Set
        End Property

        ''' <summary>
        ''' ServerDisplayName is kept beside ServerName rather than derived from it, so the two can
        ''' differ and changing one does not update the other.
        ''' </summary>
        Friend Property ServerDisplayName() As String
            Get
                Return _serverDisplayName
            End Get
            Set(ByVal value As String)
                _serverDisplayName = value
            End Set
        End Property
    End Class

End Namespace
