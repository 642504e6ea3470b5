Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement
Imports BaseClasses.Utils

Namespace DesignerUI
Partial Public Class DatabaseTableSelection

    ''' <summary>
    ''' Moves the selected leaves of the available tree into the selected tree. Listeners of
    ''' TablesSelectionChanging are asked first and can cancel the whole add. A custom query is
    ''' kept aside in _SelectedQueryNode while it is selected.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim nodes As ArrayList = SelectedLeaves(tvAvailableTables)
        If nodes.Count = 0 Then Return
        Dim tables As New ArrayList()
        For Each node As TreeNode In nodes
            tables.Add(node.Tag)
        Next
        If Not AllowChange(TablesSelectionEventsArgs.ChangeAction.Add, tables) Then Return

        tvSelectedTables.SuspendLayout()
        tvAvailableTables.SelectedNodes = New ArrayList()
        tvSelectedTables.SelectedNodes = New ArrayList()
        For Each node As TreeNode In nodes
            Dim table As Designer.TableInfo = CType(node.Tag, Designer.TableInfo)
            node.Remove()
            If table.Type = Definition.TABLETYPES.VIRTUAL Then _SelectedQueryNode = node
            AddToSelectedTree(table)
        Next
        tvSelectedTables.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Moves the selected leaves of the selected tree back to the available tree when they belong
    ''' to the database shown there; the held query returns when the selected list empties.
    ''' Listeners of TablesSelectionChanging can cancel the removal, unless it was started with
    ''' shouldThrowEvent cleared.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim nodes As ArrayList = SelectedLeaves(tvSelectedTables)
        If nodes.Count = 0 Then Return
        Dim tables As New ArrayList()
        For Each node As TreeNode In nodes
            tables.Add(node.Tag)
        Next
        If Not AllowChange(TablesSelectionEventsArgs.ChangeAction.Remove, tables) Then Return

        Dim shown As BaseClasses.Configuration.DatabaseConnection = SelectedDatabaseConnection
        tvSelectedTables.SelectedNodes = New ArrayList()
        For Each node As TreeNode In nodes
            Dim table As Designer.TableInfo = CType(node.Tag, Designer.TableInfo)
            Dim group As String = node.Parent.Text
            node.Remove()
            ' A query comes back only through _SelectedQueryNode, once the list is empty; an
            ' alias exists only in the selected list.
            If table.Type = Definition.TABLETYPES.VIRTUAL OrElse NodeIsAlias(node) Then Continue For
            If shown IsNot Nothing AndAlso StringUtils.InvariantUCase(table.DatabaseName) = StringUtils.InvariantUCase(shown.DatabaseName) Then
                AddToAvailableTree(node, group)
            End If
        Next
        If GetSelectedTables().Length = 0 AndAlso _SelectedQueryNode IsNot Nothing AndAlso Not HideCustomQueryNode Then
            AddToAvailableTree(_SelectedQueryNode, NodeTypeQueries)
            _SelectedQueryNode = Nothing
        End If
    End Sub

    Private Function AllowChange(ByVal action As TablesSelectionEventsArgs.ChangeAction, ByVal tables As ArrayList) As Boolean
        If Not shouldThrowEvent Then Return True
        Dim args As New TablesSelectionEventsArgs(action, tables)
        RaiseEvent TablesSelectionChanging(Me, args)
        Return Not args.Cancel
    End Function

    ''' <summary>The selected leaves (nodes under a group) of the tree, in tree order.</summary>
    Private Shared Function SelectedLeaves(ByVal tree As CSharpUtilities.CustomControls.MultiSelectTreeView) As ArrayList
        Dim result As New ArrayList()
        Dim selected As ArrayList = tree.SelectedNodes
        If tree.SelectedNode IsNot Nothing AndAlso Not selected.Contains(tree.SelectedNode) Then
            selected = New ArrayList(selected)
            selected.Add(tree.SelectedNode)
        End If
        For Each group As TreeNode In tree.Nodes
            For Each leaf As TreeNode In group.Nodes
                If selected.Contains(leaf) AndAlso TypeOf leaf.Tag Is Designer.TableInfo Then result.Add(leaf)
            Next
        Next
        Return result
    End Function

    ''' <summary>The group a table is listed under: Views, Custom Queries or Tables.</summary>
    Private Shared Function GroupOf(ByVal table As Designer.DatabaseTable) As String
        Select Case table.Type
            Case Definition.TABLETYPES.VIEW
                Return NodeTypeViews
            Case Definition.TABLETYPES.VIRTUAL
                Return NodeTypeQueries
            Case Else
                Return NodeTypeTables
        End Select
    End Function

    ''' <summary>
    ''' Lists the table (or alias) in the selected tree under its group and returns its node. The
    ''' node is named by the alias and carries the table as a TableInfo.
    ''' </summary>
    Public Function AddToSelectedTree(ByVal table As Designer.DatabaseTable) As TreeNode
        Dim info As Designer.TableInfo = TryCast(table, Designer.TableInfo)
        If info Is Nothing Then
            info = New Designer.TableInfo(table.DatabaseServer, table.DatabaseName, table.TableAlias, table.TableName, table.Type)
        End If
        Dim groupNode As TreeNode = AddNode(tvSelectedTables.Nodes, GroupOf(info))
        Dim node As TreeNode = AddNode(groupNode.Nodes, info.TableAlias)
        node.Tag = info
        groupNode.Expand()
        Return node
    End Function

    ''' <summary>Puts the node back under the named group of the available tree, in name order.</summary>
    Private Sub AddToAvailableTree(ByVal node As TreeNode, ByVal group As String)
        Dim groupNode As TreeNode = AddNode(tvAvailableTables.Nodes, group)
        If FindNode(groupNode.Nodes, node.Text) IsNot Nothing Then Return
        Dim index As Integer = 0
        While index < groupNode.Nodes.Count AndAlso String.Compare(groupNode.Nodes(index).Text, node.Text, StringComparison.OrdinalIgnoreCase) < 0
            index += 1
        End While
        groupNode.Nodes.Insert(index, node)
    End Sub

    ''' <summary>The selected tree holds its three groups, then the tables already chosen.</summary>
    Private Sub InitializeSelectedTablesList(ByVal selectedTables() As Designer.TableInfo)
        tvSelectedTables.BeginUpdate()
        Try
            tvSelectedTables.Nodes.Clear()
            tvSelectedTables.SelectedNodes = New ArrayList()
            AddNode(tvSelectedTables.Nodes, NodeTypeTables)
            AddNode(tvSelectedTables.Nodes, NodeTypeViews)
            AddNode(tvSelectedTables.Nodes, NodeTypeQueries)
            _SelectedQueryNode = Nothing
            For Each table As Designer.TableInfo In selectedTables
                Dim node As TreeNode = AddToSelectedTree(table)
                If table.Type = Definition.TABLETYPES.VIRTUAL Then _SelectedQueryNode = node
            Next
        Finally
            tvSelectedTables.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Lists the tables and views of the selected database, and the application's custom queries
    ''' on it, leaving out those already selected. Nothing is listed while no database is
    ''' selected; a database that cannot be read is reported and leaves the groups empty.
    ''' </summary>
    Private Sub InitializeTablesList()
        tvAvailableTables.BeginUpdate()
        Try
            tvAvailableTables.Nodes.Clear()
            tvAvailableTables.SelectedNodes = New ArrayList()
            Dim tablesNode As TreeNode = AddNode(tvAvailableTables.Nodes, NodeTypeTables)
            Dim viewsNode As TreeNode = AddNode(tvAvailableTables.Nodes, NodeTypeViews)
            Dim queriesNode As TreeNode = Nothing
            If Not HideCustomQueryNode Then queriesNode = AddNode(tvAvailableTables.Nodes, NodeTypeQueries)

            Dim connection As BaseClasses.Configuration.DatabaseConnection = SelectedDatabaseConnection
            If connection Is Nothing Then Return

            Dim provider As SchemaProvider = SchemaProvider.ForConnection(connection)
            If provider IsNot Nothing Then
                Try
                    provider.Initialize()
                    For Each row As DataRow In provider.Reader.GetTables().Rows
                        Dim tableName As String = CStr(row("TABLE_NAME"))
                        Dim isView As Boolean = StringUtils.InvariantUCase(CStr(row("TABLE_TYPE"))) = "VIEW"
                        AddAvailable(If(isView, viewsNode, tablesNode), New Designer.TableInfo(connection.DatabaseServerDisplayName, _
                            connection.DatabaseName, tableName, tableName, If(isView, Definition.TABLETYPES.VIEW, Definition.TABLETYPES.GENERIC)))
                    Next
                Catch ex As Exception
                    DesignerUtilities2.ShowMessage(Me.Parent, "Application Wizard", ex.Message)
                Finally
                    provider.Uninitialize()
                End Try
            End If

            If queriesNode IsNot Nothing Then
                For Each query As XmlTableDefinition In ApplicationFunctions.GetLinkedTables(False)
                    If query.Type <> Definition.TABLETYPES.VIRTUAL OrElse query.Connection Is Nothing Then Continue For
                    If StringUtils.InvariantUCase(query.Connection.DatabaseName) <> StringUtils.InvariantUCase(connection.DatabaseName) Then Continue For
                    AddAvailable(queriesNode, New Designer.TableInfo(connection.DatabaseServerDisplayName, connection.DatabaseName, _
                        query.TableName, query.TableName, Definition.TABLETYPES.VIRTUAL))
                Next
                If ExpandCustomQuery Then queriesNode.Expand()
            End If
        Finally
            tvAvailableTables.EndUpdate()
        End Try
    End Sub

    Private Sub AddAvailable(ByVal groupNode As TreeNode, ByVal table As Designer.TableInfo)
        For Each selected As Designer.TableInfo In GetSelectedTables()
            If StringUtils.InvariantUCase(selected.DatabaseName) = StringUtils.InvariantUCase(table.DatabaseName) AndAlso _
               StringUtils.InvariantUCase(selected.TableAlias) = StringUtils.InvariantUCase(table.TableAlias) Then Return
        Next
        AddNode(groupNode.Nodes, table.TableAlias).Tag = table
    End Sub

End Class
End Namespace
