Imports BaseClasses.Utils

Partial Friend Class ConnectionSettingsControl

    Friend Const PleaseSelectServerText As String = "<Please select a server>"
    Friend Const PleaseSelectDatabaseText As String = "<Please select a database>"
    Friend Const PleaseSelectTableText As String = "<Please select a table>"

    'Default info tool tips
    Friend Const SelectServerHint As String = "Select a server (Enterprise Edition only)"
    Friend Const SelectDatabaseHint As String = "Select a database (Enterprise Edition only)"
    Friend Const SelectTableHint As String = "Select a table"

    'data member
    Friend Connections As BaseClasses.Configuration.DatabaseConnection()
    Friend ConnectionTable As System.Collections.Hashtable
    Friend ReadyFlag As Boolean
    Friend SelectedItemField As ListItem2
    ''' <summary>
    ''' Holds the cursor saved by CursorBegin for CursorEnd to restore.
    ''' </summary>
    Friend PreviousCursor As System.Windows.Forms.Cursor

    Friend CurrentServerField As String
    Friend CurrentDatabaseField As String
    Friend CurrentTableField As String
    Friend LastDatabaseField As String
    Friend LastServerField As String
    Friend LastTableField As String
    Friend PopulatingFlag As Boolean
    Friend AvailableItems As System.Collections.ArrayList
    Friend ConnectionListField As System.Collections.ArrayList
    Friend InitializedFlag As Boolean
    Friend ControlStateField As DatabaseConnectionWizardStep

    Private ReadOnly Property IsReady() As Boolean
        Get
            Return ReadyFlag
        End Get
    End Property

    Private ReadOnly Property SelectedItem() As ListItem2
        Get
            Return SelectedItemField
        End Get
    End Property

#Region " Change Cursor Shape"

    ''' <summary>
    ''' Pair each call with CursorEnd, because layout stays suspended until then; calling
    ''' CursorBegin twice in a row would save the wait cursor and lose the original one.
    ''' </summary>
    Private Sub CursorBegin()
        PreviousCursor = Me.Cursor
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.SuspendLayout()
    End Sub

    ''' <summary>
    ''' Restores the saved cursor and resumes layout, which also performs any layout held back since
    ''' CursorBegin.
    ''' </summary>
    Private Sub CursorEnd()
        Me.Cursor = PreviousCursor
        Me.ResumeLayout()
    End Sub

#End Region

    ''' <summary>
    ''' The Current and Last values are read here and written by the Set functions below or directly
    ''' through the Friend fields; CurrentTable has no setter function.
    ''' </summary>
    Friend ReadOnly Property CurrentServer() As String
        Get
            Return CurrentServerField
        End Get
    End Property

    Friend ReadOnly Property CurrentDatabase() As String
        Get
            Return CurrentDatabaseField
        End Get
    End Property

    Friend ReadOnly Property CurrentTable() As String
        Get
            Return CurrentTableField
        End Get
    End Property

    Friend ReadOnly Property LastDatabase() As String
        Get
            Return LastDatabaseField
        End Get
    End Property

    Friend ReadOnly Property LastServer() As String
        Get
            Return LastServerField
        End Get
    End Property

    Friend ReadOnly Property LastTable() As String
        Get
            Return LastTableField
        End Get
    End Property

    ''' <summary>
    ''' None of the Set functions assigns a return value, so each returns False; they only store the
    ''' given name.
    ''' </summary>
    Friend Function SetCurrentDatabase(ByVal dBase As String) As Boolean
        CurrentDatabaseField = dBase
    End Function

    Friend Function SetLastDatabase(ByVal dBase As String) As Boolean
        LastDatabaseField = dBase
    End Function

    Friend Function SetCurrentServer(ByVal serverName As String) As Boolean
        CurrentServerField = serverName
    End Function

    Friend Function SetLastTable(ByVal tableName As String) As Boolean
        LastTableField = tableName
    End Function

    Friend Function SetLastServer(ByVal serverName As String) As Boolean
        LastServerField = serverName
    End Function

    ''' <summary>
    ''' Linear search over Connections for the first entry whose server and database both match; it
    ''' returns Nothing when none does, and a Nothing array makes For Each throw.
    ''' </summary>
    Private Function getConnectionFromName(ByVal name As String, ByVal databaseName As String) As BaseClasses.Configuration.DatabaseConnection
        Dim conn As BaseClasses.Configuration.DatabaseConnection
        For Each conn In Connections
            If conn.DatabaseServer = name AndAlso conn.DatabaseName = databaseName Then
                Return conn

            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the position of the first item whose Value matches name ignoring case, or -1 when
    ''' box or name is Nothing or nothing matches. For example, with item values "srv1" and "SRV2",
    ''' name "srv2" gives 1. Every item must be a ListItem2, or the CType cast throws.
    ''' </summary>
    Private Function getIndexFromServerName(ByVal name As String, ByVal box As GalvaVik.Designer.DropDownTooltipComboBox) As Integer
        If (IsNothing(box) OrElse IsNothing(name)) Then
            Return -1
        End If
        ' Walks Items with an enumerator and counts positions by hand, so counter equals the
        ' item's index in the list.
        Dim E As System.Collections.IEnumerator = box.Items.GetEnumerator
        Dim counter As Integer = 0
        Dim current As ListItem2
        While (E.MoveNext)
            current = CType(E.Current, ListItem2)
            If (StringUtils.InvariantUCase(current.Value).Equals(StringUtils.InvariantUCase(name))) Then
                Return counter
            End If
            counter = counter + 1
        End While
        Return -1
    End Function

    Private Property IsPopulating() As Boolean
        Get
            Return PopulatingFlag
        End Get
        Set(ByVal Value As Boolean)
            PopulatingFlag = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the list itself, so callers that change it change the control's state.
    ''' </summary>
    Friend ReadOnly Property ConnectionList() As System.Collections.ArrayList
        Get
            Return ConnectionListField
        End Get
    End Property

    Friend ReadOnly Property IsInitialized() As Boolean
        Get
            Return InitializedFlag
        End Get
    End Property

    ''' <summary>
    ''' True when there is no connection, when it has no name, or when the name equals "&lt;New
    ''' Connection&gt;" in any letter case, for example "&lt;new connection&gt;".
    ''' </summary>
    Private Function valueDBIsDesignTimeDB(ByVal db As BaseClasses.Configuration.DatabaseConnection) As Boolean
        Return IsNothing(db) OrElse IsNothing(db.ConnectionName) _
        OrElse StringUtils.InvariantUCase(db.ConnectionName).Equals(StringUtils.InvariantUCase("<New Connection>"))
    End Function

    ''' <summary>
    ''' Compares the current edition name with the professional edition name, both upper-cased
    ''' invariantly so letter case does not matter.
    ''' </summary>
    Private Function isProfessionalEdition() As Boolean
        If StringUtils.InvariantUCase(GalvaVik.Designer.EditionManager.GetEdition()).Equals(StringUtils.InvariantUCase(GalvaVik.Designer.EditionManager.EditionNames.ProfessionalName)) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' ControlState is a plain stored value, and setting it triggers nothing here.
    ''' </summary>
    Friend Property ControlState() As DatabaseConnectionWizardStep
        Get
            Return ControlStateField
        End Get
        Set(ByVal Value As DatabaseConnectionWizardStep)
            ControlStateField = Value
        End Set
    End Property

End Class
