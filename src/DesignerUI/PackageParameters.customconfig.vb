Imports GalvaVik.Designer

Namespace DesignerUI
	Partial Friend Class TableSelectionPanel2

		''' <summary>
		''' Fills a database node of the available tables with the tables of its database, under a
		''' "Tables" group node; each table node carries its name as Tag. Loading from the server
		''' or database level takes every table; False when the tables cannot be read.
		''' </summary>
		Private Function LoadDatabaseNode(ByVal node As TreeNode, ByVal db As Global.BaseClasses.Configuration.DatabaseConnection, ByVal level As LoadLevel) As Boolean
			If level > LoadLevel.Tables Then Return True
			Dim tables As ArrayList = SchemaLookup.GetTableNames(db)
			If tables Is Nothing Then Return False
			Dim tablesNode As TreeNode = FindOrAddNode(node.Nodes, TablesGroup)
			For Each table As Object In tables
				Dim tableNode As TreeNode = FindOrAddNode(tablesNode.Nodes, table.ToString())
				tableNode.Tag = table.ToString()
				tableNode.Checked = node.Checked
			Next
			Return True
		End Function

		''' <summary>
		''' After a panel type was checked or unchecked: the selection counts as changed, and
		''' Clear is offered only while some panel type is checked.
		''' </summary>
		Private Sub UpdateSelectionState()
			Dim checkedCount As Integer = 0
			For Each topNode As TreeNode In trPanelTypes.Nodes
				checkedCount += AreApanelsChecked(topNode)
			Next
			ChangedFlag = True
			btnClearPanels.Enabled = (checkedCount > 0)
		End Sub

	End Class
End Namespace
