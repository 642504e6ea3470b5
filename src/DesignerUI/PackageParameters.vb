' Hosts a Windows Forms control with a tree of database connections and a tree of panel types
' whose check boxes pick what to build. The properties cache splitter positions and selection
' settings. Static helpers look up or create tree nodes by case-insensitive text. Expanding a
' connection node verifies the connection and rebuilds its children, restoring them if loading
' fails. Checking a panel-type node pushes the new state down its subtree, then raises
' TopicChanged. Nested helpers keep a list of unique server and database pairs and turn it into
' connection objects.
Imports GalvaVik.Designer
Imports BaseClasses.Utils

Namespace DesignerUI
#Region "TableSelectionPanel2"
	Partial Friend Class TableSelectionPanel2
		Inherits System.Windows.Forms.UserControl

#Region " General - Private and Friend Vars "
		''' <summary>
		''' Group captions for the tree nodes; the check handlers below compare node names against
		''' the literal "Disabled", which equals DisabledNodeName.
		''' </summary>
		Friend Const TablesGroup As String = "Tables"
		Friend Const ViewsGroup As String = "Views"
		Friend Const CustomQueriesGroup As String = "Custom Queries"
		Friend Const DataDisplayGroup As String = "Data Display"
		Friend Const DataEntryGroup As String = "Data Entry"
		Friend Const ReportingGroup As String = "Reporting"
		Friend Const EnabledNodeName As String = "Enabled"
		Friend Const DisabledNodeName As String = "Disabled"
		''' <summary>
		''' Key names for the wizard's server and database values.
		''' </summary>
		Friend Const AppWizardServerKey As String = "APP_WIZARD_SERVER"
		Friend Const AppWizardDatabaseKey As String = "APP_WIZARD_DATABASE"

		''' <summary>
		''' Guards against re-entrant or premature event handling; while SuppressEvents is True, the
		''' expand and check handlers return without acting.
		''' </summary>
		Friend IsTreeLoaded As Boolean
		Friend IsSaving As Boolean
		Friend SuppressEvents As Boolean
		Friend RootNode As TreeNode
		Friend NodeIndex As Integer
		Friend DesignerItems As ButtonActionCatalog()
		Friend SelectedItems As ButtonActionCatalog()
		Friend DesignerPage As AppWizard
		Friend TableList As ArrayList
		Friend ViewList As ArrayList
		Friend ChangeCount As Integer
		Friend IsPanelMode As Boolean
		Friend IsLocked As Boolean
		''' <summary>
		''' Backing store for ListOfAvailableDatabases.
		''' </summary>
		Friend ConnectionArray As Global.BaseClasses.Configuration.DatabaseConnection()
		''' <summary>
		''' Written only through the write-only NumberOfAvailableDatabases property.
		''' </summary>
		Friend ExpectedNodeCount As Integer
		''' <summary>
		''' Server and database pairs chosen in the control, kept free of duplicates by
		''' ConnectionPairList.Add.
		''' </summary>
		Private ConnectionPairs As ConnectionPairList
		''' <summary>
		''' Zero means the user has not moved this splitter yet, so the matching property falls back
		''' to saved settings or a default.
		''' </summary>
		Friend LeftSplitterCache As Integer
		Friend RightSplitterCache As Integer
		Friend SchemaInfo As GalvaVik.Designer.Schema.ApplicationDataCache
		Friend MultiSelectFlag As Boolean
		Friend ShowAllFlag As Boolean
		Friend PanelItemStore As ColumnInfo()
		Friend ChangedFlag As Boolean
		Friend CurrentEditMode As AppWizard.EditMode
		Friend IsDesignTime As Boolean

		Friend Property EditMode() As AppWizard.EditMode
			Get
				Return CurrentEditMode
			End Get
			Set(ByVal Value As AppWizard.EditMode)
				CurrentEditMode = Value
			End Set
		End Property

#Region " Events "
		Friend Event TopicChanged As SelectionChangedHandler
#End Region

#End Region

#Region " Splitter bar related code for move resize "
		''' <summary>
		''' The local cache wins, then a positive saved setting, then 230. For example, with cache 0
		''' and setting 0 it returns 230; with setting 300 it returns 300; after assigning 250 it
		''' returns 250. Assigning 0 clears the cache, so the fallback applies again.
		''' </summary>
		Friend Property SplitterDistance1() As Integer
			Get
				If LeftSplitterCache = 0 Then
					If DesignerSettings.Current.SplitterDistance1 > 0 Then
						Return DesignerSettings.Current.SplitterDistance1
					Else
						Return 230
					End If
				Else
					Return LeftSplitterCache
				End If
			End Get
			Set(ByVal Value As Integer)
				LeftSplitterCache = Value
				' Also saved in the shared settings, so the position outlasts this control
				' instance.
				DesignerSettings.Current.SplitterDistance1 = Value
			End Set
		End Property

		''' <summary>
		''' Same fallback order as SplitterDistance1, with a default of 738 when neither the cache
		''' nor a positive saved setting is present.
		''' </summary>
		Friend Property SplitterDistance2() As Integer
			Get
				If RightSplitterCache = 0 Then
					If DesignerSettings.Current.SplitterDistance2 > 0 Then
						Return DesignerSettings.Current.SplitterDistance2
					Else
						Return 738
					End If
				Else
					Return RightSplitterCache
				End If
			End Get
			Set(ByVal Value As Integer)
				RightSplitterCache = Value
				DesignerSettings.Current.SplitterDistance2 = Value
			End Set
		End Property

#End Region

		Private Property ListOfAvailableDatabases() As Global.BaseClasses.Configuration.DatabaseConnection()
			Get
				Return ConnectionArray
			End Get
			Set(ByVal Value As Global.BaseClasses.Configuration.DatabaseConnection())
				ConnectionArray = Value
			End Set
		End Property

		''' <summary>
		''' Only writes ExpectedNodeCount; there is no getter, so readers use the field directly.
		''' </summary>
		Private WriteOnly Property NumberOfAvailableDatabases() As Integer
			Set(ByVal Value As Integer)
				ExpectedNodeCount = Value
			End Set
		End Property

		Private Property SchemaCache() As GalvaVik.Designer.Schema.ApplicationDataCache
			Get
				Return SchemaInfo
			End Get
			Set(ByVal Value As GalvaVik.Designer.Schema.ApplicationDataCache)
				SchemaInfo = Value
			End Set
		End Property

		Friend Property MultiSelect() As Boolean
			Get
				Return MultiSelectFlag
			End Get
			Set(ByVal Value As Boolean)
				MultiSelectFlag = Value
			End Set
		End Property

		Friend Property ShowAll() As Boolean
			Get
				Return ShowAllFlag
			End Get
			Set(ByVal Value As Boolean)
				ShowAllFlag = Value
			End Set
		End Property

		Friend Property PanelItems() As ColumnInfo()
			Get
				Return PanelItemStore
			End Get
			Set(ByVal Value As ColumnInfo())
				PanelItemStore = Value
			End Set
		End Property

		''' <summary>
		''' Getter and setter simply pass ChangedFlag through; nothing here sets it on its own.
		''' </summary>
		Friend Property dirty() As Boolean
			Get
				Return ChangedFlag
			End Get
			Set(ByVal Value As Boolean)
				ChangedFlag = Value
			End Set
		End Property

        ''' <summary>
        ''' Uncheck a tree node and all its children
        ''' </summary>
        ''' <param name="changedTopic"></param>
        ''' <remarks></remarks>
        Private Sub TreeViewNode_ClearChecked(ByVal changedTopic As TreeNode)
            If Not changedTopic Is Nothing Then
                changedTopic.Checked = False

                ' A node without children stops here, after unchecking itself.
                If Not changedTopic.Nodes Is Nothing Then
                    If changedTopic.Nodes.Count = 0 Then
                        Exit Sub
                    End If

                    ' The expanded state is captured before recursing, so a node that was
                    ' collapsed is collapsed again after its children are unchecked.
                    Dim ExpFlag As Boolean = changedTopic.IsExpanded
                    Dim cNode As TreeNode
                    For Each cNode In changedTopic.Nodes
                        TreeViewNode_ClearChecked(cNode)
                    Next
                    If ExpFlag = False Then
                        changedTopic.Collapse()
                    End If

                End If
            End If
        End Sub

        ''' <summary>
        ''' Uncheck all nodes in this treeview
        ''' </summary>
        ''' <param name="valueToBeSet"></param>
        ''' <remarks></remarks>
        Private Sub TreeView_ClearChecked(ByVal valueToBeSet As TreeView)
            If Not valueToBeSet Is Nothing Then
                If valueToBeSet.Nodes.Count = 0 Then
                    Exit Sub
                End If

                Dim cNode As TreeNode
                ' Only top-level nodes are walked here; each call to TreeViewNode_ClearChecked
                ' reaches that node's whole subtree.
                For Each cNode In valueToBeSet.Nodes
                    TreeViewNode_ClearChecked(cNode)
                Next

            End If
        End Sub

        ''' <summary>
        ''' Get the number of checked leaf nodes under a node
        ''' </summary>
        ''' <param name="checkNode"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function AreApanelsChecked(ByVal checkNode As TreeNode) As Integer
            Dim numberOfPPChecked As Integer = 0
            ' Only checked leaves count, and only when their Tag is set and is not a
            ' DatabaseConnection, so connection nodes and untagged leaves are skipped. For
            ' example, a checked parent with three checked tagged leaves returns 3; the parent
            ' itself adds nothing. checkNode must not be Nothing.
            If checkNode.Checked And checkNode.Nodes.Count = 0 Then
                If checkNode.Tag IsNot Nothing AndAlso Not TypeOf checkNode.Tag Is Global.BaseClasses.Configuration.DatabaseConnection Then
                    numberOfPPChecked += 1
                End If
            End If

            For Each sn As TreeNode In checkNode.Nodes
                numberOfPPChecked += AreApanelsChecked(sn)
            Next

            Return numberOfPPChecked
        End Function

        ''' <summary>
        ''' Get or create a tree node
        ''' </summary>
        ''' <param name="fromWhere"></param>
        ''' <param name="newNodeText"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Shared Function FindOrAddNode(ByRef fromWhere As TreeNodeCollection, ByVal newNodeText As String) As TreeNode
            ' Returns an existing node with the same text, ignoring case; otherwise appends a new
            ' node at the end of the collection.
            Dim returnValue As TreeNode = FindNode(fromWhere, newNodeText)
            If IsNothing(returnValue) Then
                returnValue = New TreeNode(newNodeText)
                fromWhere.Add(returnValue)
            End If
            Return returnValue
        End Function

        ''' <summary>
        ''' Search a list of databases for a specific database
        ''' </summary>
        ''' <param name="dbList"></param>
        ''' <param name="db"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function IsDBinList(ByVal dbList As List(Of Global.BaseClasses.Configuration.DatabaseConnection), ByVal db As Global.BaseClasses.Configuration.DatabaseConnection) As Boolean
            If dbList Is Nothing OrElse dbList.Count = 0 Then
                Return False
            End If

            For Each item As Global.BaseClasses.Configuration.DatabaseConnection In dbList
                ' Server display name and database name must both match after invariant
                ' upper-casing.
                If (StringUtils.InvariantUCase(item.DatabaseServerDisplayName) = StringUtils.InvariantUCase(db.DatabaseServerDisplayName)) And (StringUtils.InvariantUCase(item.DatabaseName) = StringUtils.InvariantUCase(db.DatabaseName)) Then
                    Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' Get a tree node
        ''' </summary>
        ''' <param name="nodeCollection"></param>
        ''' <param name="TNtext"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Shared Function FindNode(ByRef nodeCollection As TreeNodeCollection, ByVal TNtext As String) As TreeNode
            Dim iNode As TreeNode
            ' Comparison upper-cases both sides with the invariant culture, so "Orders" matches
            ' "ORDERS". The first match in collection order is returned, and Nothing if none
            ' match.
            For Each iNode In nodeCollection
                If StringUtils.InvariantUCase(iNode.Text) = StringUtils.InvariantUCase(TNtext) Then
                    Return iNode
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Get or insert a node into a treeview
        ''' </summary>
        ''' <param name="nodeCollection"></param>
        ''' <param name="index"></param>
        ''' <param name="TNtext"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Shared Function FindOrInsertNode(ByRef nodeCollection As TreeNodeCollection, ByVal index As Integer, ByVal TNtext As String) As TreeNode
            ' Same lookup as FindOrAddNode, but a new node goes at index, which must lie between 0
            ' and the collection's Count.
            Dim iNode As TreeNode = FindNode(nodeCollection, TNtext)
            If IsNothing(iNode) Then
                iNode = New TreeNode(TNtext)
                nodeCollection.Insert(index, iNode)
            End If
            Return iNode
        End Function

        ''' <summary>
        ''' Before expanding a database node, load its contents
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub TVNode_BeforeExpand_LoadDatabase(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles tvAvailableTables.BeforeExpand
            If SuppressEvents Then Return

            ' Root nodes never load; only nodes one level down are considered.
            If e.Node.Parent Is Nothing Then Return

            ' Runs only for a direct child of a root node that holds a DatabaseConnection and
            ' whose first child has no children of its own, which marks it as not yet loaded. The
            ' node must have at least one child, because Nodes(0) is read unconditionally.
            If e.Node.Parent.Parent Is Nothing AndAlso TypeOf e.Node.Tag Is Global.BaseClasses.Configuration.DatabaseConnection AndAlso e.Node.Nodes(0).Nodes.Count = 0 Then
                Me.Cursor = Cursors.WaitCursor
                Dim db As Global.BaseClasses.Configuration.DatabaseConnection = CType(e.Node.Tag, Global.BaseClasses.Configuration.DatabaseConnection)
                Dim errorMessage As String = ""
                ' If the connection fails, the expansion is cancelled and the node keeps its
                ' existing children. The cursor is reset here because the reset at the end of this block is
                ' skipped.
                If Not SchemaLookup.VerifyConnection(db, errorMessage, False) Then
                    e.Cancel = True
                    Me.Cursor = Cursors.Default
                    Return
                End If
                ' Current children are saved before clearing, so a failed load can put them back
                ' unchanged and cancel the expansion.
                Dim oldNodes(e.Node.Nodes.Count - 1) As TreeNode
                e.Node.Nodes.CopyTo(oldNodes, 0)
                e.Node.Nodes.Clear()
                If Not LoadDatabaseNode(e.Node, db, LoadLevel.Server) Then
                    e.Node.Nodes.Clear()
                    e.Node.Nodes.AddRange(oldNodes)
                    e.Cancel = True
                End If
                Me.Cursor = Cursors.Default
            End If
        End Sub

        ''' <summary>
        ''' Recursive function to check/uncheck all nodes
        ''' </summary>
        ''' <param name="tp"></param>
        ''' <param name="checkValue"></param>
        ''' <remarks></remarks>
        Private Sub TreeView_SetCheckedRecursive(ByVal tp As TreeNode, ByVal checkValue As Boolean)
            ' A node named "Disabled" is skipped together with its whole subtree.
            If tp.Name = "Disabled" Then
                Exit Sub
            End If

            ' Checked is assigned only when it differs from the target value.
            If tp.Checked <> checkValue Then
                tp.Checked = checkValue
            End If

            For Each di As TreeNode In tp.Nodes
                TreeView_SetCheckedRecursive(di, checkValue)
            Next
        End Sub

        ''' <summary>
        ''' AfterCheck for trPanelTypes treeview
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub PPTree_AfterCheck_RaiseTopicChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trPanelTypes.AfterCheck
            ' TopicChanged is raised before UpdateSelectionState runs; during programmatic changes
            ' with SuppressEvents set, neither happens.
            If Not SuppressEvents Then
                RaiseEvent TopicChanged()
                UpdateSelectionState()
            End If
        End Sub

        ''' <summary>
        ''' BeforeCheck for trPanelTypes treeview
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub PPTree_BeforeCheck_HandleRecursion(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trPanelTypes.BeforeCheck
            If SuppressEvents Then Return

            ' Nodes named "Disabled" cannot be checked or unchecked by the user.
            If e.Node.Name = "Disabled" Then
                e.Cancel = True
                Exit Sub
            End If

            Try
                ' BeforeCheck fires before the toggle, so the new state is the opposite of the
                ' current one. For example, an unchecked node pushes True down to all its
                ' descendants, skipping "Disabled" subtrees.
                Dim CheckValue As Boolean = Not e.Node.Checked
                Dim ChildNode As TreeNode
                For Each ChildNode In e.Node.Nodes
                    TreeView_SetCheckedRecursive(ChildNode, CheckValue)
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Helper class for a server and database pair
        ''' </summary>
		''' <remarks></remarks>
		Private Class ConnectionPair
			''' <summary>
			''' Pairs are compared by exact string equality of both fields in Matches.
			''' </summary>
			Friend DatabaseNameField As String
			Friend ServerNameField As String

            ''' <summary>
            ''' The database name comes first and the server name second, which is the reverse of
            ''' how the pair is usually spoken; Add(dbName, svName) uses the same order.
            ''' </summary>
            Friend Sub New(ByVal dbName As String, ByVal svName As String)
                DatabaseNameField = dbName
                ServerNameField = svName
            End Sub

            Friend Function Matches(ByVal mp As ConnectionPair) As Boolean
                If (ServerNameField = mp.ServerNameField) And (DatabaseNameField = mp.DatabaseNameField) Then
                    Return True
                Else
                    Return False
                End If
            End Function

            Friend Function CopyFrom(ByVal mp As ConnectionPair) As ConnectionPair
                Me.DatabaseNameField = mp.DatabaseNameField
                Me.ServerNameField = mp.ServerNameField

                Return Nothing
            End Function

			Friend ReadOnly Property ServerName() As String
				Get
					Return ServerNameField
				End Get
			End Property

			Friend ReadOnly Property DatabaseName() As String
				Get
					Return DatabaseNameField
				End Get
			End Property

		End Class

#Region "Collection of server and database pairs"
        ''' <summary>
        ''' Helper class for a collection of server and database pairs
        ''' </summary>
		''' <remarks></remarks>
		Private Class ConnectionPairList
			''' <summary>
			''' Add and Remove create the list lazily if it is Nothing.
			''' </summary>
			Private databases As List(Of ConnectionPair)

			Friend Sub New()
				databases = New List(Of ConnectionPair)
			End Sub

			Friend Sub New(ByVal pair As ConnectionPair)
				databases = New List(Of ConnectionPair)
				databases.Add(pair)
			End Sub

			Friend Sub Add(ByVal newdbRecord As ConnectionPair)
				If databases Is Nothing Then
					databases = New List(Of ConnectionPair)
				End If
				' Duplicates, as judged by ConnectionPair.Matches, are silently ignored, so each
				' server and database pair appears at most once.
				If Not Contains(newdbRecord) Then
					databases.Add(newdbRecord)
				End If
			End Sub

			Friend Sub Add(ByVal dbName As String, ByVal svName As String)
				Dim newRecord As New ConnectionPair(dbName, svName)
				If databases Is Nothing Then
					databases = New List(Of ConnectionPair)
				End If
				If Not Contains(newRecord) Then
					databases.Add(newRecord)
				End If
			End Sub

			Friend Sub Remove(ByVal newdbRecord As ConnectionPair)
				If Not databases Is Nothing Then
					If databases.Count = 0 Then
						Exit Sub
					End If

					' Only the first matching entry is removed; since Add rejects duplicates, that
					' is the only one.
					Dim foundAt As Integer = -1
					For loc As Integer = 0 To databases.Count - 1
						If databases(loc).Matches(newdbRecord) Then
							foundAt = loc
							Exit For
						End If
                    Next

                    If foundAt > -1 Then
                        databases.RemoveAt(foundAt)
                    End If
                End If
            End Sub

            Friend Sub Remove(ByVal dbName As String, ByVal svName As String)
				If Not databases Is Nothing Then
					If databases.Count = 0 Then
						Exit Sub
					End If

					' A temporary pair is built only so Matches can be reused for the search.
					Dim tempTZ As ConnectionPair = New ConnectionPair(dbName, svName)
					Dim foundAt As Integer = -1
					For loc As Integer = 0 To databases.Count - 1
                        If databases.Item(loc).Matches(tempTZ) Then
                            foundAt = loc
                            Exit For
                        End If
                    Next
                    If foundAt > -1 Then
                        databases.RemoveAt(foundAt)
                    End If
                End If
            End Sub

            Friend Function Contains(ByVal newdbRecord As ConnectionPair) As Boolean
                For Each iDB As ConnectionPair In databases
                    If iDB.Matches(newdbRecord) Then
                        Return True
                    End If
                Next
                Return False
            End Function

            Friend Sub Clear()
                databases.Clear()
            End Sub

			Friend Function BuildConnections(ByVal currentArray As Global.BaseClasses.Configuration.DatabaseConnection()) As Global.BaseClasses.Configuration.DatabaseConnection()
				Dim rval As New List(Of Global.BaseClasses.Configuration.DatabaseConnection)
				' Each stored pair is matched against every connection by server display name,
				' ignoring case, and each match yields a new connection built from that entry with
				' the pair's database name. For example, pairs (Sales, SRV1) and (HR, SRV1)
				' against one SRV1 connection give two results, in pair order. Pairs whose server
				' has no connection produce nothing.
				For Each dbrecord As ConnectionPair In databases
					For Each dbOB As Global.BaseClasses.Configuration.DatabaseConnection In currentArray
						If StringUtils.InvariantUCase(dbOB.DatabaseServerDisplayName).Equals(StringUtils.InvariantUCase(dbrecord.ServerName)) Then
							Dim o As New Global.BaseClasses.Configuration.DatabaseConnection(dbOB)
							o.DatabaseName = dbrecord.DatabaseName
							rval.Add(o)
						End If
					Next
				Next
				Return rval.ToArray
			End Function
		End Class

		Friend Delegate Sub SelectionChangedHandler()

		''' <summary>
		''' Depth of loading for a tree node; the expand handler requests Server.
		''' </summary>
		Private Enum LoadLevel As Integer
			None = 0
			Server = 1
			Database = 2
			Tables = 3
			Views = 4
		End Enum
#End Region

    End Class

    ''' <summary>
    ''' Event data carrying a single MarkupTreeNode, exposed through the read-only Node property.
    ''' </summary>
    Friend Class NodeEventArgs
        Inherits System.EventArgs

        Friend NodeData As MarkupTreeNode
        Friend Sub New(ByVal btNode As MarkupTreeNode)
            NodeData = btNode
        End Sub

        Friend ReadOnly Property Node() As MarkupTreeNode
            Get
                Return NodeData
            End Get
        End Property
    End Class
#End Region


End Namespace
