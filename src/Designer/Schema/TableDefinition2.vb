' Holds a table's layout, its database connection and a column array that is loaded on first read,
' and sets the user-source permission flags. ColumnDefinitions calls LoadColumns only while
' _columnsLoaded is False. Columns writes the default indexer and the CanEdit, CanDelete and
' CanView entries, all for DataSources.User.
Namespace Designer.Schema

    Partial Friend Class TableDefinition2
        Implements System.IDisposable

        Friend Layout As TableLayout
        ''' <summary>
        ''' Set to False by the constructor, so the first read of ColumnDefinitions always calls
        ''' LoadColumns.
        ''' </summary>
        Friend _columnsLoaded As Boolean
        Friend ColumnList As ColumnDefinition()
        Friend DbConnection As BaseClasses.Configuration.DatabaseConnection

        Friend Sub New()
            _columnsLoaded = False
        End Sub

        Friend ReadOnly Property CurrentLayout() As TableLayout
            Get
                Return Layout
            End Get
        End Property

        Friend Property Connection() As BaseClasses.Configuration.DatabaseConnection
            Get
                Return DbConnection
            End Get
            Set(ByVal value As BaseClasses.Configuration.DatabaseConnection)
                DbConnection = value
            End Set
        End Property

        Friend Shared Function JoinNames(ByVal first As String, ByVal second As String) As String
            ' For example, JoinNames("Orders", "Id") gives "Orders_Id".
            Return first & "_" & second
        End Function

        ''' <summary>
        ''' Passing True clears the other three user flags and keeps viewing on, with no database check.
        ''' Passing False sets all four back to True.
        ''' </summary>
        Friend Sub Columns(ByVal isReadOnly As Boolean)
            If isReadOnly Then
                Me(DefinitionDocument.DataSources.User) = False
                Me.CanEditRecords(DefinitionDocument.DataSources.User) = False
                Me.CanDeleteRecords(DefinitionDocument.DataSources.User) = False
                Me.CanViewRecords(DefinitionDocument.DataSources.User) = True
            Else
                ' Only the False branch checks the database. When IsWritableInDatabase returns
                ' False, it throws ArgumentException before any flag is changed.
                If Not Me.IsWritableInDatabase() Then
                    Throw New System.ArgumentException("You cannot setup the read-only flag if the table is already read-only from the database.")
                End If
                Me(DefinitionDocument.DataSources.User) = True
                Me.CanEditRecords(DefinitionDocument.DataSources.User) = True
                Me.CanDeleteRecords(DefinitionDocument.DataSources.User) = True
                Me.CanViewRecords(DefinitionDocument.DataSources.User) = True
            End If
        End Sub

        Friend ReadOnly Property ColumnDefinitions() As ColumnDefinition()
            Get
                ' This getter never sets _columnsLoaded itself, so whether later reads skip
                ' LoadColumns depends on LoadColumns setting it.
                If Not _columnsLoaded Then
                    Me.LoadColumns()
                End If
                Return ColumnList
            End Get
        End Property

    End Class

End Namespace
