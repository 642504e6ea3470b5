' Implements a three-pane picker: a server/database tree (treeServers), a tree of available items
' (tvAvailableTables) and a tree of items the user has chosen (tvSelectedTables). Initialize must
' run first; it stores the connections, fills the chosen list, builds the server/database tree and
' then calls InitializeTablesList for the database left selected. The last chosen server and
' database are kept in SessionState under two keys, read when the database tree is rebuilt and
' written whenever a database becomes selected, so a rebuilt tree reopens on the same database.
' The flags _initializing and _ignoreTreeServerChange keep selection events from reloading the
' tables while trees are being filled.
Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.CSharpUtilities.CustomControls
Imports BaseClasses.Utils

Namespace DesignerUI
Partial Public Class DatabaseTableSelection

    Public Event TablesSelectionChanging(ByVal sender As Object, ByVal e As TablesSelectionEventsArgs)

    ''' <summary>
    ''' Texts of the top-level group nodes in both table trees; FindParentNode and
    ''' GetFirstSelectedDatabase find groups by comparing node text with these values.
    ''' </summary>
    Public Const NodeTypeTables As String = "Tables"
    Public Const NodeTypeViews As String = "Views"
    Public Const NodeTypeQueries As String = "Custom Queries"

    ''' <summary>
    ''' SessionState keys for the last chosen server display name and database name.
    ''' InitializeDatabaseList reads them, and SelectFirstDatabase and treeServers_AfterSelect write
    ''' them.
    ''' </summary>
    Public Const SelectedServerKey As String = "APP_WIZARD_SERVER"
    Public Const SelectedDatabaseKey As String = "APP_WIZARD_DATABASE"
    ''' <summary>
    ''' While True, treeServers_AfterSelect skips reloading the tables list; InitializeDatabaseList
    ''' sets it for the whole rebuild and clears it in Finally.
    ''' </summary>
    Private _ignoreTreeServerChange As Boolean = False
    ''' <summary>
    ''' When True, tvAvailableTables_BeforeSelect lets a top-level group node be selected normally
    ''' instead of turning the click into a select-all of its children.
    ''' </summary>
    Private _ignoreAvailableTableChange As Boolean = False
    ''' <summary>
    ''' Set only inside InitializeDatabaseList; both AfterSelect and BeforeSelect handlers return at
    ''' once while it is True.
    ''' </summary>
    Private _initializing As Boolean = False
    ''' <summary>
    ''' A custom query node kept aside; DeleteSelectedTableInSelectedTree hands it back to the
    ''' available tree under the Custom Queries group once the chosen list becomes empty.
    ''' </summary>
    Dim _SelectedQueryNode As System.Windows.Forms.TreeNode = Nothing
    Private _Connections As BaseClasses.Configuration.DatabaseConnection()
    Private Property Connections() As BaseClasses.Configuration.DatabaseConnection()
        Get
            Return _Connections
        End Get
        Set(ByVal value As BaseClasses.Configuration.DatabaseConnection())
            _Connections = value
        End Set
    End Property

    Private _SchamaMgr As Designer.SchemaManagement.SchemaManager
    Private Property SchemaMgr() As Designer.SchemaManagement.SchemaManager
        Get
            Return _SchamaMgr
        End Get
        Set(ByVal value As Designer.SchemaManagement.SchemaManager)
            _SchamaMgr = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        InsidePanelWizard = False
        ' The two buttons are wired here with AddHandler rather than Handles clauses, so the
        ' handlers run once per click only because the constructor runs once.
        AddHandler btnRemove.Click, AddressOf btnRemove_Click
        AddHandler btnAdd.Click, AddressOf btnAdd_Click
    End Sub

    Private _InsidePanelWizard As Boolean
    Public Property InsidePanelWizard() As Boolean
        Get
            Return _InsidePanelWizard
        End Get
        Set(ByVal value As Boolean)
            _InsidePanelWizard = value
        End Set
    End Property

    Private _expandCustomQuery As Boolean = False
    Public Property ExpandCustomQuery() As Boolean
        Get
            Return _expandCustomQuery
        End Get
        Set(ByVal value As Boolean)
            _expandCustomQuery = value
        End Set
    End Property

    Private _hideCustomQueryNode As Boolean = False
    Public Property HideCustomQueryNode() As Boolean
        Get
            Return _hideCustomQueryNode
        End Get
        Set(ByVal value As Boolean)
            _hideCustomQueryNode = value
        End Set
    End Property

    Private _IsEditMode As AppWizard.EditMode = AppWizard.EditMode.EditAppliction
    Public Property IsEditMode() As AppWizard.EditMode
        Get
            Return _IsEditMode
        End Get
        Set(ByVal Value As AppWizard.EditMode)
            _IsEditMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Both connections and selectedTables must be non-null or ArgumentNullException is thrown;
    ''' schemaMgr is stored without a check. The three Initialize* calls run in this order so the
    ''' chosen list exists before the database tree restores a selection, and the tables list is
    ''' built for whichever database ends up selected.
    ''' </summary>
    Public Sub Initialize(ByVal connections() As BaseClasses.Configuration.DatabaseConnection, ByVal schemaMgr As Designer.SchemaManagement.SchemaManager, ByVal selectedTables() As Designer.TableInfo, ByVal expandCustomQry As Boolean, Optional ByVal hideCustomQueryNode As Boolean = False)
        If connections Is Nothing Then
            Throw New ArgumentNullException("connections")
        End If

        If selectedTables Is Nothing Then
            Throw New ArgumentNullException("selectedTables")
        End If

        Me.Connections = connections
        Me.SchemaMgr = schemaMgr
        Me.ExpandCustomQuery = expandCustomQry

        ' The label names the server only when there is a single connection.
        If connections.Length = 1 Then
            If connections(0).TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.SqlServer Then
                lblDatabases.Text = "&Databases in " & connections(0).DatabaseServerDisplayName & ":"
            ElseIf connections(0).TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.PostgreSql Then
                lblDatabases.Text = "&Databases in " & connections(0).DatabaseServerDisplayName & ":"
            ElseIf connections(0).TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.Access Then
                lblDatabases.Text = connections(0).DatabaseServerDisplayName & ":"
            ElseIf connections(0).TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.Oracle Then
                lblDatabases.Text = "Schemas in " & connections(0).DatabaseServerDisplayName & ":"
                cbxShowSystemDbs.Text = "Show system schemas"
            Else
                lblDatabases.Text = "&Databases on " & connections(0).DatabaseServerDisplayName & ":"
            End If
        Else
            ' With more than one connection each server becomes a parent node, so the label names
            ' servers instead.
            lblDatabases.Text = "Database Servers:"
        End If
        Me.HideCustomQueryNode = hideCustomQueryNode
        InitializeSelectedTablesList(selectedTables)
        InitializeDatabaseList()
        InitializeTablesList()
    End Sub

    ''' <summary>
    ''' Rebuilds treeServers from scratch. With one connection its databases are top-level nodes;
    ''' with several, each server gets a node and its databases are children. It then restores the
    ''' session's database selection or falls back to SelectFirstDatabase.
    ''' </summary>
    Private Sub InitializeDatabaseList()
        Try
            _initializing = True
            treeServers.SuspendLayout()
            tvAvailableTables.SuspendLayout()
            _ignoreTreeServerChange = True

            Dim entry As BaseClasses.Configuration.DatabaseConnection

            Dim serverName As String = SessionState.Item(SelectedServerKey)
            Dim dbName As String = SessionState.Item(SelectedDatabaseKey)
            treeServers.Nodes.Clear()

            ' Try to get the previous selection // default to the database of the first connection
            If dbName = "" Then
                For Each entry In Connections
                    If serverName = "" OrElse StringUtils.InvariantUCase(entry.DatabaseServerDisplayName) = StringUtils.InvariantUCase(serverName) Then
                        dbName = entry.DatabaseName
                        Exit For
                    End If
                Next
            End If
            ' With a single connection every database is a candidate for selection; with several,
            ' only databases under the server matching the stored name (ignoring case) are, and
            ' that server node is expanded.
            Const shouldSelectServer As Boolean = True
            For Each entry In Connections
                Dim selectedSomething As Boolean = False
                Dim serverNode As System.Windows.Forms.TreeNode = Nothing
                If Connections.Length > 1 Then
                    ' AddNode reuses an existing node with the same text, so two connections with
                    ' the same display name share one server node and their databases merge under
                    ' it.
                    serverNode = AddNode(treeServers.Nodes, entry.DatabaseServerDisplayName)
                    If StringUtils.InvariantUCase(entry.DatabaseServerDisplayName).Equals(StringUtils.InvariantUCase(serverName)) Then
                        serverNode.Expand()
                        selectedSomething = True
                    End If
                Else
                    selectedSomething = shouldSelectServer
                End If
                ' The database list is fetched again on every rebuild, and the checkbox decides
                ' whether system databases (or schemas) are included.
                Dim dbConns As BaseClasses.Configuration.DatabaseConnection() = BuilderUtils.GetAllDatabases(entry, cbxShowSystemDbs.Checked)
                For Each dbConn As BaseClasses.Configuration.DatabaseConnection In dbConns
                    Dim dbNode As System.Windows.Forms.TreeNode = Nothing
                    If Not serverNode Is Nothing Then
                        dbNode = AddNode(serverNode.Nodes, dbConn.DatabaseName)
                    Else
                        dbNode = AddNode(treeServers.Nodes, dbConn.DatabaseName)
                    End If

                    ' Only the first matching database is selected because SelectedNode must still
                    ' be Nothing; with an empty dbName the first database under a candidate server
                    ' is taken. Or evaluates both sides, which is harmless here.
                    If selectedSomething AndAlso IsNothing(treeServers.SelectedNode) AndAlso _
                      (((dbName = "") Or StringUtils.InvariantUCase(dbConn.DatabaseName).Equals(StringUtils.InvariantUCase(dbName)))) Then
                        ' The flag is cleared only around this assignment, but _initializing is
                        ' still True, so treeServers_AfterSelect returns without reloading.
                        _ignoreTreeServerChange = False
                        treeServers.SelectedNode = dbNode
                        _ignoreTreeServerChange = True
                    End If
                Next
            Next
            ' Runs even when a node was already selected; it only does work if nothing was chosen
            ' above.
            SelectFirstDatabase()
        Catch e As Exception
            Throw e
        Finally
            ' Cleared in Finally so a failing GetAllDatabases call cannot leave the selection
            ' handlers disabled or the trees with layout suspended.
            _initializing = False
            _ignoreTreeServerChange = False
            tvAvailableTables.ResumeLayout()
            treeServers.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the existing node whose text equals nodeText, or appends a new one; repeated calls
    ''' with the same text never create duplicates in one collection.
    ''' </summary>
    Public Shared Function AddNode(ByRef nodeList As TreeNodeCollection, ByVal nodeText As String) As TreeNode
        Dim node As TreeNode = DatabaseTableSelection.FindNode(nodeList, nodeText)
        If IsNothing(node) Then
            node = New TreeNode(nodeText)
            nodeList.Add(node)
        End If

        Return node
    End Function

    ''' <summary>
    ''' Fallback selection used when the session gave no match. In the multi-server case it selects,
    ''' under each server node, the database named by a connection for that server; in the single
    ''' case it looks for a top-level node named as a connection's database. Otherwise it takes the
    ''' first database node seen.
    ''' </summary>
    Private Sub SelectFirstDatabase()
        'if the Database Combo box don't have any Selected Node, Then make it first node in the tree
        If treeServers.SelectedNode Is Nothing Then
            Dim sConnection As BaseClasses.Configuration.DatabaseConnection
            Dim firstNode As Windows.Forms.TreeNode = Nothing
            If IsNothing(treeServers.Nodes) Then Exit Sub
            For Each serverNode As TreeNode In treeServers.Nodes
                If Not IsNothing(treeServers.SelectedNode) Then Exit For
                If IsNothing(Connections) Then Exit For
                For Each sConnection In Connections
                    ' Server nodes exist only with more than one connection, so here serverNode is
                    ' a server and its children are databases; firstNode records the first
                    ' database under any server that matches a connection.
                    If Connections.Length > 1 Then
                        If sConnection.DatabaseServerDisplayName = serverNode.Text Then
                            For Each dbNode As TreeNode In serverNode.Nodes
                                If IsNothing(firstNode) Then firstNode = dbNode

                                If sConnection.DatabaseName = dbNode.Text Then
                                    treeServers.SelectedNode = dbNode
                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    Else
                        ' With one connection the top-level nodes are the databases themselves, so
                        ' serverNode is tested as a database node.
                        If IsNothing(firstNode) Then firstNode = serverNode
                        If sConnection.DatabaseName = serverNode.Text Then
                            treeServers.SelectedNode = serverNode
                            Exit For
                        End If
                    End If
                Next
            Next
            If IsNothing(treeServers.SelectedNode) Then treeServers.SelectedNode = firstNode
            If Not IsNothing(treeServers.SelectedNode) Then treeServers.SelectedNode.Expand()
            ' Persists the fallback choice so the next rebuild reopens on it.
            If Not SelectedDatabaseConnection Is Nothing Then
                SessionState.Item(DatabaseTableSelection.SelectedServerKey) = SelectedDatabaseConnection.DatabaseServerDisplayName
                SessionState.Item(DatabaseTableSelection.SelectedDatabaseKey) = SelectedDatabaseConnection.DatabaseName
            End If
        End If

        ' Last resort: if still nothing is selected, for example when no server node matches any
        ' connection, the first top-level node is taken, which in the multi-server case is a
        ' server node.
        If IsNothing(treeServers.SelectedNode) And treeServers.Nodes.Count > 0 Then
            treeServers.SelectedNode = treeServers.Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' Toggling system databases only changes which databases are listed, so just the
    ''' server/database tree is rebuilt; any error is shown in a message box instead of propagating
    ''' out of the event.
    ''' </summary>
    Private Sub cbxShowSystemDbs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxShowSystemDbs.CheckedChanged
        Try

            ' The only thing that we have to worry here is to initialize the databases list.

            InitializeDatabaseList()
        Catch ex As Exception
            DesignerUtilities2.ShowMessage(Me.Parent, "Application Wizard", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Maps the selected tree node to a connection through DefaultConnection. With several
    ''' connections a database node is needed (its parent gives the server), so a selected server
    ''' node yields Nothing. With one connection the node text is the database name. With no
    ''' selection or zero connections it returns Nothing.
    ''' </summary>
    Public ReadOnly Property SelectedDatabaseConnection() As BaseClasses.Configuration.DatabaseConnection
        Get
            Dim result As BaseClasses.Configuration.DatabaseConnection = Nothing
            If Connections.Length > 1 Then
                If treeServers.SelectedNode Is Nothing OrElse treeServers.SelectedNode.Parent Is Nothing Then
                    Return Nothing
                End If

                Dim serverDisplayName As String = treeServers.SelectedNode.Parent.Text
                Dim databaseName As String = treeServers.SelectedNode.Text
                result = DefaultConnection(serverDisplayName, databaseName)
            ElseIf Connections.Length = 1 AndAlso Not treeServers.SelectedNode Is Nothing Then
                Dim databaseName As String = treeServers.SelectedNode.Text
                result = DefaultConnection(Connections(0).DatabaseServerDisplayName, databaseName)
            End If

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Only leaf nodes (those with a parent) trigger an add; double-clicking a group node does
    ''' nothing here.
    ''' </summary>
    Private Sub tvAvailableTables_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvAvailableTables.DoubleClick
        If Not IsNothing(tvAvailableTables.SelectedNode) Then
            If Not IsNothing(tvAvailableTables.SelectedNode.Parent) Then
                btnAdd_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the TableInfo in the selected node's Tag; group nodes carry no Tag, so selecting one
    ''' returns Nothing.
    ''' </summary>
    Public Function GetSelectedTableInSelectedTree() As Designer.TableInfo
        If Not Me.tvSelectedTables.SelectedNode Is Nothing AndAlso Not Me.tvSelectedTables.SelectedNode.Tag Is Nothing Then
            Return CType(Me.tvSelectedTables.SelectedNode.Tag, Designer.TableInfo)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Removes the selected leaf from the chosen tree. When that empties the list, a query node
    ''' held in _SelectedQueryNode is returned to the available tree unless the query group is
    ''' hidden. It returns Nothing in every case.
    ''' </summary>
    Public Function DeleteSelectedTableInSelectedTree() As Designer.TableInfo
        If Not Me.tvSelectedTables.SelectedNode Is Nothing AndAlso Not Me.tvSelectedTables.SelectedNode.Tag Is Nothing Then
            Dim newSelectedNode As System.Windows.Forms.TreeNode = Nothing

            ' Compute what is going to be the new selected node
            newSelectedNode = Me.tvSelectedTables.SelectedNode

            Me.tvSelectedTables.SelectedNode.Remove()

            Dim tables() As Designer.TableInfo = GetSelectedTables()
            If tables.Length = 0 AndAlso Not Me._SelectedQueryNode Is Nothing AndAlso Not HideCustomQueryNode Then
                AddToAvailableTree(Me._SelectedQueryNode, NodeTypeQueries)
                Me._SelectedQueryNode = Nothing
            End If
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Searches only the top-level nodes and returns the first whose text equals type, or Nothing.
    ''' </summary>
    Public Shared Function FindParentNode(ByVal t As MultiSelectTreeView, ByVal type As String) As TreeNode
        For Each n As System.Windows.Forms.TreeNode In t.Nodes
            If n.Text = type Then Return n
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' As with the available tree, only leaf nodes react; group nodes are ignored.
    ''' </summary>
    Private Sub tvSelectedTables_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvSelectedTables.DoubleClick
        If Not IsNothing(tvSelectedTables.SelectedNode) Then
            If Not IsNothing(tvSelectedTables.SelectedNode.Parent) Then
                btnRemove_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears shouldThrowEvent for the duration of btnRemove_Click and restores it in Finally even
    ''' when the call fails; any exception is swallowed.
    ''' </summary>
    Public Sub RemoveSelectedTablesFromSelectedTablesList()
        Try
            shouldThrowEvent = False
            btnRemove_Click(Nothing, Nothing)
        Catch ex As Exception

        Finally
            shouldThrowEvent = True
        End Try
    End Sub

    ''' <summary>
    ''' Collects the Tag of every second-level node, so each top-level group contributes its direct
    ''' children cast to TableInfo. Deeper levels are not visited, and an empty tree yields an empty
    ''' array rather than Nothing.
    ''' </summary>
    Public Function GetSelectedTables() As Designer.TableInfo()
        Dim databaseNode As TreeNode
        Dim result As New System.Collections.ArrayList(25)
        For Each databaseNode In tvSelectedTables.Nodes
            Dim serverNode As TreeNode
            For Each serverNode In databaseNode.Nodes
                Dim q As Designer.TableInfo = CType(serverNode.Tag, Designer.TableInfo)
                result.Add(q)
            Next
        Next
        Return CType(result.ToArray(GetType(Designer.TableInfo)), Designer.TableInfo())
    End Function

    Private shouldThrowEvent As Boolean = True


    ''' <summary>
    ''' Linear scan of a single level; the first node with equal text wins, and children are not
    ''' searched.
    ''' </summary>
    Public Shared Function FindNode(ByRef nodeList As TreeNodeCollection, ByVal nodeText As String) As TreeNode
        Dim node As TreeNode
        For Each node In nodeList
            If node.Text = nodeText Then
                Return node
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' This is the Default property, so Me(server, database) resolves here. In EditAppliction mode,
    ''' an application connection (DatabaseConnectionManager) matching both names (ignoring case)
    ''' is preferred and keeps its own connection name. Otherwise a connection is built from the first entry in Connections with
    ''' that server name, named "&lt;New Connection&gt;". Returns Nothing if no server matches.
    ''' </summary>
    Default Public ReadOnly Property DefaultConnection(ByVal serverDisplayName As String, ByVal databaseName As String) As BaseClasses.Configuration.DatabaseConnection
        Get
            ' Only in EditAppliction mode are the application's stored connections tried first,
            ' matching server and database ignoring case.
            If Me.IsEditMode = AppWizard.EditMode.EditAppliction Then
                Dim dataMgr As New Designer.DatabaseConnectionManager
                ' GetConnections is called again for the loop below.
                If dataMgr.GetConnections().Count > 0 Then
                    'App wizzard in Edit mode
                    For Each Connection As BaseClasses.Configuration.DatabaseConnection In dataMgr.GetConnections()
                        If StringUtils.InvariantUCase(Connection.DatabaseServerDisplayName).Equals(StringUtils.InvariantUCase(serverDisplayName)) AndAlso StringUtils.InvariantUCase(Connection.DatabaseName).Equals(StringUtils.InvariantUCase(databaseName)) Then
                            Dim conn As New BaseClasses.Configuration.DatabaseConnection(Connection)
                            ' The database name is set from the caller's argument, so its casing
                            ' replaces that of the stored connection. Example: a stored "SALES"
                            ' matched by "Sales" returns DatabaseName "Sales".
                            conn.DatabaseName = databaseName
                            Return conn
                        End If
                    Next
                End If
            End If
            'else create a new connection string form Connections
            For Each currentConnection As BaseClasses.Configuration.DatabaseConnection In Connections
                If StringUtils.InvariantUCase(currentConnection.DatabaseServerDisplayName).Equals(StringUtils.InvariantUCase(serverDisplayName)) Then
                    Dim conn As New BaseClasses.Configuration.DatabaseConnection(currentConnection)
                    conn.ConnectionName = "<New Connection>"
                    conn.DatabaseName = databaseName
                    Return conn
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Like AddNode but places a new node at nodeIndex; an existing node with the same text is
    ''' returned where it is and not moved.
    ''' </summary>
    Public Shared Function InsertNode(ByRef nodeList As TreeNodeCollection, ByVal nodeIndex As Integer, ByVal nodeText As String) As TreeNode
        Dim node As TreeNode = FindNode(nodeList, nodeText)
        If IsNothing(node) Then
            node = New TreeNode(nodeText)
            nodeList.Insert(nodeIndex, node)
        End If

        Return node
    End Function


    ''' <summary>
    ''' Reloads the available tables for the newly chosen database and records the choice in
    ''' SessionState, unless a rebuild is in progress or the ignore flag is set.
    ''' </summary>
    Private Sub treeServers_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeServers.AfterSelect
        If _initializing Then Return
        If Not _ignoreTreeServerChange Then
            Me.Cursor = Cursors.WaitCursor
            InitializeTablesList()
            If Not Me.SelectedDatabaseConnection Is Nothing Then
                SessionState.Item(DatabaseTableSelection.SelectedServerKey) = Me.SelectedDatabaseConnection.DatabaseServerDisplayName
                SessionState.Item(DatabaseTableSelection.SelectedDatabaseKey) = Me.SelectedDatabaseConnection.DatabaseName
            End If
            Me.Cursor = Cursors.Default
        End If
    End Sub


    ''' <summary>
    ''' A bulk action: after confirmation it selects every group node and every child in the
    ''' available tree and adds them all through btnAdd_Click. It does nothing inside the panel
    ''' wizard or when no group has a child. The Insert key on treeServers routes here too.
    ''' </summary>
    Private Sub treeServers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles treeServers.DoubleClick
        If InsidePanelWizard Then Return
        'If tvAvailableTables does not have anything Selected then 
        'Add all the Tables to that node
        Dim NodeAvailable As Boolean = False
        Dim Node As System.Windows.Forms.TreeNode
        'testing this Node is No Valid node then stop It then Exit Function else go on..  :)
        For Each CustomNode As System.Windows.Forms.TreeNode In tvAvailableTables.Nodes
            ' Only the existence of at least one child anywhere matters, so both loops stop at the
            ' first one found.
            For Each NodeInCustomNode As System.Windows.Forms.TreeNode In CustomNode.Nodes
                NodeAvailable = True
                Exit For
            Next
            If NodeAvailable Then Exit For
        Next
        If Not NodeAvailable Then Return

        Dim NodeName As String = ""
        If Not IsNothing(treeServers.SelectedNode) Then NodeName = treeServers.SelectedNode.Text

        Dim msgRes As System.Windows.Forms.DialogResult = MessageBox.Show("Create pages for all of " & NodeName & " database's tables, views and queries?", "Confirm Creation of Many Pages", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
        If msgRes = Windows.Forms.DialogResult.Cancel Then Return

        Dim selectedTableNodes As New ArrayList()
        Dim selectedNodes As New ArrayList()

        'here we have to Expand the Node from these Nodes
        tvAvailableTables.SuspendLayout()
        ' The selection is reset before being replaced so the add works only on the list built
        ' below, which holds the group nodes as well as their children.
        tvAvailableTables.SelectedNodes = New System.Collections.ArrayList()
        For Each CustomNode As System.Windows.Forms.TreeNode In tvAvailableTables.Nodes
            selectedNodes.Add(CustomNode)
            For Each NodeInCustomNode As System.Windows.Forms.TreeNode In CustomNode.Nodes
                selectedNodes.Add(NodeInCustomNode)
            Next
        Next
        tvAvailableTables.SelectedNodes = selectedNodes
        tvAvailableTables.ResumeLayout()
        treeServers.Focus()
        treeServers.Select()

        'now select all the tables, views and queries
        btnAdd_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Looks through the Tables, Views and Custom Queries groups of the chosen tree in that order
    ''' and returns the Tag of the first child found, read as a String; GoTo leaves at the first
    ''' hit, and with no children at all the result is Nothing.
    ''' </summary>
    Private Function GetFirstSelectedDatabase() As String
        Dim databaseName As String = Nothing
        Dim connString As String = Nothing
        Dim tablesNode As System.Windows.Forms.TreeNode = FindParentNode(tvSelectedTables, NodeTypeTables)
        Dim n As System.Windows.Forms.TreeNode
        For Each n In tablesNode.Nodes
            databaseName = DirectCast(n.Tag, String)
            connString = databaseName
            GoTo THE_END
        Next n

        tablesNode = FindParentNode(tvSelectedTables, NodeTypeViews)
        For Each n In tablesNode.Nodes
            databaseName = DirectCast(n.Tag, String)
            connString = databaseName
            GoTo THE_END
        Next n

        tablesNode = FindParentNode(tvSelectedTables, NodeTypeQueries)
        For Each n In tablesNode.Nodes
            databaseName = DirectCast(n.Tag, String)
            connString = databaseName
            GoTo THE_END
        Next n
THE_END:
        Return connString
    End Function

    ''' <summary>
    ''' Selects a node together with its direct children in a multi-select tree. Without Ctrl or
    ''' Shift the previous selection is dropped first; with one of them the children are added to
    ''' it. The equality tests mean Ctrl+Shift together counts as neither, so the selection is
    ''' replaced.
    ''' </summary>
    Public Shared Sub SelectAllLeafnodes(ByRef tree As MultiSelectTreeView, ByRef node As TreeNode, Optional ByVal unselectParentNode As Boolean = False)

        'select all its leaf nodes
        Dim every As System.Windows.Forms.TreeNodeCollection = node.Nodes
        Dim everyNode As System.Windows.Forms.TreeNode

        'get a copie of the previous selected leaf nodes
        'cast to ArrayList
        Dim alternatives As System.Collections.ArrayList = tree.SelectedNodes.Clone()
        Dim ctrlDown As Boolean = (Control.ModifierKeys = Keys.Control)
        Dim shiftDown As Boolean = (Control.ModifierKeys = Keys.Shift)
        tree.SuspendLayout()
        If (Not ctrlDown) And (Not shiftDown) Then
            'deselected all leaf of the prevous selected nodes in the tree
            alternatives.Clear()
            tree.SelectedNodes = New System.Collections.ArrayList
            tree.SelectedNode = Nothing
            'since sometime deassigning the nodes kept causing the treeview to not be properly selected, force it off
            tree.ResumeLayout(True)
            tree.Update()
            tree.SuspendLayout()
        End If

        'select the this node. again no need to but just in case
        If alternatives.IndexOf(node) < 0 Then
            alternatives.Add(node)
        End If
        For Each everyNode In every
            If alternatives.IndexOf(everyNode) < 0 Then
                alternatives.Add(everyNode)
            End If
        Next everyNode

        tree.SelectedNodes = alternatives

        ' Lets callers select just the children, leaving the group node itself out of the list now
        ' held by the tree.
        If unselectParentNode Then
            tree.SelectedNodes.Remove(node)
        End If
        tree.ResumeLayout(True)
    End Sub

    ''' <summary>
    ''' Insert on the server tree triggers the same select-everything flow as a double-click.
    ''' </summary>
    Private Sub treeServers_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles treeServers.KeyDown
        If e.KeyCode = Keys.Insert Then
            treeServers_DoubleClick(Nothing, Nothing)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Insert adds the current selection of the available tree, and Delete in the chosen tree
    ''' removes its selection.
    ''' </summary>
    Private Sub tvAvailableTables_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvAvailableTables.KeyDown
        If e.KeyCode = Keys.Insert Then
            btnAdd_Click(Nothing, Nothing)
            e.Handled = True
        End If
    End Sub

    Private Sub tvSelectedTables_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvSelectedTables.KeyDown
        If e.KeyCode = Keys.Delete Then
            btnRemove_Click(Nothing, Nothing)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A click on a top-level group with children is cancelled and becomes a select-all of its
    ''' children; code that needs to select a group node directly sets _ignoreAvailableTableChange
    ''' first.
    ''' </summary>
    Private Sub tvAvailableTables_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvAvailableTables.BeforeSelect
        If _initializing Then Return
        'If we are not calling the method than the user is Actully selecting a node
        'in the Treeview :)
        If Not Me._ignoreAvailableTableChange AndAlso IsNothing(e.Node.Parent) AndAlso e.Node.Nodes.Count > 0 Then
            SelectAllLeafnodes(tvAvailableTables, e.Node)
            e.Cancel = True
            Return
        End If
    End Sub

    ''' <summary>
    ''' Same group-click behaviour as the available tree, but with no ignore flag, so selecting a
    ''' group node here is always turned into a select-all of its children.
    ''' </summary>
    Private Sub tvSelectedTables_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvSelectedTables.BeforeSelect
        If _initializing Then Return
        'if this is a tree node with children
        If IsNothing(e.Node.Parent) AndAlso e.Node.Nodes.Count > 0 Then
            SelectAllLeafnodes(tvSelectedTables, e.Node)
            e.Cancel = True
            Return
        End If
    End Sub


    Public Sub SelectAvailableTablesTree()
        Me.tvAvailableTables.Focus()
        Me.tvAvailableTables.Select()
    End Sub

    Public Sub SelectServersTree()
        Me.treeServers.Focus()
        Me.treeServers.Select()
    End Sub

    Public Sub SelectSelectedTablesTree()
        Me.tvSelectedTables.Focus()
        Me.tvSelectedTables.Select()
    End Sub


    ''' <summary>
    ''' Group nodes without a Tag are never aliases. For a table node it compares canonical and raw
    ''' names ignoring case, so "dbo.Orders" against "DBO.orders" counts as no alias, while any
    ''' difference in spelling counts as one.
    ''' </summary>
    Public Function NodeIsAlias(ByVal node As System.Windows.Forms.TreeNode) As Boolean
        If node.Tag Is Nothing Then
            Return False
        End If
        Dim q As Designer.TableInfo = CType(node.Tag, Designer.TableInfo)
        If StringUtils.InvariantLCase(q.rawCanonicalTableName) = StringUtils.InvariantLCase(q.rawTableName) Then
            'by knowing rawCanonicalTableName is equal to rawTableName we can tell that there is no alias
            Return False
        End If
        'then there must be an alias assigned for this node
        Return True
    End Function

End Class
End Namespace
