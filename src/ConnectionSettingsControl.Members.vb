Partial Friend Class ConnectionSettingsControl

    Private _addServerDialog As GalvaVik.DesignerUI.DatabaseServerDialog
    Private _isSelectedTableLinked As Boolean
    Private _fields As New ArrayList

    ''' <summary>
    ''' The dialog used to add a database server to the server list.
    ''' </summary>
    Friend Property AddSvrDlg() As GalvaVik.DesignerUI.DatabaseServerDialog
        Get
            Return _addServerDialog
        End Get
        Set(ByVal Value As GalvaVik.DesignerUI.DatabaseServerDialog)
            _addServerDialog = Value
        End Set
    End Property

    ''' <summary>
    ''' Whether the selected table is already linked into the application's schema, as found by
    ''' the last UpdateIsTableLinkedFlag.
    ''' </summary>
    Friend ReadOnly Property IsSelectedTableLinked() As Boolean
        Get
            Return _isSelectedTableLinked
        End Get
    End Property

    Friend Sub UpdateIsTableLinkedFlag()
        Dim server As String = SelectedText(cmbServers)
        Dim database As String = SelectedText(cmbDatabase)
        Dim table As String = SelectedText(cmbTable)
        _isSelectedTableLinked = (table <> "") AndAlso _
            GalvaVik.Designer.SchemaManagement.Common.SchemaMgr.GetCurrentlyLinkedTableDefinition(server, database, table) IsNot Nothing
    End Sub

    ''' <summary>
    ''' Selects the item of that text (case ignored) and returns its index, -1 when there is none.
    ''' populating marks the control as populating while the selection changes.
    ''' </summary>
    Friend Function SelectServer(ByVal serverName As String, ByVal populating As Boolean) As Integer
        Return SelectItem(cmbServers, serverName, populating)
    End Function

    Friend Function SelectDatabase(ByVal databaseName As String, ByVal populating As Boolean) As Integer
        Return SelectItem(cmbDatabase, databaseName, populating)
    End Function

    Friend Function SelectTable(ByVal tableName As String, ByVal populating As Boolean) As Integer
        Dim index As Integer = SelectItem(cmbTable, tableName, populating)
        UpdateIsTableLinkedFlag()
        Return index
    End Function

    Private Function SelectItem(ByVal box As ComboBox, ByVal text As String, ByVal populating As Boolean) As Integer
        Dim index As Integer = -1
        If text IsNot Nothing Then index = box.FindStringExact(text)
        Dim wasPopulating As Boolean = IsPopulating
        IsPopulating = populating
        Try
            box.SelectedIndex = index
        Finally
            IsPopulating = wasPopulating
        End Try
        Return index
    End Function

    ''' <summary>
    ''' Fills the server list with one entry per server of the application's connections;
    ''' each entry carries the server's first connection. reload=False keeps a list already filled.
    ''' </summary>
    Friend Sub InitializeServerList(ByVal reload As Boolean)
        If IsInitialized AndAlso Not reload Then Return
        CursorBegin()
        IsPopulating = True
        Try
            ConnectionListField = GalvaVik.Designer.DesignerUtilities2.CreateDataAccess().GetConnections()
            Connections = CType(ConnectionListField.ToArray(GetType(BaseClasses.Configuration.DatabaseConnection)), BaseClasses.Configuration.DatabaseConnection())
            cmbServers.Items.Clear()
            cmbDatabase.Items.Clear()
            cmbTable.Items.Clear()
            For Each connection As BaseClasses.Configuration.DatabaseConnection In Connections
                If cmbServers.FindStringExact(connection.DatabaseServer) < 0 Then
                    cmbServers.Items.Add(New RichListItem(connection.DatabaseServer, connection.DatabaseServer, connection))
                End If
            Next
            cmbServers.Enabled = (cmbServers.Items.Count > 0)
            InitializedFlag = True
        Finally
            IsPopulating = False
            CursorEnd()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the database list with the databases of the application's connections on the
    ''' selected server, and empties the table list.
    ''' </summary>
    Friend Sub OnCmbServer_SelectedIndexChanged()
        Dim server As String = SelectedText(cmbServers)
        SetCurrentServer(server)
        cmbDatabase.Items.Clear()
        cmbTable.Items.Clear()
        If Connections IsNot Nothing Then
            For Each connection As BaseClasses.Configuration.DatabaseConnection In Connections
                If String.Compare(connection.DatabaseServer, server, True) = 0 AndAlso cmbDatabase.FindStringExact(connection.DatabaseName) < 0 Then
                    cmbDatabase.Items.Add(New RichListItem(connection.DatabaseName, connection.DatabaseName, connection))
                End If
            Next
        End If
        cmbDatabase.Enabled = (cmbDatabase.Items.Count > 0)
        cmbTable.Enabled = False
    End Sub

    ''' <summary>
    ''' Records the selected database and fills the table list with the tables read through its
    ''' connection and the application's custom queries on it; with reportError the user is told
    ''' when the tables cannot be read.
    ''' </summary>
    Friend Sub On_CmbDatabase_SelectedIndexChanged(ByVal reportError As Boolean)
        SetCurrentDatabase(SelectedText(cmbDatabase))
        cmbTable.Items.Clear()
        If SelectedConnection() IsNot Nothing Then
            CursorBegin()
            Try
                Dim tables As ArrayList = GalvaVik.Designer.SchemaLookup.GetTableNames(SelectedConnection())
                If tables IsNot Nothing Then
                    For Each table As Object In tables
                        cmbTable.Items.Add(New RichListItem(table.ToString(), table.ToString(), SelectedConnection()))
                    Next
                    ' The application's custom queries on the database follow its tables.
                    For Each query As GalvaVik.Designer.SchemaManagement.XmlTableDefinition In GalvaVik.Designer.ApplicationFunctions.GetLinkedTables(False)
                        If query.Type = GalvaVik.Designer.Definition.TABLETYPES.VIRTUAL AndAlso query.Connection IsNot Nothing AndAlso String.Compare(query.Connection.DatabaseName, SelectedText(cmbDatabase), True) = 0 Then
                            cmbTable.Items.Add(New RichListItem(query.TableName, query.TableName, SelectedConnection()))
                        End If
                    Next
                ElseIf reportError Then
                    GalvaVik.Designer.DesignerUtilities2.ShowMessage(Me, "Database", "The tables of database " & SelectedText(cmbDatabase) & " could not be read.")
                End If
            Finally
                CursorEnd()
            End Try
        End If
        cmbTable.Enabled = (cmbTable.Items.Count > 0)
    End Sub

    ''' <summary>
    ''' Reads the selected table's column names into Fields. False when no table is selected or
    ''' its columns cannot be read; with reportError the user is told why.
    ''' </summary>
    Friend Function OnCmbTable_SelectedIndexChanged(ByVal reportError As Boolean) As Boolean
        Dim table As String = SelectedText(cmbTable)
        CurrentTableField = table
        _fields = New ArrayList
        UpdateIsTableLinkedFlag()
        If table = "" OrElse SelectedConnection() Is Nothing Then Return False
        Dim columns As GalvaVik.Designer.ColumnInfo() = GalvaVik.Designer.SchemaLookup.GetColumns(table, SelectedConnection())
        If columns Is Nothing Then
            If reportError Then
                GalvaVik.Designer.DesignerUtilities2.ShowMessage(Me, "Table", "The columns of table " & table & " could not be read.")
            End If
            Return False
        End If
        For Each column As GalvaVik.Designer.ColumnInfo In columns
            _fields.Add(column.ColumnName)
        Next
        Return True
    End Function

    ''' <summary>The column names of the selected table, read by OnCmbTable_SelectedIndexChanged.</summary>
    Friend ReadOnly Property Fields() As ArrayList
        Get
            Return _fields
        End Get
    End Property

    ''' <summary>
    ''' Links the selected table into the application: its connection is kept in the
    ''' configuration and its definition, read from the database, joins the linked tables.
    ''' False when its definition cannot be read; with reportError the user is told.
    ''' </summary>
    Friend Function LinkSelectedTable(ByVal reportError As Boolean) As Boolean
        Dim table As String = SelectedText(cmbTable)
        Dim connection As BaseClasses.Configuration.DatabaseConnection = SelectedConnection()
        If table = "" OrElse connection Is Nothing Then Return False
        Dim definition As GalvaVik.Designer.SchemaManagement.XmlTableDefinition = _
            GalvaVik.Designer.SchemaManagement.SchemaManager.GetTableSchema(table, connection.ConnectionName, connection)
        If definition Is Nothing Then
            If reportError Then
                GalvaVik.Designer.DesignerUtilities2.ShowMessage(Me, "Table", "Table " & table & " could not be linked.")
            End If
            Return False
        End If
        GalvaVik.Designer.DesignerUtilities2.CreateDataAccess().CheckConnection(connection)
        GalvaVik.Designer.SchemaManagement.Common.SchemaMgr.Link(definition)
        ' Its definition file in the data access folder keeps it in the application (as the
        ' Application Wizard keeps its tables); what marks the table later is saved there.
        Dim filePath As String = GalvaVik.Designer.DesignerUtilities.GetDataAccessPath("", GalvaVik.Designer.NameFormatter.GetTableFileName(definition.TableName))
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(filePath))
        If Not IO.File.Exists(filePath) Then definition.Definition.XmlDocument.Save(filePath)
        UpdateIsTableLinkedFlag()
        Return True
    End Function

    Private Function SelectedConnection() As BaseClasses.Configuration.DatabaseConnection
        Dim item As RichListItem = TryCast(cmbDatabase.SelectedItem, RichListItem)
        If item Is Nothing Then Return Nothing
        Return TryCast(item.Info, BaseClasses.Configuration.DatabaseConnection)
    End Function

    Private Shared Function SelectedText(ByVal box As ComboBox) As String
        If box.SelectedItem Is Nothing Then Return ""
        Return box.GetItemText(box.SelectedItem)
    End Function

End Class
