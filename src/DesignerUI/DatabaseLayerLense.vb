' Builds the designer's data-access-layer tree. It adds a root node, then one node per database
' connection found in the application directory, each with "Tables", "Views" and "Custom Queries"
' groups that hold its linked and virtual tables. Each table-level node is then filled with the
' classes parsed from its generated code files. A class node's type depends on its group, its
' class kind and whether the table has a primary key. PopulateTree is the entry point: it rebuilds
' the tree only at magnification depth 1, then restores or picks a selection. A requested node
' text or node type is passed down and compared against every class node as it is created.
Imports GalvaVik.DesignerUI.TelescopeShared
Imports GalvaVik.Designer
Imports BaseClasses.Configuration
Imports BaseClasses.Utils
Imports System.IO
Imports System.Management

Namespace DesignerUI
''' <summary>
''' Lens for the data access layer. It keeps no fields of its own and works through the inherited
''' Settings and SharedLenses, setting Settings.TableName and the tree selection while it populates.
''' </summary>
Public Class DatabaseLayerLense
    Inherits LayerLense


#Region " Constructor "

    ''' <summary>
    ''' Nothing is set up here beyond what the base constructor does with the settings and the
    ''' shared lens collection.
    ''' </summary>
    Public Sub New(ByVal settings As TelescopeSettings, ByVal sharedLenses As SharedLenseCollection)
        MyBase.New(settings, sharedLenses)
    End Sub

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Maps a raw table-type name to the caption of the grouping node it belongs under, so callers
    ''' can compare the result directly with "Tables", "Views" or "Custom Queries". Select Case
    ''' takes the first matching case, so the literal names are checked before the enum-derived
    ''' ones. WORKFLOW, WORKFLOWJOURNAL and NAVMENU reach the enum cases and become "Tables". A name
    ''' that matches no case falls off the end and returns Nothing, which matches none of the
    ''' captions, so that table gets no node in the tree.
    ''' </summary>
    Private Function StandardizeTableType(ByVal tableType As String) As String
        Select Case tableType
            Case "GENERIC", "TABLE", "USER"
                Return "Tables"
            Case "VIEW", "USERVIEW"
                Return "Views"
            Case "VIRTUAL"
                Return "Custom Queries"
            Case Designer.Definition.TABLETYPES.GENERIC.ToString, Designer.Definition.TABLETYPES.USER.ToString, _
                 Designer.Definition.TABLETYPES.WORKFLOW.ToString, Designer.Definition.TABLETYPES.WORKFLOWJOURNAL.ToString, _
                 Designer.Definition.TABLETYPES.NAVMENU.ToString
                Return "Tables"
            Case Designer.Definition.TABLETYPES.VIEW.ToString, Designer.Definition.TABLETYPES.USERVIEW.ToString
                Return "Views"
            Case Designer.Definition.TABLETYPES.VIRTUAL.ToString
                Return "Custom Queries"
        End Select
    End Function

#End Region

#Region " Database layer population "

    ''' <summary>
    ''' Builds the whole tree below a new root node and returns True, or clears the tree and returns
    ''' False if anything inside the Try throws. Linked tables are fetched before the Try, so a
    ''' failure there propagates to the caller before the root is added. For every connection, all
    ''' linked tables and all virtual tables are scanned and only those whose ConnectionName equals
    ''' the connection's are placed under it, so the work grows with connections times tables.
    ''' </summary>
    Public Function PopulateTablesAndViewsTree(ByVal tree As TreeView, Optional ByVal nodeTextToSelect As String = Nothing, Optional ByVal nodeTypeToSelect As NodeTypes = NodeTypes.Invalid) As Boolean
        Dim tableDefArray() As SchemaManagement.XmlTableDefinition = ApplicationFunctions.GetLinkedTables(True)
        Dim node As TelescopeTreeNode
        ' The root goes straight into the tree's Nodes; connection nodes are added beneath it, not
        ' at tree level.
        Dim topNode As New TelescopeTreeNode("Data Access Layer", NodeTypes.DataAccessLayer, Nothing, Nothing)
        topNode.ImageIndex = NodeTreeBase.IconIndices.dataAccessLayerIcon
        topNode.SelectedImageIndex = NodeTreeBase.IconIndices.dataAccessLayerIcon
        tree.Nodes.Add(topNode)

        Try
            Dim schemaMgr As Designer.SchemaManagement.SchemaManager = SchemaManagement.Common.SchemaMgr
            Dim tableDefinition As SchemaManagement.XmlTableDefinition
            Dim tableName As String = ""
            Dim connectionName As String = ""
            Dim tableType As String = ""
            Dim queryTableName As String = ""
            ' Connections are read from the application directory; each one yields a connection
            ' node in the order the manager's list returns them.
            Dim dbconnList As New DatabaseConnectionManager(ApplicationFunctions.GetApplicationDirectory, DatabaseConnectionManager.RetrievalType.ByDirectory)
            Dim dbList As ArrayList = dbconnList.GetArrayList
            For Each dbconn As DatabaseConnection In dbList
                Dim connectionNode As TelescopeTreeNode = Nothing
                Dim dbToDisplay As String = ""
                Dim tableNode As TelescopeTreeNode = Nothing
                Dim viewNode As TelescopeTreeNode = Nothing
                Dim queryNode As TelescopeTreeNode = Nothing
                ' Builds the caption of the connection node. SQL Server and Oracle show "database
                ' on server", so database Sales on server DBHOST gives "Sales on DBHOST". Access
                ' shows only the DatabaseServer value, and any other server type leaves the
                ' caption empty.
                If dbconn.TypeOfServer = DatabaseConnection.ServerType.MicrosoftSqlServer Then
                    dbToDisplay = dbconn.DatabaseName & " on " & dbconn.DatabaseServer
                ElseIf dbconn.TypeOfServer = DatabaseConnection.ServerType.MicrosoftAccess Then
                    dbToDisplay = dbconn.DatabaseServer
                ElseIf dbconn.TypeOfServer = DatabaseConnection.ServerType.OracleServer Then
                    dbToDisplay = dbconn.DatabaseName & " on " & dbconn.DatabaseServer
                End If
                ' Looks for an existing node with the same caption, but only among the tree's
                ' top-level nodes. The three group nodes below are created only when no match is
                ' found, so they stay Nothing when a match exists.
                For Each existingNode As TelescopeTreeNode In tree.Nodes
                    If existingNode.Text = dbToDisplay Then
                        connectionNode = existingNode
                        Exit For
                    End If
                Next
                If IsNothing(connectionNode) Then
                    'create the connection node, table and view nodes for each connection
                    connectionNode = New TelescopeTreeNode(dbToDisplay, NodeTypes.DatabaseConnection, Nothing, Nothing)
                    connectionNode.ImageIndex = NodeTreeBase.IconIndices.dataAccessLayerIcon
                    connectionNode.SelectedImageIndex = NodeTreeBase.IconIndices.dataAccessLayerIcon
                    connectionNode.Collapse()
                    topNode.Nodes.Add(connectionNode)
                    tableNode = New TelescopeTreeNode("Tables", NodeTypes.GeneralGroupings, Nothing, Nothing)
                    tableNode.ImageIndex = NodeTreeBase.IconIndices.tablesIcon
                    tableNode.SelectedImageIndex = NodeTreeBase.IconIndices.tablesIcon
                    tableNode.Collapse()
                    connectionNode.Nodes.Add(tableNode)
                    viewNode = New TelescopeTreeNode("Views", NodeTypes.GeneralGroupings, Nothing, Nothing)
                    viewNode.ImageIndex = NodeTreeBase.IconIndices.viewsIcon
                    viewNode.SelectedImageIndex = NodeTreeBase.IconIndices.viewsIcon
                    viewNode.Collapse()
                    connectionNode.Nodes.Add(viewNode)
                    queryNode = New TelescopeTreeNode("Custom Queries", NodeTypes.GeneralGroupings, Nothing, Nothing)
                    queryNode.ImageIndex = NodeTreeBase.IconIndices.customQueriesIcon
                    queryNode.SelectedImageIndex = NodeTreeBase.IconIndices.customQueriesIcon
                    queryNode.Collapse()
                    connectionNode.Nodes.Add(queryNode)
                End If
                Dim tableListNum As Integer = 0
                For tableListNum = 0 To tableDefArray.Length - 1
                    tableDefinition = tableDefArray(tableListNum)
                    tableName = tableDefinition.TableName
                    connectionName = tableDefinition.ConnectionName
                    ' The type comes from the schema manager's currently linked definition, looked
                    ' up by table name rather than taken from the array entry, and is normalised
                    ' to a group caption before the match below. For example, a USERVIEW table
                    ' normalises to "Views" and becomes a Views node under the connection's
                    ' "Views" group.
                    tableType = Me.StandardizeTableType(schemaMgr.GetCurrentlyLinkedTableDefinition(tableName).GetTableType().ToString())
                    ' Tables that belong to another connection are skipped here and picked up when
                    ' the outer loop reaches their connection.
                    If connectionName = dbconn.ConnectionName Then
                        Select Case tableType
                            Case "Tables"
                                ' The table name serves both as the caption and as the node value;
                                ' PopulateClassHierarchy reads that value to locate the table's
                                ' generated files.
                                node = New TelescopeTreeNode(tableName, NodeTypes.DATable, tableName, Nothing)
                                node.ImageIndex = NodeTreeBase.IconIndices.tablesIcon
                                node.SelectedImageIndex = NodeTreeBase.IconIndices.tablesIcon
                                tableNode.Nodes.Add(node)
                                node.Collapse()
                                Me.PopulateClassHierarchy(node, nodeTextToSelect, nodeTypeToSelect)
                            Case "Views"
                                node = New TelescopeTreeNode(tableName, NodeTypes.Views, tableName, Nothing)
                                node.ImageIndex = NodeTreeBase.IconIndices.viewsIcon
                                node.SelectedImageIndex = NodeTreeBase.IconIndices.viewsIcon
                                viewNode.Nodes.Add(node)
                                node.Collapse()
                                Me.PopulateClassHierarchy(node, nodeTextToSelect, nodeTypeToSelect)
                        End Select
                    End If
                Next
                'now add the virtual tables
                Dim queryArray() As SchemaManagement.XmlTableDefinition = ApplicationFunctions.GetVirtualTableList(True)
                Dim query As SchemaManagement.XmlTableDefinition
                Dim unlinked As Boolean
                Dim queryListNum As Integer = 0
                ' The virtual table list is fetched again for every connection. Each entry whose
                ' connection matches goes under "Custom Queries" as a Queries node, whatever its
                ' normalised type or status.
                For queryListNum = 0 To queryArray.Length - 1
                    query = queryArray(queryListNum)
                    unlinked = (query.Status = "TO_BE_UNLINKED")
                    queryTableName = query.TableName
                    tableType = Me.StandardizeTableType(query.Type.ToString())
                    connectionName = query.ConnectionName
                    If connectionName = dbconn.ConnectionName Then
                        'unlinked tables are displayed as well
                        node = New TelescopeTreeNode(queryTableName, NodeTypes.Queries, queryTableName, Nothing)
                        node.ImageIndex = NodeTreeBase.IconIndices.customQueriesIcon
                        node.SelectedImageIndex = NodeTreeBase.IconIndices.customQueriesIcon
                        queryNode.Nodes.Add(node)
                        node.Collapse()
                        Me.PopulateClassHierarchy(node, nodeTextToSelect, nodeTypeToSelect)
                    End If
                Next
            Next

            'otherwise top node renders with uncleaned full path when the tree decides to show only class
            'level of nodes and showing just the namespace prefix indicating which layer is above which
            'layer
            Settings.AddPrefixToTopNode(tree)

            ' Reached only when every connection was processed without an exception.
            Return True
        Catch ex As Exception
            ' On failure the partly built tree is emptied, so the caller gets an empty tree
            ' together with the False result.
            If tree.GetNodeCount(True) > 0 Then
                tree.Nodes.Clear()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses one generated code file and adds a child node for each class in it under the given
    ''' table, view or query node. The node type is chosen from three things: the parent's type
    ''' (DATable, Views, or anything else, which is treated as a query), the parsed class kind, and
    ''' hasPrimaryKey. For example, a Views parent, a Record class and no primary key give
    ''' DAViewRecordClassWithoutPK. Each class node's value is the file path it came from.
    ''' </summary>
    Public Function PopulateClassHierarchyForFile(ByVal parentNode As TelescopeTreeNode, _
                                                  ByVal filePath As String, _
                                                  ByVal hasPrimaryKey As Boolean, _
                                                  Optional ByVal nodeTextToSelect As String = Nothing, _
                                                  Optional ByVal nodeTypeToSelect As NodeTypes = NodeTypes.Invalid) As Boolean
        ' Classes("") returns the parsed classes as an ArrayList; if the list is empty, the loop
        ' adds nothing.
        Dim parsedFile As CodeParser = CodeManager.GetParsedFile(filePath, True)
        Dim classes As ArrayList = parsedFile.Classes("")
        Dim classInfo As CodeParser.ClassInfo

        Dim node As TelescopeTreeNode = Nothing
        For Each classInfo In classes
            ' Within each parent type, a class that is neither the group's own kind nor a Record
            ' falls through to the SqlTable variant of the node type.
            If parentNode.Type = NodeTypes.DATable Then
                If classInfo.Type = NodeTypes.Table Then
                    If hasPrimaryKey Then
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DATableClassWithPK, filePath, Nothing)
                    Else
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DATableClassWithoutPK, filePath, Nothing)
                    End If
                ElseIf classInfo.Type = NodeTypes.Record Then
                    If hasPrimaryKey Then
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DARecordClassWithPK, filePath, Nothing)
                    Else
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DARecordClassWithoutPK, filePath, Nothing)
                    End If
                Else
                    If hasPrimaryKey Then
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DASqlTableClassWithPK, filePath, Nothing)
                    Else
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DASqlTableClassWithoutPK, filePath, Nothing)
                    End If
                End If
            ElseIf parentNode.Type = NodeTypes.Views Then
                If classInfo.Type = NodeTypes.View Then
                    If hasPrimaryKey Then
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DAViewTableClassWithPK, filePath, Nothing)
                    Else
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DAViewTableClassWithoutPK, filePath, Nothing)
                    End If
                ElseIf classInfo.Type = NodeTypes.Record Then
                    If hasPrimaryKey Then
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DAViewRecordClassWithPK, filePath, Nothing)
                    Else
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DAViewRecordClassWithoutPK, filePath, Nothing)
                    End If
                Else
                    If hasPrimaryKey Then
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DAViewSqlTableClassWithPK, filePath, Nothing)
                    Else
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DAViewSqlTableClassWithoutPK, filePath, Nothing)
                    End If
                End If
            Else
                If classInfo.Type = NodeTypes.Query Then
                    If hasPrimaryKey Then
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DAQueryTableClassWithPK, filePath, Nothing)
                    Else
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DAQueryTableClassWithoutPK, filePath, Nothing)
                    End If
                ElseIf classInfo.Type = NodeTypes.Record Then
                    If hasPrimaryKey Then
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DAQueryRecordClassWithPK, filePath, Nothing)
                    Else
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DAQueryRecordClassWithoutPK, filePath, Nothing)
                    End If
                Else
                    If hasPrimaryKey Then
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DAQuerySqlTableClassWithPK, filePath, Nothing)
                    Else
                        node = New TelescopeTreeNode(classInfo.Name, NodeTypes.DAQuerySqlTableClassWithoutPK, filePath, Nothing)
                    End If
                End If
            End If
            node.Text = node.Text
            node.ImageIndex = NodeTreeBase.IconIndices.classesIcon
            node.SelectedImageIndex = NodeTreeBase.IconIndices.classesIcon
            'don't show _SerializationHelper classes
            If Not StringUtils.InvariantUCase(classInfo.Name).EndsWith(StringUtils.InvariantUCase("_SerializationHelper")) Then
                ' Because of the suffix test above, which ignores case, helper classes are never
                ' added, so their nodes never join a TreeView.
                parentNode.Nodes.Add(node)
                ' Settings.TableName is set to the parent's value, which is the table name, each
                ' time just before FillFunctions is called for an added class node.
                Settings.TableName = parentNode.Value
                SharedLenses.Control.FillFunctions(node)
            End If
            ' Selection runs only for nodes that were actually added, since a skipped helper class
            ' has no TreeView. AndAlso binds tighter than OrElse, so a node matches when its text
            ' equals nodeTextToSelect ignoring case, or when its type equals nodeTypeToSelect.
            ' IsNothing on the enum parameter is always False, so the type test rests on equality
            ' alone, and the default Invalid is not among the types assigned above.
            If Not IsNothing(node.TreeView) AndAlso (Not IsNothing(nodeTextToSelect) AndAlso StringUtils.InvariantUCase(nodeTextToSelect).Equals(StringUtils.InvariantUCase(node.Text)) OrElse _
                (Not IsNothing(nodeTypeToSelect) AndAlso node.Type = nodeTypeToSelect)) Then
                ' A match becomes the selection both in the TreeView and in Settings. The class
                ' node, its table node and the grouping node above that are all expanded.
                node.TreeView.SelectedNode = node
                Settings.SetTreeSelection(node)
                node.Expand()
                parentNode.Expand()
                parentNode.Parent.Expand()
            Else
                ' Classes that do not match are left collapsed.
                node.Collapse()
            End If
        Next
    End Function

    ''' <summary>
    ''' Finds the generated files for the table named by parentNode.Value and passes each existing
    ''' one to PopulateClassHierarchyForFile. The parent's Type should be DATable, Views or Queries,
    ''' because that call chooses node types from it. Returns True only when the data access file
    ''' exists; a missing file is treated as an unlinked table, and that file contributes no class
    ''' children.
    ''' </summary>
    Public Function PopulateClassHierarchy(ByVal parentNode As TelescopeTreeNode, Optional ByVal nodeTextToSelect As String = Nothing, Optional ByVal nodeTypeToSelect As NodeTypes = NodeTypes.Invalid) As Boolean
        Dim parentName As String = parentNode.Value
        Dim tableAccessDirectory As String
        Dim bussLayerDirectory As String

        Dim primaryParseKey As String = parentNode.Value
        ' hasPrimaryKey is looked up once per table and applies to every class found in all of
        ' that table's files.
        Dim hasPrimaryKey As Boolean = ApplicationFunctions.HasPrimaryKey(parentName)
        Dim pageName As String = parentNode.Value
        Dim projectExtension As String = ""
        Dim businessLayerFileName As String = ""
        Dim recordFileName As String = ""
        ' File names depend on the code language, and the business-layer and record file names are
        ' set only on framework 1.1. For any other language every name stays empty and each path
        ' ends in a backslash. File.Exists returns False for such a path, so nothing is parsed and
        ' the result is False.
        Select Case DesignerApplicationSettings.Current.CodeLanguage
            Case CodeLanguage.CSharp 'Meaning C#
                projectExtension = NamingPolicy.GetTableSqlAccessClassFileName(parentName, CodeLanguage.CSharp)
                If ApplicationFunctions.IsFrameWork11() Then
                    businessLayerFileName = NamingPolicy.GetTableAccessClassFileName(parentName, CodeLanguage.CSharp)
                    recordFileName = NamingPolicy.GetRecordClassFileName(parentName, CodeLanguage.CSharp)
                End If
            Case CodeLanguage.VB ' VBNet Project
                projectExtension = NamingPolicy.GetTableSqlAccessClassFileName(parentName, CodeLanguage.VB)
                If ApplicationFunctions.IsFrameWork11() Then
                    businessLayerFileName = NamingPolicy.GetTableAccessClassFileName(parentName, CodeLanguage.VB)
                    recordFileName = NamingPolicy.GetRecordClassFileName(parentName, CodeLanguage.VB)
                End If
        End Select

        tableAccessDirectory = ApplicationFunctions.GetDataAccessPath()
        bussLayerDirectory = ApplicationFunctions.GetBussinessLayerPath()
        ' For example, for a table named Orders the data access file path is the data access
        ' directory, a backslash, and the file name NamingPolicy gives for Orders in the current
        ' language.
        Dim dataAccessPath As String = tableAccessDirectory & "\" & projectExtension
        Dim businessLayerPath As String = bussLayerDirectory & "\" & businessLayerFileName
        Dim recordClassPath As String = bussLayerDirectory & "\" & recordFileName
        ' This order shapes the tree: business-layer classes are added first, then record classes,
        ' then the data access classes, all under the same parent.
        If ApplicationFunctions.IsFrameWork11() Then
            If File.Exists(businessLayerPath) Then
                PopulateClassHierarchyForFile(parentNode, businessLayerPath, hasPrimaryKey, nodeTextToSelect, nodeTypeToSelect)
            End If
            If File.Exists(recordClassPath) Then
                PopulateClassHierarchyForFile(parentNode, recordClassPath, hasPrimaryKey, nodeTextToSelect, nodeTypeToSelect)
            End If
        End If
        If File.Exists(dataAccessPath) Then
            'try to parse it if it exists, otherwise it means we have an UnLinked table
            PopulateClassHierarchyForFile(parentNode, dataAccessPath, hasPrimaryKey, nodeTextToSelect, nodeTypeToSelect)
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region " Population control "

    ''' <summary>
    ''' Rebuilds the tree for the current magnification depth, then makes sure something is
    ''' selected. Depth 1 clears and repopulates the tree. Depth 0 and any other depth leave the
    ''' tree as it is, and the result stays False. The Finally block is empty, so an exception
    ''' during population propagates past the selection step below.
    ''' </summary>
    Public Overrides Function PopulateTree(ByVal tree As TreeView, Optional ByVal nodeTextToSelect As String = Nothing, Optional ByVal nodeTypeToSelect As NodeTypes = NodeTypes.Invalid) As Boolean
        Dim returnValue As Boolean = False
        Try
            Select Case Me.Settings.MagnificationDepth
                Case 0
                Case 1
                    tree.Nodes.Clear()
                    returnValue = Me.PopulateTablesAndViewsTree(tree, nodeTextToSelect, nodeTypeToSelect)
            End Select
        Finally

        End Try

        ' Selection is restored only when Settings reports no tree selection; a class match during
        ' population has already called SetTreeSelection before this point.
        If Settings.IsTreeSelected = False Then
            Dim previouslySelectedNode As TelescopeTreeNode = Settings.GetPreviouslySelectedNodeAtThisLevel(Settings.MagnificationDepth)
            ' The previously selected node at this depth is reused only when it has no direct
            ' children. Otherwise, or when there is no such node, the first leaf node is selected
            ' instead.
            If (Not IsNothing(previouslySelectedNode) AndAlso previouslySelectedNode.GetNodeCount(False) <= 0) Then
                'see if the node appears in the view properly given the view setting
                'if it is not selected then select first child recursively off
                'topnode of tree
                If IsNodePresentInTree(tree, previouslySelectedNode) Then
                    ' Presence was checked by caption only, so another node with the same text
                    ' counts as present. That text is also what SelectThisNode searches for,
                    ' starting from the tree's top node.
                    Lense.SelectThisNode(tree.TopNode, previouslySelectedNode.Text, "", NodeTypes.Invalid)
                    Settings.SetTreeSelection(previouslySelectedNode)
                Else
                    SelectFirstLeafNodeByVal(tree)
                End If
            Else
                SelectFirstLeafNodeByVal(tree)
            End If
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' Searches from tree.TopNode for a node whose text equals the given node's text; the node
    ''' object itself is never compared.
    ''' </summary>
    Private Function IsNodePresentInTree(ByVal tree As TreeView, ByVal node As TelescopeTreeNode) As Boolean
        Dim foundNode As TelescopeTreeNode = Lense.FindNodeByText(tree.TopNode, node.Text)
        If IsNothing(foundNode) Then
            Return False
        End If
        Return True
    End Function

#End Region

#Region " Documentation "

    ''' <summary>
    ''' The description pane gets the stub description; nothing specific to this lens is rendered.
    ''' </summary>
    Public Overrides Sub ShowDescription(ByVal browser As AxSHDocVw.AxWebBrowser)
        StubShowDescription(browser)
    End Sub

#End Region

End Class
End Namespace
