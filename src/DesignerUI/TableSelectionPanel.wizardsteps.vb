Imports GalvaVik.CSharpUtilities.CustomControls
Imports BaseClasses.Configuration

Namespace DesignerUI
	Partial Friend Class TableSelectionPanel

		''' <summary>
		''' Lists the panel's database servers, each with its databases (system databases only
		''' while ShowSystemDatabasesBox is checked); every database node carries its connection.
		''' </summary>
		Private Sub RefreshServers()
			ServerTree.BeginUpdate()
			Try
				ServerTree.Nodes.Clear()
				If Databases Is Nothing Then Return
				For Each connection As DatabaseConnection In Databases
					Dim serverNode As TreeNode = GetOrAddNode(ServerTree.Nodes, connection.DatabaseServerDisplayName)
					For Each database As DatabaseConnection In Designer.BuilderUtils.GetAllDatabases(connection, ShowSystemDatabasesBox.Checked)
						GetOrAddNode(serverNode.Nodes, database.DatabaseName).Tag = database
					Next
					serverNode.Expand()
				Next
			Finally
				ServerTree.EndUpdate()
			End Try
		End Sub

		''' <summary>Moves the selected available tables to the selected list and raises TableAdded.</summary>
		Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
			MoveSelected(AvailableTablesTree, SelectedTablesTree, CollectionChangeArgs.ChangeAction.Add)
		End Sub

		''' <summary>Moves the selected tables back to the available list and raises TableAdded.</summary>
		Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
			MoveSelected(SelectedTablesTree, AvailableTablesTree, CollectionChangeArgs.ChangeAction.Remove)
		End Sub

		''' <summary>A double-click on a database takes every available table at once.</summary>
		Private Sub ServerTree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim every As New ArrayList()
			For Each group As TreeNode In AvailableTablesTree.Nodes
				every.Add(group)
				every.AddRange(group.Nodes)
			Next
			If every.Count = 0 Then Return
			AvailableTablesTree.SelectedNodes = every
			AddButton_Click(Nothing, Nothing)
		End Sub

		''' <summary>
		''' Moves the selected tables (nodes under a group) of one tree to the same group of the
		''' other, and tells TableAdded listeners which tables moved and how.
		''' </summary>
		Private Sub MoveSelected(ByVal source As MultiSelectTreeView, ByVal target As MultiSelectTreeView, ByVal action As CollectionChangeArgs.ChangeAction)
			Dim args As New CollectionChangeArgs()
			args.Action = action
			Dim moved As New ArrayList()
			For Each group As TreeNode In source.Nodes
				For Each node As TreeNode In group.Nodes
					If source.SelectedNodes.Contains(node) OrElse node Is source.SelectedNode Then moved.Add(node)
				Next
			Next
			If moved.Count = 0 Then Return
			source.SelectedNodes = New ArrayList()
			target.SelectedNodes = New ArrayList()
			For Each node As TreeNode In moved
				Dim groupNode As TreeNode = GetOrAddNode(target.Nodes, node.Parent.Text)
				node.Remove()
				groupNode.Nodes.Add(node)
				groupNode.Expand()
				args.ChangedItems.Add(node.Tag)
			Next
			IsDirty = True
			RaiseEvent TableAdded(Me, args)
		End Sub

	End Class
End Namespace
