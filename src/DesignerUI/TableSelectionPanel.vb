Option Explicit On

#Region "Imports statements"
Imports GalvaVik.CSharpUtilities.CustomControls
Imports BaseClasses.Configuration
Imports BaseClasses.Utils
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Schema
#End Region

Namespace DesignerUI
	Partial Friend Class TableSelectionPanel

		Friend Event TableAdded As ActionHandler

		Friend Const TablesNodeText As String = "Tables"
		Friend Const ViewsNodeText As String = "Views"
		Friend Const CustomQueriesNodeText As String = "Custom Queries"
		Friend Const ServerNodeKey As String = "APP_WIZARD_SERVER"
		Friend Const DatabaseNodeKey As String = "APP_WIZARD_DATABASE"

		Friend Sub New()
			MyBase.New()

			'This call is required by the Windows Form Designer.
			InitializeComponent()

			'Add any initialization after the InitializeComponent() call

		End Sub


#Region " Common Protected Interface"

		Friend _isInitializing As Boolean
		Friend _isRefreshing As Boolean
		Friend _isLoading As Boolean
		Friend _rootNode As TreeNode

		Private _databases() As DatabaseConnection
		Private _project As ApplicationDataCache

		Friend _isDirty As Boolean
		Friend _isLoaded As Boolean
		Friend _isBusy As Boolean
		Friend _editMode As AppWizard.EditMode

		Friend _suppressRefresh As Boolean

		Private Property Databases() As DatabaseConnection()
			Get
				Return _databases
			End Get
			Set(ByVal value As DatabaseConnection())
				_databases = value
			End Set
		End Property

		Private Property Project() As ApplicationDataCache
			Get
				Return _project
			End Get
			Set(ByVal value As ApplicationDataCache)
				_project = value
			End Set
		End Property

		Friend Property IsDirty() As Boolean
			Get
				Return _isDirty
			End Get
			Set(ByVal value As Boolean)
				_isDirty = value
			End Set
		End Property

		Friend Property IsLoaded() As Boolean
			Get
				Return _isLoaded
			End Get
			Set(ByVal value As Boolean)
				_isLoaded = value
			End Set
		End Property

		Friend Property IsBusy() As Boolean
			Get
				Return _isBusy
			End Get
			Set(ByVal value As Boolean)
				_isBusy = value
			End Set
		End Property

		Friend Property EditMode() As AppWizard.EditMode
			Get
				Return _editMode
			End Get
			Set(ByVal value As AppWizard.EditMode)
				_editMode = value
			End Set
		End Property

#End Region


#Region "GetNode helper functions"

		'Given the tree it returns the node from the database path
		Friend Shared Function GetOrAddNode(ByRef nodes As TreeNodeCollection, ByVal nodeText As String) As TreeNode
			' Matching is by display text, so the first node with that text is reused and no
			' duplicate is added.
			Dim nodeChild As TreeNode
			nodeChild = FindNodeInCollection(nodes, nodeText)
			If Information.IsNothing(nodeChild) Then
				nodeChild = New TreeNode(nodeText)
				nodes.Add(nodeChild)
			End If
			Return nodeChild
		End Function

		Private Sub ShowSystemDatabasesBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowSystemDatabasesBox.CheckedChanged
			Try
				' Report refresh errors to the user instead of letting them escape the event
				' handler.
				RefreshServers()
			Catch ex As Exception
				DesignerUtilities2.ShowMessage(Parent, "Application Wizard", ex.Message)
			End Try
		End Sub

		'Given a multiselect tree view and a database it returns the top level node
		Friend Shared Function FindNodeInTree(ByVal tree As MultiSelectTreeView, ByVal nodeText As String) As TreeNode
			' Only top-level nodes are searched, so a database name must be looked up among a
			' server's child nodes instead.
			Dim nodeParent As TreeNode
			For Each nodeParent In tree.Nodes
				If nodeParent.Text = nodeText Then
					Return nodeParent
				End If
			Next
			Return Nothing
		End Function

		''' <summary>
		''' Errors from the removal are swallowed. Refreshes are suppressed while the tables move
		''' and allowed again afterwards.
		''' </summary>
		Friend Sub ReloadTablesQuietly()
			Try
				_suppressRefresh = True
				RemoveButton_Click(Nothing, Nothing)
			Catch ex As Exception
				Return
			Finally
				_suppressRefresh = False
			End Try
		End Sub

		Friend Shared Function FindNodeInCollection(ByRef nodes As TreeNodeCollection, ByVal nodeText As String) As TreeNode
			Dim nodeParent As TreeNode
			For Each nodeParent In nodes
				If nodeParent.Text = nodeText Then
					Return nodeParent
				End If
			Next
			Return Nothing
		End Function

		''' <summary>
		''' An existing node keeps its place and index is ignored; a new node needs index between 0
		''' and the collection count.
		''' </summary>
		Friend Shared Function GetOrInsertNode(ByRef nodes As TreeNodeCollection, ByVal index As Integer, ByVal nodeText As String) As TreeNode
			Dim nodeChild As TreeNode
			nodeChild = FindNodeInCollection(nodes, nodeText)
			If Information.IsNothing(nodeChild) Then
				nodeChild = New TreeNode(nodeText)
				nodes.Insert(index, nodeChild)
			End If
			Return nodeChild
		End Function

#End Region


#Region "Tree Node traversal and selection"


		Friend Shared Sub SelectNodeWithModifiers(ByRef tree As MultiSelectTreeView, ByRef node As TreeNode, Optional ByVal excludeNode As Boolean = False)
			Dim nodeCollection As TreeNodeCollection
			Dim ctrlKeyDownState As Object, shiftKeyDownState As Object
			'Format the input data
			nodeCollection = node.Nodes
			' Work on a copy so the tree's own list changes only when it is reassigned below.
			Dim selectedNodes As ArrayList = CType(tree.SelectedNodes.Clone(), ArrayList)

			'If neither the control nor the shift key is pressed, unselect all the old nodes.
			' If you do not do this, then the OnAfterSelect event is not even called, 
			' and the backcolor for all the nodes is based on the MultiSelect property.
			ctrlKeyDownState = (System.Windows.Forms.Control.ModifierKeys = Keys.Control)
			shiftKeyDownState = (System.Windows.Forms.Control.ModifierKeys = Keys.Shift)

			tree.SuspendLayout()
			If Not ctrlKeyDownState And Not shiftKeyDownState Then
				selectedNodes.Clear()

				' This call resets the selected nodes collection
				tree.SelectedNodes = New ArrayList
				tree.SelectedNode = Nothing
				' Repaint the cleared state before layout is suspended again for the new
				' selection.
				tree.ResumeLayout(True)
				tree.Update()
				tree.SuspendLayout()
			End If

			' Add the incoming node and all of its children to the list of nodes selected.
			If Not selectedNodes.IndexOf(node) >= 0 Then
				selectedNodes.Add(node)
			End If
			Dim nodeChild As TreeNode
			' Only direct children are added; deeper descendants stay unselected.
			For Each nodeChild In nodeCollection
				If Not selectedNodes.IndexOf(nodeChild) >= 0 Then
					selectedNodes.Add(nodeChild)
				End If
			Next

			' Use the multi-select treeview's method for selecting the array of nodes.
			tree.SelectedNodes = selectedNodes
			If excludeNode Then
				tree.SelectedNodes.Remove(node)
			End If
			tree.ResumeLayout(True)
		End Sub


		Private Sub ServerTree_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ServerTree.KeyDown
			If e.KeyCode = Keys.Insert Then
				' Sender and event arguments are passed as Nothing, so the target handlers must
				' not rely on them.
				ServerTree_DoubleClick(Nothing, Nothing)
				e.Handled = True
			End If
		End Sub

		Private Sub AvailableTablesTree_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AvailableTablesTree.KeyDown
			If e.KeyCode = Keys.Insert Then
				AddButton_Click(Nothing, Nothing)
				e.Handled = True
			End If
		End Sub


		Private Sub SelectedTablesTree_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SelectedTablesTree.KeyDown
			' Marking the key handled stops the tree from acting on Delete itself.
			If e.KeyCode = Keys.Delete Then
				RemoveButton_Click(Nothing, Nothing)
				e.Handled = True
			End If
		End Sub


#End Region

#Region "Support Functions"


		Friend Function IsNodeNameChanged(ByVal node As TreeNode) As Boolean


			' A node without a Tag counts as unchanged; any other Tag must be a ColumnInfo or the
			' cast throws.
			If Not node.Tag Is Nothing Then
				Dim info As GalvaVik.Designer.ColumnInfo = CType(node.Tag, GalvaVik.Designer.ColumnInfo)
				' Case is ignored, so an alias that differs from the description only in case is
				' not a rename.
				If StringUtils.InvariantLCase(info.Description) = StringUtils.InvariantLCase(info.Alias) Then
					Return False
				Else
					Return True
				End If
			Else
				Return False
			End If

		End Function


		Friend Delegate Sub ActionHandler(ByVal sender As Object, ByVal e As CollectionChangeArgs)

#End Region

	End Class
End Namespace
