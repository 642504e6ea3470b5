' Holds the settings of one database connection: server, database, Windows-authentication flag,
' owner, description and an options table. Each property reads and writes its own Friend field
' with no checks, so code in the assembly can just as well set the fields directly and both routes
' see the same values.
Namespace Designer
    Friend Class ConnectionInfo

        Friend _serverName, _databaseName As String
        Friend _useWindowsAuth As Boolean
        Friend _ownerName, _description As String
        Friend _optionTable As Hashtable
        Friend Property ServerName() As String
            Get
                Return _serverName
            End Get
            Set(ByVal value As String)
                _serverName = value
            End Set
        End Property
        Friend Property DatabaseName() As String
            Get
                Return _databaseName
            End Get
            Set(ByVal value As String)
                _databaseName = value
            End Set
        End Property
        Friend Property UseWindowsAuth() As Boolean
            Get
                Return _useWindowsAuth
            End Get
            Set(ByVal value As Boolean)
                _useWindowsAuth = value
            End Set
        End Property
        Friend Property OwnerName() As String
            Get
                Return _ownerName
            End Get
            Set(ByVal value As String)
                _ownerName = value
            End Set
        End Property
        Friend Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                _description = value
            End Set
        End Property
        ''' <summary>
        ''' Joins every key and value of the table as "key,value;" in the Hashtable's enumeration
        ''' order, which is not sorted; for example a single entry ID mapped to 7 gives "ID,7;", and
        ''' an empty table gives an empty string.
        ''' </summary>
        Private Function getPKString(ByVal PKHashTable As Hashtable) As String

            Dim pkstring As String = ""
            Dim pkenumerator As IDictionaryEnumerator = PKHashTable.GetEnumerator
            While pkenumerator.MoveNext
                pkstring = pkstring & CStr(pkenumerator.Key) & "," & CStr(pkenumerator.Value) & ";"
            End While
            Return pkstring

        End Function

        ''' <summary>
        ''' Hands out the stored Hashtable itself, so changes made through the returned table show
        ''' up in this object.
        ''' </summary>
        Friend Property Options() As Hashtable
            Get
                Return _optionTable
            End Get
            Set(ByVal value As Hashtable)
                _optionTable = value
            End Set
        End Property
    End Class
End Namespace
