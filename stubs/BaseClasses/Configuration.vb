' Stands in for BaseClasses.Configuration of the outside BaseClasses runtime library: a database
' connection as the designer and the generated applications keep it in their configuration, and
' the appSettings keys of the generated applications, written from the designer's calls.
Imports System.IO
Imports System.Text

Namespace BaseClasses.Configuration

    ''' <summary>The database connections and application settings of generated applications.</summary>
    Friend NotInheritable Class NamespaceDoc
    End Class

    ''' <summary>
    ''' One database connection: its name, server type, server (for Access the .mdb file), database,
    ''' account and OLE DB provider. It is kept in configuration as a connection string
    ''' (ToConfigurationString / Parse) and hands out the connection strings of each client.
    ''' </summary>
    <Serializable()>
    Public Class DatabaseConnection

        ''' <summary>Each kind of server goes by its product name and by the client that reaches it.</summary>
        Public Enum ServerType
            MicrosoftSqlServer = 1
            SqlServer = 1
            NativeWindowsNet = 1
            OracleServer = 2
            Oracle = 2
            NativeOracleOci = 2
            MySqlServer = 3
            OdbcMySQL = 3
            MicrosoftAccess = 4
            Access = 4
            OleDbAccess = 4
            PostgreSql = 5
        End Enum

        ''' <summary>The native clients ToConnectionString can write for.</summary>
        Public Enum ConnectionType
            SqlServer
            Oracle
            MySql
        End Enum

        Public Delegate Function ShouldGenerateStoreProceduresDelegate(ByVal connection As DatabaseConnection) As Boolean

        Private _typeOfServer As ServerType = ServerType.MicrosoftSqlServer
        Private _applicationDirectory As String

        Public Property ConnectionName As String
        Public Property DatabaseServer As String
        Public Property DatabaseName As String
        Public Property UserName As String
        Public Property Password As String
        Public Property IntegratedSecurity As Boolean
        ''' <summary>The OLE DB provider; Nothing means the usual one for the server type.</summary>
        Public Property Provider As String
        ''' <summary>The OLE DB Mode (e.g. "1" read only, "16" share deny none); Nothing leaves it out.</summary>
        Public Property Mode As String

        Public Sub New()
        End Sub

        ''' <summary>A connection whose relative Access file paths are taken from applicationDirectory.</summary>
        Public Sub New(ByVal applicationDirectory As String)
            _applicationDirectory = applicationDirectory
        End Sub

        ''' <summary>A copy of other.</summary>
        Public Sub New(ByVal other As DatabaseConnection)
            _applicationDirectory = other._applicationDirectory
            _typeOfServer = other._typeOfServer
            ConnectionName = other.ConnectionName
            DatabaseServer = other.DatabaseServer
            DatabaseName = other.DatabaseName
            UserName = other.UserName
            Password = other.Password
            IntegratedSecurity = other.IntegratedSecurity
            Provider = other.Provider
            Mode = other.Mode
        End Sub

        Public Property TypeOfServer As ServerType
            Get
                Return _typeOfServer
            End Get
            Set(ByVal value As ServerType)
                _typeOfServer = value
            End Set
        End Property

        ''' <summary>The server as shown to the user: for Access the file name, else the server name.</summary>
        Public ReadOnly Property DatabaseServerDisplayName As String
            Get
                If _typeOfServer = ServerType.MicrosoftAccess AndAlso DatabaseServer IsNot Nothing Then
                    Return DatabaseServer.Substring(DatabaseServer.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
                End If
                Return DatabaseServer
            End Get
        End Property

        ''' <summary>The Access file with a relative path taken from the application directory.</summary>
        Private ReadOnly Property DataFilePath As String
            Get
                If DatabaseServer Is Nothing OrElse Path.IsPathRooted(DatabaseServer) OrElse String.IsNullOrEmpty(_applicationDirectory) Then
                    Return DatabaseServer
                End If
                Return Path.Combine(_applicationDirectory, DatabaseServer)
            End Get
        End Property

        ''' <summary>The connection string of the native client of this server type.</summary>
        Public Function ToConnectionString() As String
            Select Case _typeOfServer
                Case ServerType.Oracle
                    Return ToConnectionString(ConnectionType.Oracle, False)
                Case ServerType.MySqlServer
                    Return ToConnectionString(ConnectionType.MySql, False)
                Case ServerType.MicrosoftAccess
                    Return ToOleDBConnectionString()
                Case Else
                    Return ToConnectionString(ConnectionType.SqlServer, False)
            End Select
        End Function

        ''' <summary>The connection string of the given client; hidePassword writes the password as *****.</summary>
        Public Function ToConnectionString(ByVal client As ConnectionType, ByVal hidePassword As Boolean) As String
            Dim pwd As String = If(hidePassword AndAlso Not String.IsNullOrEmpty(Password), "*****", Password)
            Dim sb As New StringBuilder()
            Select Case client
                Case ConnectionType.MySql
                    Append(sb, "Server", DatabaseServer)
                    Append(sb, "Database", DatabaseName)
                    Append(sb, "Uid", UserName)
                    Append(sb, "Pwd", pwd)
                Case ConnectionType.Oracle
                    Append(sb, "Data Source", DatabaseServer)
                    If IntegratedSecurity Then
                        Append(sb, "Integrated Security", "yes")
                    Else
                        Append(sb, "User ID", UserName)
                        Append(sb, "Password", pwd)
                    End If
                Case Else
                    Append(sb, "Data Source", DatabaseServer)
                    Append(sb, "Initial Catalog", DatabaseName)
                    If IntegratedSecurity Then
                        Append(sb, "Integrated Security", "SSPI")
                    Else
                        Append(sb, "User ID", UserName)
                        Append(sb, "Password", pwd)
                    End If
            End Select
            Return sb.ToString()
        End Function

        ''' <summary>The OLE DB connection string, with the provider of the server type when none is set.</summary>
        Public Function ToOleDBConnectionString() As String
            Dim sb As New StringBuilder()
            Append(sb, "Provider", If(String.IsNullOrEmpty(Provider), DefaultOleDbProvider(_typeOfServer), Provider))
            If _typeOfServer = ServerType.MicrosoftAccess Then
                Append(sb, "Data Source", DataFilePath)
                Append(sb, "User ID", UserName)
                Append(sb, "Jet OLEDB:Database Password", Password)
            Else
                Append(sb, "Data Source", DatabaseServer)
                Append(sb, "Initial Catalog", DatabaseName)
                If IntegratedSecurity Then
                    Append(sb, "Integrated Security", "SSPI")
                Else
                    Append(sb, "User ID", UserName)
                    Append(sb, "Password", Password)
                End If
            End If
            Append(sb, "Mode", Mode)
            Return sb.ToString()
        End Function

        Private Shared Function DefaultOleDbProvider(ByVal type As ServerType) As String
            Select Case type
                Case ServerType.MicrosoftAccess : Return "Microsoft.Jet.OLEDB.4.0"
                Case ServerType.Oracle : Return "OraOLEDB.Oracle"
                Case ServerType.MySqlServer : Return "MySQLProv"
                Case ServerType.PostgreSql : Return "PostgreSQL OLE DB Provider"
                Case Else : Return "SQLOLEDB"
            End Select
        End Function

        ''' <summary>The value kept in configuration under ConnectionName; Parse reads it back.</summary>
        Public Function ToConfigurationString() As String
            Dim sb As New StringBuilder()
            Append(sb, "ServerType", _typeOfServer.ToString())
            Append(sb, "Provider", Provider)
            Append(sb, "Data Source", DatabaseServer)
            Append(sb, "Initial Catalog", DatabaseName)
            If IntegratedSecurity Then
                Append(sb, "Integrated Security", "SSPI")
            Else
                Append(sb, "User ID", UserName)
                Append(sb, "Password", Password)
            End If
            Append(sb, "Mode", Mode)
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' The connection named name kept as value (a connection string: ServerType, Provider,
        ''' Data Source or Server, Initial Catalog or Database, User ID, Password, Integrated
        ''' Security, Mode). Without ServerType the kind of server follows from the provider.
        ''' </summary>
        Public Shared Function Parse(ByVal name As String, ByVal value As String, ByVal applicationDirectory As String) As DatabaseConnection
            Dim result As New DatabaseConnection(applicationDirectory)
            result.ConnectionName = name
            Dim builder As New System.Data.Common.DbConnectionStringBuilder()
            builder.ConnectionString = value
            Dim typeSet As Boolean = False
            For Each key As String In builder.Keys
                Dim v As String = CStr(builder(key))
                Select Case key.ToLowerInvariant()
                    Case "servertype"
                        result._typeOfServer = CType([Enum].Parse(GetType(ServerType), v, True), ServerType)
                        typeSet = True
                    Case "provider" : result.Provider = v
                    Case "data source", "server" : result.DatabaseServer = v
                    Case "initial catalog", "database" : result.DatabaseName = v
                    Case "user id", "uid" : result.UserName = v
                    Case "password", "pwd", "jet oledb:database password" : result.Password = v
                    Case "integrated security", "trusted_connection"
                        result.IntegratedSecurity = (String.Compare(v, "SSPI", True) = 0 OrElse String.Compare(v, "true", True) = 0 OrElse String.Compare(v, "yes", True) = 0)
                    Case "mode" : result.Mode = v
                End Select
            Next
            If Not typeSet Then result._typeOfServer = ServerTypeOfProvider(result.Provider)
            Return result
        End Function

        Private Shared Function ServerTypeOfProvider(ByVal provider As String) As ServerType
            Dim p As String = If(provider, "").ToUpperInvariant()
            If p.Contains("JET") OrElse p.Contains("ACE.OLEDB") Then Return ServerType.MicrosoftAccess
            If p.Contains("ORA") Then Return ServerType.Oracle
            If p.Contains("MYSQL") Then Return ServerType.MySqlServer
            If p.Contains("POSTGRES") OrElse p.Contains("PGSQL") Then Return ServerType.PostgreSql
            Return ServerType.MicrosoftSqlServer
        End Function

        ''' <summary>
        ''' The ADO.NET provider that data access reaches this connection with: the one Provider
        ''' names when it is an installed ADO.NET provider, else the client of the server type
        ''' (OLE DB for Access and PostgreSQL).
        ''' </summary>
        Friend Function GetProviderFactory() As System.Data.Common.DbProviderFactory
            Return System.Data.Common.DbProviderFactories.GetFactory(ProviderInvariantName())
        End Function

        ''' <summary>The connection string for GetProviderFactory's provider.</summary>
        Friend Function ToProviderConnectionString() As String
            If IsAdoNetProvider(Provider) Then
                If _typeOfServer = ServerType.MicrosoftAccess Then
                    Dim sb As New StringBuilder()
                    Append(sb, "Data Source", DataFilePath)
                    Return sb.ToString()
                End If
                Return ToConnectionString(ConnectionType.SqlServer, False)
            End If
            Select Case _typeOfServer
                Case ServerType.MicrosoftAccess, ServerType.PostgreSql : Return ToOleDBConnectionString()
                Case Else : Return ToConnectionString()
            End Select
        End Function

        Private Function ProviderInvariantName() As String
            If IsAdoNetProvider(Provider) Then Return Provider
            Select Case _typeOfServer
                Case ServerType.Oracle : Return "System.Data.OracleClient"
                Case ServerType.MySqlServer : Return "MySql.Data.MySqlClient"
                Case ServerType.MicrosoftAccess, ServerType.PostgreSql : Return "System.Data.OleDb"
                Case Else : Return "System.Data.SqlClient"
            End Select
        End Function

        Private Shared Function IsAdoNetProvider(ByVal name As String) As Boolean
            If String.IsNullOrEmpty(name) Then Return False
            For Each row As DataRow In System.Data.Common.DbProviderFactories.GetFactoryClasses().Rows
                If String.Compare(CStr(row("InvariantName")), name, StringComparison.OrdinalIgnoreCase) = 0 Then Return True
            Next
            Return False
        End Function

        ''' <summary>Asks the given rule whether stored procedures are generated for this connection.</summary>
        Public Function ShouldGenerateStoreProcedures(ByVal rule As ShouldGenerateStoreProceduresDelegate) As Boolean
            If rule Is Nothing Then Return False
            Return rule(Me)
        End Function

        Private Shared Sub Append(ByVal sb As StringBuilder, ByVal key As String, ByVal value As String)
            If String.IsNullOrEmpty(value) Then Return
            System.Data.Common.DbConnectionStringBuilder.AppendKeyValuePair(sb, key, value)
        End Sub

    End Class

    Public Class ApplicationSettings

        ''' <summary>The appSettings keys the generated applications read.</summary>
        Public Enum ConfigurationKey
            Name
            Connection
            Navigation
            Login
            ErrorPage
            ErrorTemplate
            StartPageLayoutFileName
            EncryptionKey
            EncryptionIV
            AppInfoAdminRoles
            AdminRoles
            ProprietoryRoles
            ProprietorySecurity
            BaseApplicationPage
            UserIdentityTableClassName
        End Enum

        Private Shared _current As ApplicationSettings

        ''' <summary>The settings of the running application (its appSettings).</summary>
        Public Shared ReadOnly Property Current() As ApplicationSettings
            Get
                If _current Is Nothing Then _current = New ApplicationSettings()
                Return _current
            End Get
        End Property

        ''' <summary>The sign-in page the application sends anonymous users to (its Login setting); "" without one.</summary>
        Public ReadOnly Property SignInPageUrl() As String
            Get
                Dim value As String = System.Configuration.ConfigurationManager.AppSettings(ConfigurationKey.Login.ToString())
                If value Is Nothing Then Return ""
                Return value.Trim()
            End Get
        End Property

        ''' <summary>The user table's access class, "Namespace.Class,Assembly" (its UserIdentityTableClassName setting).</summary>
        Friend ReadOnly Property UserIdentityTableClassName() As String
            Get
                Return System.Configuration.ConfigurationManager.AppSettings(ConfigurationKey.UserIdentityTableClassName.ToString())
            End Get
        End Property

        ''' <summary>The application's start page (its Navigation setting), Shared/Default.aspx without one.</summary>
        Friend ReadOnly Property StartPageUrl() As String
            Get
                Dim value As String = System.Configuration.ConfigurationManager.AppSettings(ConfigurationKey.Navigation.ToString())
                If String.IsNullOrEmpty(value) OrElse value.Trim() = "" Then Return "Shared/Default.aspx"
                Return value.Trim()
            End Get
        End Property
    End Class

End Namespace
