' Stands in for BaseClasses.Data.SqlProvider of the outside BaseClasses runtime library: what the
' data adapters know of each kind of database, identifier quoting, and the named transaction the
' data access of a thread runs in, over ADO.NET (System.Data.Common).
Imports System.Data.Common

Namespace BaseClasses.Data.SqlProvider

    ''' <summary>The SQL helpers, adapter metadata and transactions of the data access classes.</summary>
    Friend NotInheritable Class NamespaceDoc
    End Class

    ''' <summary>What an adapter needs to know of its kind of database to write its SQL.</summary>
    <Serializable()>
    Public Class AdapterMetaData

        Public Enum SQLAdapterType
            SqlServer
            Oracle
            MySql
            Access
            Generic
        End Enum

        Friend Sub New(ByVal adapterType As SQLAdapterType, ByVal identityQuery As String)
            Me.AdapterType = adapterType
            Me.IdentityQuery = identityQuery
        End Sub

        Friend ReadOnly Property AdapterType As SQLAdapterType
        ''' <summary>The query that reads the identity value the last insert of the connection made; Nothing when the database has none.</summary>
        Friend ReadOnly Property IdentityQuery As String

        ''' <summary>The marker of parameter index in SQL text: "?" for OLE DB, ":pN" for Oracle, "@pN" for the rest.</summary>
        Friend Function ParameterMarker(ByVal index As Integer) As String
            Select Case AdapterType
                Case SQLAdapterType.Access : Return "?"
                Case SQLAdapterType.Oracle : Return ":p" & index
                Case Else : Return "@p" & index
            End Select
        End Function

        ''' <summary>The metadata of the database a connection of the given ADO.NET class reaches.</summary>
        Friend Shared Function ForConnection(ByVal connection As DbConnection) As AdapterMetaData
            Dim name As String = connection.GetType().FullName
            If name.StartsWith("System.Data.SqlClient") Then Return New AdapterMetaData(SQLAdapterType.SqlServer, "SELECT SCOPE_IDENTITY()")
            If name.StartsWith("System.Data.OracleClient") OrElse name.StartsWith("Oracle.") Then Return New AdapterMetaData(SQLAdapterType.Oracle, Nothing)
            If name.StartsWith("MySql.") Then Return New AdapterMetaData(SQLAdapterType.MySql, "SELECT LAST_INSERT_ID()")
            If name.StartsWith("System.Data.OleDb") Then Return New AdapterMetaData(SQLAdapterType.Access, "SELECT @@IDENTITY")
            If name.IndexOf("Sqlite", StringComparison.OrdinalIgnoreCase) >= 0 Then Return New AdapterMetaData(SQLAdapterType.Generic, "SELECT last_insert_rowid()")
            Return New AdapterMetaData(SQLAdapterType.Generic, Nothing)
        End Function
    End Class

    Public Class RDbAdapterUtils
        ''' <summary>name quoted as an identifier of the given kind of database.</summary>
        Public Shared Function EncodeIdentifier(ByVal name As String, ByVal adapterType As AdapterMetaData.SQLAdapterType) As String
            If name Is Nothing Then Return Nothing
            Select Case adapterType
                Case AdapterMetaData.SQLAdapterType.SqlServer, AdapterMetaData.SQLAdapterType.Access
                    Return "[" & name.Replace("]", "]]") & "]"
                Case AdapterMetaData.SQLAdapterType.MySql
                    Return "`" & name.Replace("`", "``") & "`"
                Case Else
                    Return """" & name.Replace("""", """""") & """"
            End Select
        End Function
    End Class

    ''' <summary>
    ''' A named transaction of the current thread. While it is current, the data access of the thread
    ''' runs in it: one database transaction for each connection string, all ended together by Commit
    ''' or RollBack. Release ends it as current, rolling back what was not committed.
    ''' </summary>
    Public Class SqlTransaction
        <ThreadStatic()> Private Shared _current As SqlTransaction

        Private ReadOnly _transactions As New Dictionary(Of String, DbTransaction)

        Private Sub New()
        End Sub


        ''' <summary>The transaction of the current thread; Nothing when none is open.</summary>
        Friend Shared ReadOnly Property Current As SqlTransaction
            Get
                Return _current
            End Get
        End Property

        ''' <summary>The current transaction of the thread, or a new one that becomes current; name tells what work opens it.</summary>
        Public Shared Function GetOrCreateTransaction(ByVal name As String) As SqlTransaction
            If _current Is Nothing Then _current = New SqlTransaction()
            Return _current
        End Function

        ''' <summary>The open database transaction for connectionString, begun on a new connection the first time.</summary>
        Friend Function GetDbTransaction(ByVal factory As DbProviderFactory, ByVal connectionString As String) As DbTransaction
            Dim tx As DbTransaction = Nothing
            If Not _transactions.TryGetValue(connectionString, tx) Then
                Dim connection As DbConnection = factory.CreateConnection()
                connection.ConnectionString = connectionString
                connection.Open()
                tx = connection.BeginTransaction()
                _transactions(connectionString) = tx
            End If
            Return tx
        End Function

        Public Sub Commit()
            EndAll(True)
        End Sub

        Public Sub RollBack()
            EndAll(False)
        End Sub

        ''' <summary>Rolls back what was not committed and stops being the current transaction.</summary>
        Public Sub Release()
            EndAll(False)
            If _current Is Me Then _current = Nothing
        End Sub

        Private Sub EndAll(ByVal commit As Boolean)
            For Each tx As DbTransaction In _transactions.Values
                Dim connection As DbConnection = tx.Connection
                Try
                    If commit Then tx.Commit() Else tx.Rollback()
                Finally
                    If connection IsNot Nothing Then connection.Close()
                End Try
            Next
            _transactions.Clear()
        End Sub
    End Class

End Namespace
