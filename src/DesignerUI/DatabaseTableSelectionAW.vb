Imports GalvaVik.Tools
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.OleDb
Imports System.ComponentModel
Imports BaseClasses.Data.SqlProvider
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports GalvaVik.Designer
Imports BaseClasses.Configuration

Namespace DesignerUI

Partial Public Class DatabaseTableSelectionAW
    Inherits System.Windows.Forms.UserControl

    Public Event TablesSelectionChanging()

    Public Const NodeTypeTables As String = "Tables"
    Public Const NodeTypeViews As String = "Views"
    Public Const NodeTypeQueries As String = "Custom Queries"
    Public Const DataDisplayPanels As String = "Data Display"
    Public Const DataEntryPanels As String = "Data Entry"
    Public Const ReportPanels As String = "Reporting"
    Public Const NodeEnabled As String = "Enabled"
    Public Const NodeDisabled As String = "Disabled"
    Public Const SelectedServerKey As String = "APP_WIZARD_SERVER"
    Public Const SelectedDatabaseKey As String = "APP_WIZARD_DATABASE"

    Dim _ignoreTreeServerChange As Boolean = False
    Dim _ignoreAvailableTableChange As Boolean = False
    Dim _initializing As Boolean = False
    Dim _SelectedQueryNode As System.Windows.Forms.TreeNode = Nothing
    Dim _tablesTreeHeight As Integer = 0
    Dim _allTemplates() As ButtonActionCatalog
    Dim _defaultTemplates() As ButtonActionCatalog

    Dim _AppWiz As AppWizard
    Dim _err As ArrayList = New ArrayList
    Dim _errConnection As ArrayList = New ArrayList
    Dim _errCount As Integer = 0
    Dim _multipleDBErr As Boolean = False
    Dim _tooManytables As Boolean = False


    Private _Connections() As DatabaseConnection
    Private _checkedTablesCount As Integer = -1

    Private shouldThrowEvent As Boolean = True

    Private Enum IncludedTableType
        None
        iPrimaryTable
        iSecondaryTable
        iTertiaryTable
        iQuaternaryTable
    End Enum


    ' Internal class to keep a map of the connection (databaseName, serverName) pairs for the 
    ' connections selected on the screen  
    Private Class DatabaseServerPair
        Private _dbName As String
        Private _svName As String

        Public Sub New(ByVal dbName As String, ByVal svName As String)
            Me._dbName = dbName
            Me._svName = svName
        End Sub

        'Compares against another pair and returns true if dbName and svName are equal
        Public Function EqualsTo(ByVal pair As DatabaseServerPair) As Boolean
            ' Both names are compared with the VB = operator.
            If (_svName = pair._svName And _dbName = pair._dbName) Then Return True

            Return False
        End Function

        Public Function AssignTo(ByVal pair As DatabaseServerPair) As DatabaseServerPair
            _dbName = pair._dbName
            _svName = pair.svName
        End Function

        Public ReadOnly Property svName() As String
            Get
                Return _svName
            End Get
        End Property

        Public ReadOnly Property dbName() As String
            Get
                Return _dbName
            End Get
        End Property
    End Class


    Private Class DatabasePairsList

        ' Sub-class to keep a list of database connection pairs

        ' List of pairs
        Private _pairsList As List(Of DatabaseServerPair)

        ' Constructor - creates an empty map
        Public Sub New()
            _pairsList = New List(Of DatabaseServerPair)
        End Sub

        'Constructor - creatoes a list with a pair
        Public Sub New(ByVal pair As DatabaseServerPair)
            _pairsList = New List(Of DatabaseServerPair)
            _pairsList.Add(pair)
        End Sub


        ' Method to add a connection-tableName relation pair
        Public Sub Add(ByVal pair As DatabaseServerPair)
            If _pairsList Is Nothing Then
                _pairsList = New List(Of DatabaseServerPair)
            End If

            ' Duplicates are ignored, so each pair appears at most once and Remove only needs to
            ' drop the first match.
            If Not PairIsIncluded(pair) Then
                _pairsList.Add(pair)
            End If
        End Sub


        ' Method to add a connection-tableName relation pair
        Public Sub Add(ByVal dbName As String, ByVal svName As String)
            Dim pair As DatabaseServerPair = New DatabaseServerPair(dbName, svName)

            If _pairsList Is Nothing Then
                _pairsList = New List(Of DatabaseServerPair)
            End If

            If Not PairIsIncluded(pair) Then
                _pairsList.Add(pair)
            End If
        End Sub


        ' Method to remove a connection-tableName relation pair
        Public Sub Remove(ByVal pair As DatabaseServerPair)
            If _pairsList Is Nothing Then
                Exit Sub
            End If

            If _pairsList.Count = 0 Then
                Exit Sub
            End If

            Dim pos As Integer = -1

            For i As Integer = 0 To _pairsList.Count - 1
                If _pairsList(i).EqualsTo(pair) = True Then
                    pos = i
                    Exit For
                End If
            Next

            If pos > -1 Then
                _pairsList.RemoveAt(pos)
            End If
        End Sub

        ' Method to remove a connection-tableName relation pair
        Public Sub Remove(ByVal dbName As String, ByVal svName As String)
            Dim pair As DatabaseServerPair = New DatabaseServerPair(dbName, svName)

            If _pairsList Is Nothing Then
                Exit Sub
            End If

            If _pairsList.Count = 0 Then
                Exit Sub
            End If

            Dim pos As Integer = -1

            For i As Integer = 0 To _pairsList.Count - 1
                If _pairsList(i).EqualsTo(pair) = True Then
                    pos = i
                    Exit For
                End If
            Next

            If pos > -1 Then
                _pairsList.RemoveAt(pos)
            End If
        End Sub

        ' Check if a pair has been included in the list
        Public Function PairIsIncluded(ByVal pair As DatabaseServerPair) As Boolean
            For Each x As DatabaseServerPair In _pairsList
                If x.EqualsTo(pair) = True Then
                    Return True
                End If
            Next

            Return False
        End Function

        ' Clear the connection-tableName list
        Public Sub Clear()
            ' Both constructors create _pairsList, so Clear and PairIsIncluded do not check it for
            ' Nothing.
            _pairsList.Clear()
        End Sub

        Public Function GetConnectionsFromList(ByVal Connections() As DatabaseConnection) As DatabaseConnection()
            Dim defList As List(Of DatabaseConnection) = New List(Of DatabaseConnection)

            ' One copy is made for each connection whose server display name matches
            ' case-insensitively, in pair order. Each copy takes the pair's database name.
            For Each p As DatabaseServerPair In _pairsList
                For Each dbc As DatabaseConnection In Connections
                    If StringUtils.InvariantUCase(dbc.DatabaseServerDisplayName).Equals(StringUtils.InvariantUCase(p.svName)) Then
                        Dim tmp As DatabaseConnection = New DatabaseConnection(dbc)
                        tmp.DatabaseName = p.dbName
                        defList.Add(tmp)
                    End If
                Next
            Next

            Return defList.ToArray
        End Function


    End Class

    Private _SelectedDBConnList As DatabasePairsList

    'Creation of Designer variables 
    Private _SplittingDistance1 As Integer = 0
    Private _SplittingDistance2 As Integer = 0
    Private _SchamaMgr As SchemaManagement.SchemaManager

    Public Sub New()
        InitializeComponent()
        InsidePanelWizard = False
        AddHandler tvAvailableTables.BeforeCheck, AddressOf tvAvailableTables_BeforeCheck
        AddHandler btnSelectDefault.Click, AddressOf btnSelectDefault_Click
        AddHandler trPanelTypes.AfterSelect, AddressOf trPanelTypes_SelectedChanged
    End Sub

    Private Property Connections() As DatabaseConnection()
        Get
            Return _Connections
        End Get
        Set(ByVal Value As DatabaseConnection())
            _Connections = Value
        End Set
    End Property
    Private Property CheckedTablesCount() As Integer
        Get
            Dim node As TreeNode

            ' -1 marks the cached count as stale, and the getter then walks the whole tree once
            ' and stores the result. Any other stored value, including 0, is returned as is
            ' without recounting.
            If _checkedTablesCount = -1 Then
                _checkedTablesCount = 0

                If ((Me.tvAvailableTables IsNot Nothing) AndAlso _
                    (Me.tvAvailableTables.Nodes.Count > 0)) Then

                    ' Search the whole tree for the total count
                    For Each node In Me.tvAvailableTables.Nodes
                        _checkedTablesCount = _checkedTablesCount + CountCheckedNodes(node)
                    Next

                End If

            End If

            Return _checkedTablesCount
        End Get
        Set(ByVal value As Integer)
            _checkedTablesCount = value
        End Set
    End Property

    Public Property SplittingDistance1() As Integer
        Get
            ' Zero means no value has been set in this session. A saved setting above zero is used
            ' next; otherwise the default is 230, the designer width of pnlLeftTreeNew.
            If _SplittingDistance1 = 0 Then
                If DesignerSettings.Current.SplitterDistance1() > 0 Then
                    Return DesignerSettings.Current.SplitterDistance1()
                Else
                    Return 230
                End If

            Else : Return _SplittingDistance1
            End If
        End Get
        Set(ByVal value As Integer)
            _SplittingDistance1 = value
            ' The setter writes through to DesignerSettings.Current at once.
            DesignerSettings.Current.SplitterDistance1() = value
        End Set
    End Property
    Public Property SplittingDistance2() As Integer
        Get
            ' 738 is the designer position of splMain.
            If _SplittingDistance2 = 0 Then
                If DesignerSettings.Current.SplitterDistance2() > 0 Then
                    Return DesignerSettings.Current.SplitterDistance2()
                Else
                    Return 738
                End If
            Else : Return _SplittingDistance2
            End If
        End Get
        Set(ByVal value As Integer)
            _SplittingDistance2 = value
            DesignerSettings.Current.SplitterDistance2() = value
        End Set
    End Property

    Private Property SchemaMgr() As SchemaManagement.SchemaManager
        Get
            Return _SchamaMgr
        End Get
        Set(ByVal value As SchemaManagement.SchemaManager)
            _SchamaMgr = value
        End Set
    End Property

    Private _InsidePanelWizard As Boolean
    Public Property InsidePanelWizard() As Boolean
        Get
            Return _InsidePanelWizard
        End Get
        Set(ByVal value As Boolean)
            _InsidePanelWizard = value
        End Set
    End Property
    Private _ExpandCustomQuery As Boolean = False
    Public Property ExpandCustomQuery() As Boolean
        Get
            Return _ExpandCustomQuery
        End Get
        Set(ByVal value As Boolean)
            _ExpandCustomQuery = value
        End Set
    End Property

    Private _selectedTables As DatabaseTable() = Nothing
    Public Property SelectedTables() As DatabaseTable()
        Get
            Return _selectedTables
        End Get
        Set(ByVal value As DatabaseTable())
            _selectedTables = value
        End Set
    End Property

    Private _HideCustomQueryNode As Boolean = False
    Public Property HideCustomQueryNode() As Boolean
        Get
            Return _HideCustomQueryNode
        End Get
        Set(ByVal value As Boolean)
            _HideCustomQueryNode = value
        End Set
    End Property

    Private _IsEditMode As AppWizard.EditMode = AppWizard.EditMode.EditAppliction
    Public Property IsEditMode() As AppWizard.EditMode
        Get
            Return _IsEditMode
        End Get
        Set(ByVal value As AppWizard.EditMode)
            _IsEditMode = value
        End Set
    End Property

    Public Sub Initialize(ByVal AppWiz As AppWizard, ByVal dbConnections() As DatabaseConnection, ByVal schemaManager As SchemaManagement.SchemaManager, _
                               ByVal forceInitialize As Boolean, ByVal expandCustomQry As Boolean, Optional ByVal hideQueryNode As Boolean = False)
        ' These flags are reset before the early exit below, so even a call that leaves the tree
        ' alone drops pending licence messages.
        _errCount = 0
        _multipleDBErr = False
        _tooManytables = False

        If dbConnections Is Nothing Then
            Throw New System.ArgumentNullException("connections")
        End If
        ' If the treeview has already been populated and Tables Control has 
        ' already been initialized (or initialize is not forced above), then 
        ' just remain visible and exit out of this procedure.
        If (Not forceInitialize) AndAlso _
           Me.tvAvailableTables IsNot Nothing AndAlso _
           Me.tvAvailableTables.Nodes IsNot Nothing AndAlso _
           Me.tvAvailableTables.Nodes.Count > 0 Then
            ' The existing tree and its checks are kept, and so are Connections and SchemaMgr from
            ' the earlier call. The new arguments are ignored.
            Exit Sub
        End If


        ' Pick up the settings for the splitter distances and set the size of
        ' the splitters accordingly, so that they will still be positioned properly
        ' even if the user expanded the window
        _AppWiz = AppWiz
        Connections = dbConnections
        SchemaMgr = schemaManager

        ' Right Panel - move the splitter inwards, so that it won't expand too much
        If SplittingDistance2 < pnlMain.Width + 3 Then
            pnlRight.Width = pnlMain.Width - (SplittingDistance2 + 3)
        End If

        ' Left Panel
        If SplittingDistance1 < pnlLeftNew.Width Then
            pnlLeftTreeNew.Width = SplittingDistance1
        End If

        ' If we want to select the custom query by default then 
        ' set the treeview control to a collapsed state at initialize.
        ExpandCustomQuery = expandCustomQry

        'In case of custom query filters, we do not emit the custom query node in selection tree.
        HideCustomQueryNode = hideQueryNode

        'Try to capture selected tables before making changes to the underlying schema.
        If Not (Me.tvAvailableTables Is Nothing) AndAlso Not (Me.tvAvailableTables.Nodes Is Nothing) AndAlso (Me.tvAvailableTables.Nodes.Count > 0) Then
            ' This must run before InitializeDatabaseAndTablesList clears the nodes. The databases
            ' holding these tables then get their schema loaded again.
            SelectedTables = GetSelectedTablesNew()
        Else
            SelectedTables = Nothing
        End If

        InitializeDatabaseAndTablesList()

        SetOverPanelTreeLabel()
        SetOverTableTreeLabel()
    End Sub

    '************************************************************
    'Clear tablename tree control.
    '************************************************************
    Public Sub ClearTableTree()
        If Not Me.tvAvailableTables Is Nothing Then
            If Not (Me.tvAvailableTables.Nodes Is Nothing) Then
                If Me.tvAvailableTables.Nodes.Count > 0 Then
                    ' The count below is set to 0 rather than -1, which matches the now empty
                    ' tree.
                    Me.tvAvailableTables.Nodes.Clear()
                End If
            End If
        End If

        ' Reset the count of checked tables
        Me.CheckedTablesCount = 0
    End Sub
    Private Sub SetOverPanelTreeLabel()
        Dim parentNode As TreeNode
        Dim panelCount As Integer = 0
        ' The # of pages created is the number of check boxes selected in the panel type tree

        For Each parentNode In Me.trPanelTypes.Nodes
            panelCount += CountCheckedNodes(parentNode)
        Next

        If panelCount = 1 Then
            ' Using this string (vs. a table name) records the msg correctly in the Editor Log file. 
            Me.lblCreateTextNew.Text = "Create this one page..."
        Else
            ' Using this string (vs. a table name) records the msg correctly in the Editor Log file. 
            Me.lblCreateTextNew.Text = "Create these " & panelCount & " pages..."
        End If
    End Sub

    Private Sub SetOverTableTreeLabel()
        Dim parentNode As TreeNode
        Dim tableCount As Integer = 0

        ' The # of tables used to create pages is the number of check boxes selected in the table name tree
        For Each parentNode In Me.tvAvailableTables.Nodes
            tableCount += CountCheckedNodes(parentNode)
        Next

        If tableCount = 1 Then
            ' Using this string (vs. a table name) records the msg correctly in the Editor Log file.
            Me.lblSelectedTables.Text = "...for this one table:"
        Else
            ' Using this string (vs. a table name) records the msg correctly in the Editor Log file. 
            Me.lblSelectedTables.Text = "...for these " & tableCount & " tables:"
        End If

        ' Save the node counts
        Me.CheckedTablesCount = tableCount
    End Sub
    Private Sub ClearCheckedBoxes(ByVal node As TreeNode)
        Dim wasExpanded As Boolean
        Dim currentNode As TreeNode

        If node IsNot Nothing Then
            ' Unlike checkChildren, this also unchecks nodes named Disabled.
            node.Checked = False

            ' Expand node only if it isn't already. 
            If node.Nodes IsNot Nothing Then
                If node.Nodes.Count = 0 Then
                    Return
                End If

                wasExpanded = node.IsExpanded

                ' Loop through the Child Nodes
                For Each currentNode In node.Nodes
                    ClearCheckedBoxes(currentNode)
                Next

                ' Collapse node only if it wasn't already expanded (and serch expanded)
                If (wasExpanded = False) Then
                    node.Collapse()
                End If
            End If     ' if (theTree.Nodes ...
        End If
    End Sub

    Private Sub ClearCheckedBoxes(ByVal tree As TreeView)
        Dim parentNode As TreeNode
        If tree IsNot Nothing Then
            If tree.Nodes.Count = 0 Then
                Return
            End If

            For Each parentNode In tree.Nodes
                ClearCheckedBoxes(parentNode)
            Next
        End If
    End Sub


    Private Function CountCheckedNodes(ByVal node As TreeNode) As Integer
        Dim checkCount As Integer = 0
        Dim parentNode As TreeNode

        ' Only count those nodes which have a tag associated ie. tables and subnodes thereof 
        ' dont count database server connection nodes.
        If (node.Checked = True And node.Nodes.Count = 0 And node.Tag IsNot Nothing) Then
            If Not TypeOf node.Tag Is DatabaseConnection Then   'Leaf nodes 
                checkCount = checkCount + 1
            End If
        End If

        ' Loop through all of the subnodes, checking for checked nodes recursively here
        For Each parentNode In node.Nodes
            ' Recurse down the list
            checkCount = checkCount + CountCheckedNodes(parentNode)
        Next

        ' Return the checked node count
        Return checkCount
    End Function

    Public Function GetCheckedTemplates() As ButtonActionCatalog()
        Dim templates As New List(Of ButtonActionCatalog)
        ' A missing or empty panel tree returns Nothing. A tree with nothing checked returns an
        ' empty array.
        If (Me.trPanelTypes Is Nothing OrElse Me.trPanelTypes.Nodes Is Nothing OrElse Me.trPanelTypes.Nodes.Count = 0) Then
            Return Nothing
        End If

        For Each parentNode As TreeNode In Me.trPanelTypes.Nodes
            For Each childNode As TreeNode In parentNode.Nodes
                ' Templates sit either directly under a category or one level further down under a
                ' group. Deeper nodes are not read, and a checked group node is not itself added.
                If childNode.Nodes.Count = 0 Then
                    If childNode.Checked Then
                        templates.Add(CType(childNode.Tag, ButtonActionCatalog))
                    End If
                Else
                    For Each grandChildNode As TreeNode In childNode.Nodes
                        If grandChildNode.Checked Then
                            templates.Add(CType(grandChildNode.Tag, ButtonActionCatalog))
                        End If
                    Next
                End If
            Next
        Next

        Return templates.ToArray()
    End Function
    Private Sub InitializeDatabaseAndTablesList()
        Try
            _errCount = 0
            _initializing = True
            Me.tvAvailableTables.SuspendLayout()
            ' Have a flag to prevent triggering the ServerList Changed handler due to SelectedIndexChanged below
            _ignoreTreeServerChange = True


            ' Remove any existing nodes prior to reloading
            Me.tvAvailableTables.Nodes.Clear()

            ' The selected-database pairs are rebuilt from scratch on every reload.
            If _SelectedDBConnList Is Nothing Then
                _SelectedDBConnList = New DatabasePairsList
            Else : _SelectedDBConnList.Clear()
            End If


            Dim dbList As List(Of String) = New List(Of String)
            Dim serverList As List(Of String) = New List(Of String)

            ' dbList and serverList hold the database and server names of the tables captured
            ' before the reload.
            If (SelectedTables IsNot Nothing AndAlso SelectedTables.Length > 0) Then
                For Each tbl As DatabaseTable In SelectedTables
                    If Not dbList.Contains(tbl.DatabaseName) Then
                        dbList.Add(tbl.DatabaseName)
                    End If
                    If Not serverList.Contains(tbl.DatabaseServer) Then
                        serverList.Add(tbl.DatabaseServer)
                    End If
                Next
            End If

            For Each connection As DatabaseConnection In Me.Connections

                Dim serverNode As TreeNode = Nothing
                Dim newDBNode As TreeNode = Nothing

                ' Add the server node if needed and get a reference to it.
                serverNode = AddNode(Me.tvAvailableTables.Nodes, connection.DatabaseServerDisplayName)

                ' Loop through the database connections to find all DBs on this server
                For Each Conn As DatabaseConnection In BuilderUtils.GetAllDatabases(connection, False)
                    ' If database server node does not exist, add it.
                    Dim newDBConn As DatabaseConnection = GetDatabaseConnectionDefinition(Conn)
                    ' AddNode matches names case-insensitively. Databases whose names differ only
                    ' in case share one node, and the later connection's tag replaces the earlier
                    ' one.
                    newDBNode = AddNode(serverNode.Nodes, newDBConn.DatabaseName)
                    newDBNode.Tag = newDBConn

                    ' Now create and add two subnodes. One for Tables, and one for Views
                    AddNode(newDBNode.Nodes, Me.NodeTypeTables)
                    AddNode(newDBNode.Nodes, Me.NodeTypeViews)

                    If (Not Me.HideCustomQueryNode) Then
                        AddNode(newDBNode.Nodes, Me.NodeTypeQueries)
                    End If

                    ' Databases that held a captured table get their schema loaded now and are
                    ' recorded as selected. All others keep only placeholders and load on their
                    ' first expand.
                    If (dbList.Contains(newDBConn.DatabaseName) And serverList.Contains(newDBConn.DatabaseServerDisplayName)) Then
                        InitializeTablesForNode(newDBNode, newDBConn, IncludedTableType.None)
                        Dim tbl As DatabaseServerPair = New DatabaseServerPair(newDBConn.DatabaseName, newDBConn.DatabaseServerDisplayName)
                        _SelectedDBConnList.Add(tbl)
                    Else
                        newDBNode.Collapse()
                    End If

                Next
            Next

            ' Only server nodes are expanded here. _initializing is still set, so BeforeExpand
            ' loads nothing.
            For Each n As TreeNode In Me.tvAvailableTables.Nodes
                n.Expand()
            Next
            Me.tvAvailableTables.Focus()

        Catch ex As Exception
            Throw ex
        Finally
            _initializing = False

            ' Reset the count of checked tables
            Me.CheckedTablesCount = 0

            If Not Me.tvAvailableTables Is Nothing Then
                If Not (Me.tvAvailableTables.Nodes Is Nothing) Then
                    If Me.tvAvailableTables.Nodes.Count > 0 Then
                        ' The count was reset to 0 rather than -1 and is summed directly here, so
                        ' the cached value is exact after every reload, including one that threw.
                        Dim node As TreeNode

                        ' Count all the checked nodes
                        For Each node In Me.tvAvailableTables.Nodes
                            Me.CheckedTablesCount = Me.CheckedTablesCount + CountCheckedNodes(node)
                        Next
                    End If
                End If
            End If

            ' Clear the force initialization flag.
            _ignoreTreeServerChange = False

            Me.tvAvailableTables.ResumeLayout()
        End Try

    End Sub

    Private Function GetDatabaseConnectionDefinition(ByVal dbConn As DatabaseConnection) As DatabaseConnection
        ' Outside EditAppliction mode, an existing connection with the same server display name
        ' and database name is reused (compared case-insensitively). The copy keeps dbConn's
        ' spelling of the database name.
        If Me._IsEditMode <> AppWizard.EditMode.EditAppliction Then

            Dim connEditor As DatabaseConnectionManager = New DatabaseConnectionManager()
            If connEditor.GetConnections().Count > 0 Then
                For Each cn As DatabaseConnection In connEditor.GetConnections()
                    If StringUtils.InvariantUCase(cn.DatabaseServerDisplayName).Equals(StringUtils.InvariantUCase(dbConn.DatabaseServerDisplayName)) _
                        AndAlso StringUtils.InvariantUCase(cn.DatabaseName).Equals(StringUtils.InvariantUCase(dbConn.DatabaseName)) Then
                        Dim tmp As DatabaseConnection = New DatabaseConnection(cn)
                        tmp.DatabaseName = dbConn.DatabaseName
                        Return tmp
                    End If
                Next
            End If

            ' The db does not exist (this can be one of the ones deleted)
            Dim dbclone As DatabaseConnection = New DatabaseConnection(dbConn)

            Dim ht As New Hashtable

            For Each dbc As DatabaseConnection In connEditor.GetConnections()
                If Not ht.Contains(StringUtils.InvariantUCase(dbc.ConnectionName)) Then
                    ht.Add(StringUtils.InvariantUCase(dbc.ConnectionName), "")
                End If
            Next

            Dim intConnID As Integer = 1
            Dim connName As String

            While True
                connName = String.Format("Database{0}{1}", dbConn.DatabaseName, intConnID)
                If Not ht.Contains(StringUtils.InvariantUCase(connName)) Then
                    Exit While
                End If
                intConnID = intConnID + 1   ' Try the next database number
            End While

            dbclone.ConnectionName = connName

            Return dbclone

        Else
            ' In EditAppliction mode, the first connection on the same server is copied with the
            ' name "<New Connection>". No match returns Nothing. The caller uses the result
            ' without a null check, so every server listed must be in Connections.
            For Each cn As DatabaseConnection In Me.Connections
                If StringUtils.InvariantUCase(cn.DatabaseServerDisplayName).Equals(StringUtils.InvariantUCase(dbConn.DatabaseServerDisplayName)) Then
                    Dim tmp As DatabaseConnection = New DatabaseConnection(cn)
                    tmp.ConnectionName = "<New Connection>"
                    tmp.DatabaseName = dbConn.DatabaseName
                    Return tmp
                End If
            Next

            Return Nothing
        End If
    End Function
    Public Shared Function AddNode(ByRef nodeList As System.Windows.Forms.TreeNodeCollection, _
                               ByVal nodeText As String) As System.Windows.Forms.TreeNode
        Dim newNode As System.Windows.Forms.TreeNode

        ' Text is matched case-insensitively and the first match wins, so adding "SALES" next to
        ' "Sales" returns the existing node.
        newNode = FindNode(nodeList, nodeText)

        ' If the node list doesn't contain this node, then add it.
        If IsNothing(newNode) Then
            newNode = New TreeNode(nodeText)
            nodeList.Add(newNode)
        End If
        Return newNode
    End Function

    Private Sub cbxShowSystemDbs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The selection is captured before the rebuild so the databases holding checked tables
            ' are loaded again.
            SelectedTables = GetSelectedTablesNew()
            InitializeDatabaseAndTablesList()
            SetOverTableTreeLabel()
        Catch ex As Exception
            ' Errors are shown to the user rather than passed on to the caller.
            DesignerUtilities2.ShowMessage(Me.Parent, "Application Wizard", ex.Message)
        End Try
    End Sub


    Private Function clIncludes(ByVal connList As List(Of DatabaseConnection), ByVal conn As DatabaseConnection) As Boolean
        ' Returns False for a missing or empty list. Server display name and database name are
        ' compared case-insensitively.
        If connList Is Nothing OrElse connList.Count = 0 Then
            Return False
        End If

        For Each cn As DatabaseConnection In connList
            If (StringUtils.InvariantUCase(cn.DatabaseServerDisplayName) = StringUtils.InvariantUCase(conn.DatabaseServerDisplayName)) And (StringUtils.InvariantUCase(cn.DatabaseName) = StringUtils.InvariantUCase(conn.DatabaseName)) Then
                Return True
            End If
        Next

        Return False
    End Function

    Private ReadOnly Property CheckedDatabaseConnections() As DatabaseConnection()
        Get
            ' _SelectedDBConnList is created by InitializeDatabaseAndTablesList. Reading this
            ' property before then throws a NullReferenceException.
            Return _SelectedDBConnList.GetConnectionsFromList(Connections())
        End Get
    End Property

    Private Function MultipleDatabaseSupportedNew(ByVal node As TreeNode) As Boolean
        ' When multiple databases are allowed, the table limit is not checked here at all.
        If DesignerUtilities2.HasMultipleDatabaseFeature() = False Then
            Dim dbName As String
            Dim svName As String

            'Check for number of tables selected
            Dim tableLimit As Integer = EditionManager.GetCurrentLimit(EditionManager.LimitType.Tables)
            ' A limit of zero or less means there is no table limit. The check uses the cached
            ' CheckedTablesCount. With a limit of 5 and 5 tables already counted, the next check
            ' is refused, so the count must be current before this runs. The flag is reported
            ' later by tvAvailableTables_AfterCheck.
            If tableLimit > 0 AndAlso tableLimit <= CheckedTablesCount Then
                _tooManytables = True
                Return False
            End If

            dbName = ""
            svName = ""

            If node.Parent Is Nothing Then
                dbName = StringUtils.InvariantUCase((node.Text))
            ElseIf node.Parent.Parent Is Nothing Then          'node is database or schema -> fill in server or schema
                dbName = StringUtils.InvariantUCase(node.Parent.Text)
                svName = StringUtils.InvariantUCase(node.Text)
            ElseIf node.Parent.Parent.Parent Is Nothing Then   'node is Tables/Views/Queries etc -> fill in server & database
                dbName = StringUtils.InvariantUCase(node.Parent.Parent.Text)
                svName = StringUtils.InvariantUCase(node.Parent.Text)
            Else                                               'node is table or view
                dbName = StringUtils.InvariantUCase(node.Parent.Parent.Parent.Text)
                svName = StringUtils.InvariantUCase(node.Parent.Parent.Text)
            End If

            ' The pairs list yields one entry for each connection whose server display name
            ' matches a pair. More than one entry therefore means several selected databases or
            ' several connections sharing a display name, and both are treated as a
            ' multiple-database selection.
            Dim connArray() As DatabaseConnection = CheckedDatabaseConnections()
            If connArray IsNot Nothing AndAlso connArray.Length > 0 Then
                If connArray.Length > 1 Then
                    _multipleDBErr = True
                    Return False
                Else
                    Dim dc As DatabaseConnection = connArray(0)
                    If (StringUtils.InvariantUCase(dc.DatabaseServerDisplayName).Equals(dbName) Or _
                        StringUtils.InvariantUCase(dc.DatabaseServer).Equals(dbName)) And _
                       (StringUtils.InvariantUCase(dc.DatabaseName).Equals(svName) Or _
                        svName = "") Then
                        Return True
                    Else
                        _multipleDBErr = True
                        Return False
                    End If
                End If
            Else
                ' No database is selected yet, so the first one is always accepted.
                Return True
            End If
        End If
        Return True

    End Function

    Private Sub AppendSelectedDBList(ByVal node As TreeNode)
        ' Update the dictionary holding the list of selected databases
        Dim isChecked As Boolean = True

        ' Exit if the node is somehow without parents (can that really happen? 
        If node.Parent Is Nothing Then
            Exit Sub
        End If

        Dim dbc As DatabaseConnection
        Dim tbl As DatabaseTable

        ' A database node (its parent is a server node) adds or removes its own pair.
        If (node.Parent.Parent Is Nothing AndAlso TypeOf node.Tag Is DatabaseConnection) Then
            dbc = CType(node.Tag, DatabaseConnection)
            ' isChecked is always True, so Case isChecked is Case True.
            Select Case node.Checked
                Case False
                    _SelectedDBConnList.Remove(dbc.DatabaseName, dbc.DatabaseServerDisplayName)
                Case isChecked
                    _SelectedDBConnList.Add(dbc.DatabaseName, dbc.DatabaseServerDisplayName)
            End Select
        ElseIf node.Parent.Parent.Parent Is Nothing Then  'schema or database strictly
            ' Here node.Parent is the database node. The pair is added only when this is the only
            ' checked type node of that database.
            dbc = CType(node.Parent.Tag, DatabaseConnection)
            Select Case node.Checked
                Case False
                    _SelectedDBConnList.Remove(dbc.DatabaseName, dbc.DatabaseServerDisplayName)
                Case isChecked
                    Dim i As Integer = 0
                    For Each database As TreeNode In node.Parent.Nodes
                        If database.Checked Then
                            i = i + 1
                            If i > 1 Then
                                Return  'return as soon as more than one databases are selected
                            End If
                        End If
                    Next
                    If i = 1 Then
                        _SelectedDBConnList.Add(dbc.DatabaseName, dbc.DatabaseServerDisplayName)
                    End If
            End Select
        Else
            tbl = CType(node.Tag, DatabaseTable)
            Select Case node.Checked
                Case False
                    _SelectedDBConnList.Remove(tbl.DatabaseName, tbl.DatabaseServer)
                    Me.CheckedTablesCount = Me.CheckedTablesCount + 1
                Case isChecked
                    Dim i As Integer = 0
                    ' At table level, the checked tables under all type nodes of the database are
                    ' counted. The pair is added only when exactly one is checked, which is the
                    ' first table. Unchecking any table removes the pair.
                    For Each tmp As TreeNode In node.Parent.Parent.Nodes
                        For Each ctmp As TreeNode In tmp.Nodes
                            If ctmp.Checked Then
                                i = i + 1
                                If i > 1 Then
                                    Return  'return as soon as more than one table is selected
                                End If
                            End If
                        Next
                    Next

                    If i = 1 Then
                        _SelectedDBConnList.Add(tbl.DatabaseName, tbl.DatabaseServer)
                    End If
                    Me.CheckedTablesCount = Me.CheckedTablesCount - 1
            End Select
        End If
        Return
    End Sub

    Private Sub checkChildren(ByVal node As TreeNode, ByVal [check] As Boolean)
        ' A node named Disabled is left unchanged, and so is its whole subtree, because recursion
        ' stops here.
        If node.Name = NodeDisabled Then
            Return
        End If
        If node.Checked <> [check] Then
            ' Assigning Checked raises BeforeCheck and AfterCheck for this node. The comparison
            ' avoids those events for nodes already in the target state. Each assignment re-enters
            ' trPanelType_BeforeCheck, which cascades again to that node's children.
            node.Checked = [check]
        End If
        For Each child As TreeNode In node.Nodes
            checkChildren(child, [check])
        Next
    End Sub

    Public Function GetSelectedTablesNew() As DatabaseTable()
        If Me.tvAvailableTables Is Nothing OrElse Me.tvAvailableTables.Nodes Is Nothing OrElse _
           Me.tvAvailableTables.Nodes.Count = 0 Then
            ' An empty tree returns Nothing, while a tree with no checked tables returns an empty
            ' array.
            Return Nothing
        End If

        Dim tables As ArrayList = New ArrayList(25)

        ' Walk server -> database -> table type -> table and collect the checked tables
        For Each serverNode As TreeNode In Me.tvAvailableTables.Nodes
            If serverNode IsNot Nothing Then
                For Each dbNode As TreeNode In serverNode.Nodes
                    If dbNode IsNot Nothing Then
                        For Each typeNode As TreeNode In dbNode.Nodes
                            If typeNode IsNot Nothing Then
                                ' Only the fourth level (server, database, type, table) is read.
                                ' Each checked node there must carry a DatabaseTable tag, or CType
                                ' throws.
                                For Each tableNode As TreeNode In typeNode.Nodes
                                    If tableNode IsNot Nothing AndAlso tableNode.Checked Then
                                        Dim tbl As DatabaseTable = CType(tableNode.Tag, DatabaseTable)
                                        tables.Add(tbl)
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Next

        Return CType(tables.ToArray(GetType(DatabaseTable)), DatabaseTable())
    End Function

    Public Shared Function FindNode(ByRef nodeList As System.Windows.Forms.TreeNodeCollection, _
                                    ByVal NodeText As String) As System.Windows.Forms.TreeNode
        For Each node As TreeNode In nodeList
            If StringUtils.InvariantUCase(node.Text) = StringUtils.InvariantUCase(NodeText) Then
                Return node
            End If
        Next

        Return Nothing
    End Function
    Public Shared Function InsertNode(ByRef nodeList As System.Windows.Forms.TreeNodeCollection, _
                                      ByVal nodeIndex As Integer, _
                                      ByVal nodeText As String) As System.Windows.Forms.TreeNode
        Dim newNode As System.Windows.Forms.TreeNode

        ' nodeIndex is used only when a new node is created. An existing node keeps its position.
        newNode = FindNode(nodeList, nodeText)

        ' If the node list doesn't contain this node, then add it.
        If IsNothing(newNode) Then
            newNode = New TreeNode(nodeText)
            nodeList.Insert(nodeIndex, newNode)
        End If
        Return newNode
    End Function

    '************************************************************
    ' Select tables treeview.
    '************************************************************
    Public Sub SelectAvailableTablesTree()
        ' When we get here, we have to ensure focus is set.
        Me.tvAvailableTables.Focus()
        Me.tvAvailableTables.Select()
    End Sub

    Private Sub trPanelTypes_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles trPanelTypes.AfterCheck
        ' If the treeview has already been populated and Tables Control has 
        ' already been initialized, then just remain visible and exit out of this procedure.
        If _initializing Then
            Exit Sub
        End If
        RaiseEvent TablesSelectionChanging()
        ' AfterCheck fires once for each node changed in a cascade, so one click can raise
        ' TablesSelectionChanging several times.
        SetOverPanelTreeLabel()
    End Sub


    'Check if creating pages is turned off (disabled) 
    Private Sub trPanelType_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) _
             Handles trPanelTypes.BeforeCheck

        ' If the treeview has already been populated and Tables Control has 
        ' already been initialized, then just remain visible and exit out of this procedure.
        If _initializing Then
            Exit Sub
        End If

        'Check if the node indicates that pages can not be created (status = disabled) hence 
        If (e.Node.Name = Me.NodeDisabled) Then
            e.Cancel = True
        End If

        Try
            'Pas the new checked state of node being checked to the children of the node
            Dim check As Boolean = Not e.Node.Checked
            For Each child As TreeNode In e.Node.Nodes
                checkChildren(child, check)
            Next child
        Catch ex As Exception

        End Try
    End Sub


    ' DB table selection change event handler
    ' The SelectionChnaged event is recorded after a BeforeSelect event, but it is not necessarily called for each BeforeSelect
    Private Sub tvAvailableTables_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvAvailableTables.AfterCheck
        Dim tmpstr As String
        Try
            ' If the treeview has already been populated and Tables Control has 
            ' already been initialized, then just remain visible and exit out of this procedure.
            If _initializing Then
                Exit Sub
            End If

            ' Every AfterCheck lowers _errCount. The queued messages, TablesSelectionChanging, the
            ' label refresh, ResumeLayout and the cursor reset all wait until the counter reaches
            ' exactly zero. A cascade of N check changes therefore needs the counter raised by N
            ' beforehand. Starting from zero, a single change leaves it at -1 and none of them
            ' run.
            _errCount -= 1
            If ((_errConnection.Count > 0) And (_errCount = 0)) Then
                DesignerUtilities2.ShowErrorList(Me.Parent, "Application Wizard", _errConnection)
                _errConnection.Clear()
            End If

            If ((_err.Count > 0) And (_errCount = 0)) Then
                DesignerUtilities2.ShowErrorList(Me.Parent, "Application Wizard", _err)
                _err.Clear()
            End If

            If _errCount = 0 Then
                RaiseEvent TablesSelectionChanging()
                SetOverTableTreeLabel()
                Me.ResumeLayout()
                Me.Cursor = Cursors.Default
            End If

            ' If more than one database (depending on license) has been selected, display the Major 
            ' Feature very late (much after the actual database fields have been checked)
            ' just before displaying an error message.
            ' Otherwise for Small sites, first the error is displayed, then message box on licensing, 
            ' then the DB check boxes are unchecked (quite annoying)
            If _multipleDBErr Then
                If _errCount = 0 Then
                    ' The flag is cleared only when the dialog is actually shown, so it carries
                    ' over AfterCheck calls made while _errCount is not zero.
                    _multipleDBErr = False
                    MessageBox.Show(EditionManager.GetFeatureUnavailableMessage(EditionManager.Features.MultipleDB), "Enhanced Capability", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            ' When we are raising the licensing dialog with the limit values we do not want 
            ' to beep at the user, so we do this very late: after table selecion has slready
            ' happened but before the tables check boxes are reset.
            If (_tooManytables) Then
                If _errCount = 0 Then
                    ' As above, the flag is kept until _errCount reaches zero. The count shown is
                    ' the one SetOverTableTreeLabel stored just above.
                    _tooManytables = False
                    tmpstr = EditionManager.GetLimitMessage(EditionManager.LimitType.Tables, CheckedTablesCount)
                    MessageBox.Show(tmpstr, "Enhanced Capability", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub trPanelType_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles trPanelTypes.KeyDown
        _ignoreAvailableTableChange = True
        If e.KeyCode = Windows.Forms.Keys.Space Then
            If Not (trPanelTypes.SelectedNode Is Nothing) Then
                If trPanelTypes.SelectedNode.Name = NodeEnabled Then
                    ' Space toggles only nodes named Enabled.
                    trPanelTypes.SelectedNode.Checked = Not (trPanelTypes.SelectedNode.Checked)
                End If
            End If

        ElseIf e.KeyCode = Windows.Forms.Keys.Down Then

            If Not (trPanelTypes.SelectedNode Is Nothing) Then
                Dim nextNode As TreeNode
                Dim parentNode As TreeNode

                ' Determine the next node to select
                nextNode = trPanelTypes.SelectedNode.FirstNode
                parentNode = trPanelTypes.SelectedNode

                ' Down walks depth-first: to the first child, otherwise to the next sibling of the
                ' node or of its nearest ancestor that has one. At the last node the selection
                ' stays where it is.
                While (nextNode Is Nothing And parentNode IsNot Nothing)
                    nextNode = parentNode.NextNode
                    parentNode = parentNode.Parent
                End While

                If nextNode Is Nothing Then
                    nextNode = trPanelTypes.SelectedNode
                End If

                ' Set the next node to selected
                trPanelTypes.SelectedNode = nextNode
            Else
                ' This requires at least one root node, because Nodes(0) throws on an empty tree.
                trPanelTypes.SelectedNode = trPanelTypes.Nodes(0)
            End If

            trPanelTypes.SelectedNode.EnsureVisible()
        ElseIf e.KeyCode = Windows.Forms.Keys.Up Then

            If Not (trPanelTypes.SelectedNode Is Nothing) Then
                Dim nextNode As TreeNode
                Dim childNode As TreeNode

                childNode = trPanelTypes.SelectedNode
                ' Up goes to the previous sibling itself, not to that sibling's last descendant,
                ' or else to the parent.
                nextNode = trPanelTypes.SelectedNode.PrevNode

                If nextNode Is Nothing Then
                    nextNode = childNode.Parent
                End If

                If nextNode Is Nothing Then
                    nextNode = trPanelTypes.SelectedNode
                End If

                ' Set the next node to selected
                trPanelTypes.SelectedNode = nextNode
            Else
                trPanelTypes.SelectedNode = trPanelTypes.Nodes(0)
            End If

            trPanelTypes.SelectedNode.EnsureVisible()
        End If
        e.Handled = True

        _ignoreAvailableTableChange = False
    End Sub


    Private Sub tvAvailableTables_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvAvailableTables.KeyDown
        _ignoreAvailableTableChange = True
        If e.KeyCode = Keys.Space Then
            If Not (tvAvailableTables.SelectedNode Is Nothing) Then
                ' Unlike the panel tree, Space toggles any node here, including server and
                ' database nodes.
                tvAvailableTables.SelectedNode.Checked = Not (tvAvailableTables.SelectedNode.Checked)
            End If
        ElseIf e.KeyCode = Keys.Down Then          ' Move down the list

            If Not (tvAvailableTables.SelectedNode Is Nothing) Then
                Dim nextNode As TreeNode
                Dim selNode As TreeNode = tvAvailableTables.SelectedNode

                ' Determine the next node to select
                nextNode = selNode.NextNode

                ' Down moves only among siblings and never into children. Right enters the first
                ' child and Left goes to the parent.
                If nextNode Is Nothing Then
                    nextNode = tvAvailableTables.SelectedNode
                End If

                ' Set the next node to selected
                tvAvailableTables.SelectedNode = nextNode
                nextNode.EnsureVisible()
            Else
                ' This requires at least one root node, because Nodes(0) throws on an empty tree.
                tvAvailableTables.SelectedNode = tvAvailableTables.Nodes(0)
                tvAvailableTables.Nodes(0).EnsureVisible()
            End If
        ElseIf e.KeyCode = Keys.Up Then              ' Move up the list

            If Not (tvAvailableTables.SelectedNode Is Nothing) Then
                Dim nextNode As TreeNode
                Dim selNode As TreeNode = tvAvailableTables.SelectedNode

                ' Determine the next node to select
                nextNode = selNode.PrevNode

                If nextNode Is Nothing Then
                    nextNode = selNode.Parent
                End If

                If nextNode Is Nothing Then
                    nextNode = selNode
                End If

                ' Set the next node to selected
                tvAvailableTables.SelectedNode = nextNode
                nextNode.EnsureVisible()
            Else
                tvAvailableTables.SelectedNode = tvAvailableTables.Nodes(0)
                tvAvailableTables.Nodes(0).EnsureVisible()
            End If
        ElseIf e.KeyCode = Keys.Right Then           ' Expand the tree node by selecting the first 

            If Not (tvAvailableTables.SelectedNode Is Nothing) Then
                Dim firstNode As TreeNode
                Dim selNode As TreeNode = tvAvailableTables.SelectedNode

                ' Determine the next node to select
                firstNode = selNode.FirstNode

                If firstNode Is Nothing Then
                    firstNode = tvAvailableTables.SelectedNode
                End If

                ' Set the first node under the outline node to selected
                tvAvailableTables.SelectedNode = firstNode
                firstNode.EnsureVisible()
            Else
                tvAvailableTables.SelectedNode = tvAvailableTables.Nodes(0)
                tvAvailableTables.Nodes(0).EnsureVisible()
            End If
        ElseIf e.KeyCode = Keys.Left Then            ' Collapse the tree node

            If Not (tvAvailableTables.SelectedNode Is Nothing) Then
                Dim parentNode As TreeNode

                ' Determine the next node to select
                parentNode = tvAvailableTables.SelectedNode.Parent

                If parentNode Is Nothing Then
                    parentNode = tvAvailableTables.SelectedNode
                End If

                ' Set the parent node (which is bound to collapse) 
                tvAvailableTables.SelectedNode = parentNode
                parentNode.EnsureVisible()
            Else
                tvAvailableTables.SelectedNode = tvAvailableTables.Nodes(0)
                tvAvailableTables.Nodes(0).EnsureVisible()
            End If
        End If

        e.Handled = True

        _ignoreAvailableTableChange = False
    End Sub

    Private Sub tvAvailableTables_BeforeExpand(ByVal sender As Object, _
                                               ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvAvailableTables.BeforeExpand
        ' When we want to expand a database connection node. Have a chance to prompt for password (non-windows authentication)
        ' . It would be cool to do this at the BeforeSelect level, but we would have 
        ' to do some WaitCursor stuff... all this logic will go into BeforeExpand.
        ' Also get schema here
        ' And we are sure that the node to expand is  a database connection node (it is below a server name node)
        Dim dbc As DatabaseConnection


        ' if the panel-types tree has not been intitalized yet, do not process table selection
        If _initializing Then
            ' Bulk operations set _initializing, so no schema is loaded and no password is
            ' requested while they run.
            Exit Sub
        End If

        If Not e.Node.Parent Is Nothing Then
            If (e.Node.Parent.Parent Is Nothing) AndAlso (TypeOf e.Node.Tag Is DatabaseConnection) Then
                ' Database nodes are created with Tables and Views placeholder children, so
                ' Nodes(0) exists. An empty first placeholder means the schema has not been loaded
                ' yet. A node that is already loaded expands without asking for the password
                ' again.
                If e.Node.Nodes(0).Nodes.Count = 0 Then
                    Cursor = Cursors.WaitCursor

                    dbc = CType(e.Node.Tag, DatabaseConnection)

                    Dim tmp As String = ""
                    Dim tmpBool As Boolean = False

                    ' A connection that cannot be opened cancels the expansion and restores the
                    ' cursor before leaving, so InitializeTablesForNode is not reached. The
                    ' placeholders are kept, so the node can be expanded again.
                    If Not (SchemaLookup.VerifyConnection(dbc, tmp, tmpBool)) Then
                        e.Cancel = True
                        Cursor = Cursors.Default
                        Exit Sub
                    End If
                    e.Node.Nodes.Clear()


                    ' A failed schema load also cancels the expansion. The cursor is restored in
                    ' both cases.
                    If Not (InitializeTablesForNode(e.Node, dbc, IncludedTableType.iPrimaryTable)) Then
                        e.Cancel = True
                    End If
                    Cursor = Cursors.Default
                End If
            End If
        End If
    End Sub


    ' Pressed the Clear Panels button
    Private Sub btnClearPanels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearPanels.Click

        ' While this is set, the panel tree's BeforeCheck and AfterCheck return early. Clearing
        ' therefore does not cascade, does not raise TablesSelectionChanging for each node, and
        ' does not redraw the label each time. The label is refreshed once below.
        _initializing = True
        ClearCheckedBoxes(Me.trPanelTypes)
        SetOverPanelTreeLabel()
        Me.Cursor = Cursors.Default
        _initializing = False

    End Sub

    ' Pressed the Clear button
    Private Sub btnClearTables_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearTables.Click

        ' While this is set, tvAvailableTables AfterCheck and BeforeExpand return early. The clear
        ' causes no counter decrements, no licence dialogs, no schema loads and no
        ' TablesSelectionChanging event.
        _initializing = True

        ' Change the cursor when you clear the tables list, because it may be a long time (until this code is optimized)
        Me.Cursor = Cursors.WaitCursor

        ' Toggle the check boxes so that all the nodes are reset to their default 
        ' (which is unchecked).
        ClearCheckedBoxes(Me.tvAvailableTables)

        ' Overwrite the current settings with the defaults
        Me.lblSelectedTables.Text = "...for these 0 tables:"


        ' Reset the count of checked tables
        Me.CheckedTablesCount = 0

        Me.Cursor = Cursors.Default
        _initializing = False

    End Sub

    ''' <summary>
    ''' Reads the tables and views of the node's database and puts them under its Tables and
    ''' Views nodes (the Custom Queries node is kept unless HideCustomQueryNode). Each table node
    ''' carries its DatabaseTable; tables captured in SelectedTables come back checked. False when
    ''' the database cannot be read.
    ''' </summary>
    Private Function InitializeTablesForNode(ByVal dbNode As TreeNode, ByVal dbConn As DatabaseConnection, ByVal tableType As IncludedTableType) As Boolean
        Dim provider As SchemaProvider = SchemaProvider.ForConnection(dbConn)
        If provider Is Nothing Then
            Return False
        End If
        Dim tables As DataTable
        Try
            provider.Initialize()
            tables = provider.Reader.GetTables()
        Catch ex As Exception
            DesignerUtilities.WriteEventLog("Application Wizard", ex.Message, "DatabaseTableSelectionAW.InitializeTablesForNode", ex, EventLogEntryType.Warning)
            Return False
        Finally
            provider.Uninitialize()
        End Try

        ' Restoring the checks must not run the check handlers.
        Dim wasInitializing As Boolean = _initializing
        _initializing = True
        Try
            Dim tablesNode As TreeNode = AddNode(dbNode.Nodes, NodeTypeTables)
            Dim viewsNode As TreeNode = AddNode(dbNode.Nodes, NodeTypeViews)
            If Not Me.HideCustomQueryNode Then
                AddNode(dbNode.Nodes, NodeTypeQueries)
            End If
            For Each row As DataRow In tables.Rows
                Dim tableName As String = CStr(row("TABLE_NAME"))
                Dim isView As Boolean = StringUtils.InvariantUCase(CStr(row("TABLE_TYPE"))) = "VIEW"
                ' The server is kept under its display name, as the server nodes show it.
                Dim table As New DatabaseTable(dbConn.DatabaseServerDisplayName, dbConn.DatabaseName, tableName, tableName, _
                    If(isView, Definition.TABLETYPES.VIEW, Definition.TABLETYPES.GENERIC))
                Dim tableNode As TreeNode = AddNode(If(isView, viewsNode, tablesNode).Nodes, tableName)
                tableNode.Tag = table
                tableNode.Checked = IsCapturedTable(table)
            Next
        Finally
            _initializing = wasInitializing
        End Try
        Return True
    End Function

    Private Function IsCapturedTable(ByVal table As DatabaseTable) As Boolean
        If SelectedTables Is Nothing Then
            Return False
        End If
        For Each captured As DatabaseTable In SelectedTables
            If StringUtils.InvariantEquals(captured.DatabaseServer, table.DatabaseServer, True) AndAlso _
               StringUtils.InvariantEquals(captured.DatabaseName, table.DatabaseName, True) AndAlso _
               StringUtils.InvariantEquals(captured.TableName, table.TableName, True) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Every check change raises _errCount, and its AfterCheck lowers it again, so the messages,
    ''' the label and the cursor wait until a whole cascade is done. A change the licence refuses
    ''' (a second database, too many tables) is cancelled. Checking a database not loaded yet
    ''' loads its tables first; the new check state is then passed down to the children.
    ''' </summary>
    Private Sub tvAvailableTables_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        If _initializing Then
            Exit Sub
        End If

        If _errCount = 0 Then
            Me.SuspendLayout()
            Me.Cursor = Cursors.WaitCursor
        End If
        _errCount += 1

        Dim check As Boolean = Not e.Node.Checked
        If check AndAlso Not MultipleDatabaseSupportedNew(e.Node) Then
            e.Cancel = True
            ' A cancelled change gets no AfterCheck, so its count is taken back (and the
            ' licence message shown) here.
            tvAvailableTables_AfterCheck(sender, New TreeViewEventArgs(e.Node, e.Action))
            Exit Sub
        End If

        AppendSelectedDBList(e.Node)

        If check AndAlso e.Node.Parent IsNot Nothing AndAlso e.Node.Parent.Parent Is Nothing AndAlso _
           TypeOf e.Node.Tag Is DatabaseConnection AndAlso _
           (e.Node.Nodes.Count = 0 OrElse e.Node.Nodes(0).Nodes.Count = 0) Then
            Dim dbc As DatabaseConnection = CType(e.Node.Tag, DatabaseConnection)
            Dim message As String = ""
            If Not SchemaLookup.VerifyConnection(dbc, message, False) Then
                _errConnection.Add(dbc.DatabaseName & ": " & message)
            ElseIf Not InitializeTablesForNode(e.Node, dbc, IncludedTableType.iPrimaryTable) Then
                _errConnection.Add(dbc.DatabaseName & ": the tables could not be read.")
            End If
        End If

        For Each child As TreeNode In e.Node.Nodes
            If child.Checked <> check Then
                child.Checked = check
            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks the panel types of the default page templates, and only those.
    ''' </summary>
    Private Sub btnSelectDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If _defaultTemplates Is Nothing Then
            _defaultTemplates = DesignTemplateHelper.GetDefaultTemplateList()
        End If
        ' As with Clear, the cascade handlers stay quiet; the label is refreshed once at the end.
        _initializing = True
        ClearCheckedBoxes(Me.trPanelTypes)
        For Each node As TreeNode In Me.trPanelTypes.Nodes
            CheckDefaultTemplates(node)
        Next
        _initializing = False
        SetOverPanelTreeLabel()
        RaiseEvent TablesSelectionChanging()
    End Sub

    Private Sub CheckDefaultTemplates(ByVal node As TreeNode)
        If node.Name = NodeDisabled Then
            Return
        End If
        Dim template As ButtonActionCatalog = TryCast(node.Tag, ButtonActionCatalog)
        If template IsNot Nothing AndAlso _defaultTemplates IsNot Nothing Then
            For Each defaultTemplate As ButtonActionCatalog In _defaultTemplates
                If StringUtils.InvariantEquals(defaultTemplate.FilePath, template.FilePath, True) Then
                    node.Checked = True
                    Exit For
                End If
            Next
        End If
        For Each child As TreeNode In node.Nodes
            CheckDefaultTemplates(child)
        Next
    End Sub

    ''' <summary>
    ''' Shows the selected panel type's preview and description, and the mark of the edition it
    ''' needs. A group node (no template) clears them.
    ''' </summary>
    Private Sub trPanelTypes_SelectedChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Dim template As ButtonActionCatalog = Nothing
        If e.Node IsNot Nothing Then
            template = TryCast(e.Node.Tag, ButtonActionCatalog)
        End If
        If template Is Nothing Then
            imgPage.Image = Nothing
            lblUnderPicture.Text = ""
            imgFreeEdition.Visible = False
            imgProEdition.Visible = False
            imgEnterpriseEdition.Visible = False
            Return
        End If
        imgPage.Image = DesignTemplateHelper.LoadPreviewImage(template.FilePath)
        lblUnderPicture.Text = template.Description
        Dim edition As String = EditionManager.GetPageEdition(template.Description)
        imgFreeEdition.Visible = (edition = EditionManager.EditionNames.FreeName)
        imgProEdition.Visible = (edition = EditionManager.EditionNames.ProfessionalName)
        imgEnterpriseEdition.Visible = (edition = EditionManager.EditionNames.EnterpriseName)
    End Sub

End Class
End Namespace
