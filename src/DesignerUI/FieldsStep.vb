' Lets the user choose which columns of the wizard's tables go on the page and in what order. It
' keeps a tree of fields still available and a list of chosen fields in step with
' CurrentWizardDialog.ColumnDefs. Each rebuild goes through InitializeUI, which fills the tree
' from DBTables and then moves every chosen field it can find out of the tree and into the list.
' Add, remove and the four move commands change the list box and ColumnDefs together, and depend
' on list index i matching ColumnDefs index i. On validation the list order is written back to
' ColumnDefs, and key columns the page needs but the user left out are gathered in
' RequiredButUnselectedColumns; UpdateFieldsInfo then turns the chosen columns into field values
' and labels on the wizard's record.
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Definition
Imports GalvaVik.Designer.SchemaManagement
Imports System.Web.UI.WebControls
Imports BaseClasses.Utils.StringUtils
Imports TreeNode = System.Windows.Forms.TreeNode
Imports TreeNodeCollection = System.Windows.Forms.TreeNodeCollection

Namespace DesignerUI
''' -----------------------------------------------------------------------------
''' <summary>
''' Fields step in PageBuilderWizard
''' </summary>
''' <remarks>In this step the selected fields can be re-ordered.</remarks>
''' -----------------------------------------------------------------------------
Partial Public Class FieldsStep
    Inherits PageBuilderBaseWizardStep

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Reads and writes the description label directly, so setting it changes the text shown on the
    ''' step at once.
    ''' </summary>
    Public Property StepDescriptionText() As String
        Get
            Return lblStepDescription.Text()
        End Get
        Set(ByVal Value As String)
            lblStepDescription.Text = Value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Root group nodes of tvSelectedTables, recreated by PopulateSelectedTablesTree in the order
    ''' Tables, Views, Custom Queries; other methods index the roots by that position, and
    ''' _queriesNode is only assigned outside the Custom Query wizard.
    ''' </summary>
    Private _tablesNode As TreeNode
    Private _viewsNode As TreeNode
    Private _queriesNode As TreeNode
    ''' <summary>
    ''' Mirrors the enabled state of the move buttons, set by EnableOrDisableMoveButtons, so the
    ''' Ctrl key shortcuts in lbxSelectedFields_KeyDown follow the same rule as the buttons.
    ''' </summary>
    Private _AllowFieldsMove As Boolean = False

    Public Sub New()
        ' InitializeComponent has to run first because InitializeUI fills and reads the
        ' designer-created tree, list and buttons.
        Me.InitializeComponent()
        InitializeUI()
    End Sub

    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        ' The current cursor is captured before anything can throw, so the Finally block can put
        ' it back after the wait cursor.
        Dim savedCursor As System.Windows.Forms.Cursor = CurrentWizard.Cursor
        Try
            MyBase.OnShowStep(e)
            CurrentWizard.Cursor = Cursors.WaitCursor
            Me.SuspendLayout()
            ' The whole tree and list are rebuilt from the wizard's current tables and ColumnDefs
            ' each time the step is shown, with layout suspended so the controls redraw once.
            Me.InitializeUI()
            Me.ResumeLayout(True)
            ' A message that OnValidateStep stored while another step was current is shown here
            ' when this step next appears, then cleared so it shows only once.
            If MessageBoxErrorMsg <> "" Then
                MessageBox.Show(Me, MessageBoxErrorMsg, MessageBoxErrorCaption)
                MessageBoxErrorCaption = ""
                MessageBoxErrorMsg = ""
            End If
            IsVisibleOnce = True
        Catch Ex As Exception
            ' Any failure while rebuilding is reported in a message box instead of stopping the
            ' wizard; the cursor is still restored by Finally.
            DesignerUtilities2.ShowMessage(Me, "Application Wizard", Ex.Message)
        Finally
            CurrentWizard.Cursor = savedCursor
        End Try
    End Sub

    Private Sub InitializeUI()
        ' The tree must be built before PopulateFields, because PopulateFields finds each chosen
        ' field's node in it and removes that node.
        PopulateSelectedTablesTree()
        tvSelectedTables.ExpandAll()
        PopulateFields()
        ' When no chosen field could be moved into the list, the first available field in the tree
        ' is preselected so Add works straight away.
        If lbxSelectedFields.Items.Count < 1 Then
            SelectFirstField()
        End If

        ' Selects the last chosen field so a later Add inserts after it; with an empty list the
        ' index is -1, which clears the selection and makes Add append.
        Me.lbxSelectedFields.SelectedIndex = lbxSelectedFields.Items.Count - 1

        ' Custom Query lists are kept sorted; the move buttons are switched off for that wizard
        ' type in EnableOrDisableMoveButtons.
        If CurrentWizardDialog.CurrentWizardType = PageBuilderWizardDialog.WizardType.CustomQuery Then
            lbxSelectedFields.Sorted = True
        End If

        'This check is made to enable the finish button. The user may click the finish button only after skipping through this step.
        If CurrentWizardDialog.ColumnDefs.Count > 0 Then
            ' Finish and the optional breadcrumbs follow whether any column is chosen, while Next
            ' stays enabled in both branches; an empty selection is caught by OnValidateStep
            ' instead.
            CurrentWizard.FinishEnabled = True
            EnableOptionalBreadcrumbs(True)
            CurrentWizard.NextEnabled = True
        Else
            CurrentWizard.FinishEnabled = False
            EnableOptionalBreadcrumbs(False)
            CurrentWizard.NextEnabled = True
        End If

        EnableOrDisableMoveButtons()

    End Sub

    ''' <summary>
    ''' Walks group, then table, then field, and stops at the first table that has any fields,
    ''' expanding it and selecting its first field; nothing is selected when no table has fields.
    ''' </summary>
    Private Sub SelectFirstField()
        ' Select the first field in the first table
        Dim tablesNode As TreeNode
        Dim fieldNode As TreeNode
        For Each tablesNode In tvSelectedTables.Nodes
            For Each fieldNode In tablesNode.Nodes
                If fieldNode.Nodes.Count > 0 Then
                    fieldNode.Expand()
                    tvSelectedTables.SelectedNode = fieldNode.Nodes(0)
                    Exit Sub
                End If
            Next
        Next
    End Sub

    Private Sub tvSelectedTables_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvSelectedTables.BeforeSelect
        ' A click on a table node (it has a parent group and child fields) is turned into
        ' selecting all of its field nodes, and the table node itself is not selected; group roots
        ' and field leaves pass through unchanged.
        If e.Node.Parent IsNot Nothing AndAlso e.Node.Nodes.Count > 0 Then
            DatabaseTableSelection.SelectAllLeafnodes(tvSelectedTables, e.Node)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree before the list, because PopulateFields moves nodes out of the freshly
    ''' built tree.
    ''' </summary>
    Public Sub PopulateTablesAndFields()
        PopulateSelectedTablesTree()
        PopulateFields()
    End Sub

    ''' <summary>
    ''' Fills the list from ColumnDefs in their stored order, so the list index of each item equals
    ''' its ColumnDefs index for every column whose node is found.
    ''' </summary>
    Public Sub PopulateFields()
        'This is populating the "Selected Fields" listbox
        lbxSelectedFields.Items.Clear()
        Dim selectedColumnDef As AliasColumnDefinition
        Dim node As TreeNode
        Dim tableDef As XmlTableDefinition
        Dim tableOrAlias As String
        Dim selectedItem As ListItem
        Dim cellText As String
        Dim cellValue As String
        For Each selectedColumnDef In CurrentWizardDialog.ColumnDefs
            tableDef = selectedColumnDef.TableDef
            ' An alias, when set, stands in for the table name, since the tree identifies tables
            ' by alias in the same way.
            If selectedColumnDef.AliasName <> "" Then
                tableOrAlias = selectedColumnDef.AliasName
            Else
                tableOrAlias = selectedColumnDef.TableDef.TableName
            End If
            ' Column definitions whose field node is not in the tree are left out of the list and
            ' make no change to the buttons.
            node = FindNodeToSelect(tableDef.Type, tableDef.Connection.DatabaseName, tableOrAlias, selectedColumnDef.UniqueName)
            If node IsNot Nothing Then
                ' For a table node "Shop.Orders" and field "CustomerId" the item reads
                ' "Shop.Orders.CustomerId"; virtual table fields already read "alias.field" (see
                ' AddFields), so only the node text is shown for them.
                cellText = node.Parent.Text & "." & node.Text
                If tableDef.Type = TABLETYPES.VIRTUAL Then
                    cellText = node.Text
                End If
                ' The value is built from the node's DatabaseTable tag and its text, the same form
                ' btnAdd_Click uses, so ParseFieldIdentifier later reads it back the same way.
                cellValue = CreateFieldIdentifier(CType(node.Tag, DatabaseTable), node.Text)
                selectedItem = New ListItem(cellText, cellValue)
                lbxSelectedFields.Items.Add(selectedItem)
                ' Removing the node keeps a chosen field out of the tree of available fields.
                node.Remove()

                'This check is made to enable the finish button. The user may click the finish button only after skipping through this step.
                CurrentWizard.FinishEnabled = True
                EnableOptionalBreadcrumbs(True)
                CurrentWizard.NextEnabled = True

            End If
        Next
    End Sub

    ' Finds a node with the given tablename and fieldname in the treeview
    Private Function FindNodeToSelect(ByVal tableType As TABLETYPES, ByVal dbName As String, _
                                      ByVal tableName As String, ByVal fieldName As String) As TreeNode
        ' Picks the group root by position: 1 for views, 2 for virtual tables and 0 for everything
        ' else, matching the order in which PopulateSelectedTablesTree adds the roots.
        Dim tableNodes As TreeNodeCollection
        Dim tableNode As TreeNode
        Select Case tableType
            Case TABLETYPES.VIEW
                tableNodes = tvSelectedTables.Nodes(1).Nodes
            Case TABLETYPES.VIRTUAL
                tableNodes = tvSelectedTables.Nodes(2).Nodes
            Case Else
                tableNodes = tvSelectedTables.Nodes(0).Nodes
        End Select
        Dim tableNodeRef As String = CreateTableIdentifier(dbName, tableName)
        For Each tableNode In tableNodes
            Dim dbTableRef As DatabaseTable = tableNode.Tag
            Dim treeNodeRef As String = CreateTableIdentifier(dbTableRef)
            ' Table identifiers are compared as exact strings here, while the field identifiers
            ' below are compared with case ignored.
            If treeNodeRef = tableNodeRef Then
                Dim fieldNode As TreeNode
                Dim fieldNodeRef As String = CreateFieldIdentifier(dbName, tableName, fieldName)
                For Each fieldNode In tableNode.Nodes
                    Dim treeFieldNodeRef As String = CreateFieldIdentifier(CType(fieldNode.Tag, DatabaseTable), fieldNode.Text)
                    If InvariantLCase(treeFieldNodeRef) = InvariantLCase(fieldNodeRef) Then
                        Return fieldNode
                    End If
                Next
            End If
        Next
        ' Returned when either the table or the field is not in the group.
        Return Nothing
    End Function

    ''' <summary>
    ''' Expands the first of Tables, Views and Custom Queries that holds any table, together with
    ''' that group's first table; it reads Nodes(2), so it needs all three roots to exist.
    ''' </summary>
    Private Sub ExpandFirstPopulatedNode()
        Dim tablesNode As TreeNode = Me.tvSelectedTables.Nodes(0)
        Dim viewsNode As TreeNode = Me.tvSelectedTables.Nodes(1)
        Dim queriesNode As TreeNode = Me.tvSelectedTables.Nodes(2)

        If tablesNode.Nodes.Count > 0 Then
            tablesNode.Expand()
            tablesNode.Nodes(0).Expand()
        ElseIf viewsNode.Nodes.Count > 0 Then
            viewsNode.Expand()
            viewsNode.Nodes(0).Expand()
        ElseIf queriesNode.Nodes.Count > 0 Then
            queriesNode.Expand()
            queriesNode.Nodes(0).Expand()
        End If
    End Sub


    Private Sub PopulateSelectedTablesTree()
        ' Clearing first makes each call a full rebuild: nodes from before, including ones moved
        ' back by Remove, are dropped and created again from DBTables.
        tvSelectedTables.Nodes.Clear()
        Me._tablesNode = DatabaseTableSelection.AddNode(tvSelectedTables.Nodes, "Tables")
        Me._viewsNode = DatabaseTableSelection.AddNode(tvSelectedTables.Nodes, "Views")
        ' The Custom Queries group is left out in the Custom Query wizard, so there the tree has
        ' only two roots.
        If CurrentWizardDialog.CurrentWizardType <> PageBuilderWizardDialog.WizardType.CustomQuery Then
            Me._queriesNode = DatabaseTableSelection.AddNode(tvSelectedTables.Nodes, "Custom Queries")
        End If
        Dim DatabaseTableDef As DictionaryEntry
        Dim selectedTablesNode As TreeNode
        Dim defaultTableDef As XmlTableDefinition
        For Each DatabaseTableDef In CurrentWizardDialog.DBTables
            ' The type that decides the group comes from the XML table definition resolved against
            ' the current connection, not from the DatabaseTable entry itself.
            defaultTableDef = GetLinkedOrUnlinkedTableDef(CType(DatabaseTableDef.Value, DatabaseTable).TableName, _
                                                          CurrentWizardDialog.CurrentDBConnection)

            selectedTablesNode = New TreeNode()
            ' Node text is the database name plus the dictionary key, e.g. key "Orders" in
            ' database "Shop" gives "Shop.Orders"; the tag keeps the DatabaseTable that every
            ' field node copies and every identifier is built from.
            selectedTablesNode.Text = CType(DatabaseTableDef.Value, DatabaseTable).DatabaseName & "." & CStr(DatabaseTableDef.Key)
            selectedTablesNode.Tag = DatabaseTableDef.Value

            Select Case defaultTableDef.Type
                Case TABLETYPES.VIEW
                    Me._viewsNode.Nodes.Add(selectedTablesNode)
                Case TABLETYPES.VIRTUAL
                    ' In the Custom Query wizard a virtual table is put in no group; AddFields
                    ' still fills the detached node, but none of its fields appear in the tree.
                    If CurrentWizardDialog.CurrentWizardType <> PageBuilderWizardDialog.WizardType.CustomQuery Then
                        Me._queriesNode.Nodes.Add(selectedTablesNode)
                    End If
                Case Else
                    Me._tablesNode.Nodes.Add(selectedTablesNode)
            End Select

            AddFields(selectedTablesNode)
        Next

    End Sub

    ''' <summary>
    ''' Adds one child node per column of the table's definition, in the order GetColumns returns;
    ''' every child gets the same DatabaseTable tag as its table, so a field is identified by that
    ''' tag plus its node text.
    ''' </summary>
    Private Sub AddFields(ByRef node As TreeNode)
        Dim dbTableRef As DatabaseTable = CType(node.Tag, DatabaseTable)
        Dim tableDef As XmlTableDefinition = GetLinkedOrUnlinkedTableDef(dbTableRef.TableName, _
                                                                             PageBuilderWizardDialog.Instance.CurrentDBConnection)
        Dim selectedColumnDef As ColumnDefinition
        Dim selectedFieldsNode As TreeNode
        Dim selectedColumnDefs() As ColumnDefinition
        selectedColumnDefs = tableDef.GetColumns()
        For Each selectedColumnDef In selectedColumnDefs
            If tableDef.Type = TABLETYPES.VIRTUAL Then
                ' Virtual table fields are shown as "alias.DisplayName", which is also the text
                ' PopulateFields and btnAdd_Click later put in the list for them.
                selectedFieldsNode = New TreeNode(selectedColumnDef.TableAliasName & "." & selectedColumnDef.DisplayName)
                selectedFieldsNode.Tag = dbTableRef
                node.Nodes.Add(selectedFieldsNode)
            Else
                selectedFieldsNode = New TreeNode(selectedColumnDef.DisplayName)
                selectedFieldsNode.Tag = dbTableRef
                node.Nodes.Add(selectedFieldsNode)
            End If
        Next

    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' Outside the Custom Query wizard, when adding fields would force the record's panel to be
        ' rebuilt, the user is asked first and a refusal cancels the whole add.
        If CurrentWizardDialog.CurrentWizardType <> PageBuilderWizardDialog.WizardType.CustomQuery AndAlso _
           PageBuilderWizardDialog.Instance.record.FieldCreationRequiresPanelRebuild AndAlso _
           PageBuilderWizardDialog.Instance.OKToRebuildPanel("field(s)") = False Then
            Exit Sub
        End If
        Dim selectedNode As TreeNode
        Dim listItemText As String
        Dim listItemValue As String
        Dim item As ListItem
        Dim tableDef As DatabaseTable
        Dim orderNumber As Integer
        Dim selectedNodes As ArrayList = New ArrayList(20)
        ' The list's selected index is the insertion point: new fields go right after it, or at
        ' the end when nothing is selected (-1).
        Dim originalOrderNumber As Integer = Me.lbxSelectedFields.SelectedIndex

        orderNumber = originalOrderNumber
        For Each selectedNode In tvSelectedTables.SelectedNodes
            ' Only nodes two levels deep (group, table, field) are fields; group and table nodes
            ' in the selection are skipped.
            If selectedNode IsNot Nothing AndAlso _
               selectedNode.Parent IsNot Nothing AndAlso _
               selectedNode.Parent.Parent IsNot Nothing Then
                selectedNodes.Add(selectedNode)
                tableDef = CType(selectedNode.Tag, DatabaseTable)
                ' With index 2 selected and two fields chosen, they go into ColumnDefs at
                ' positions 3 and 4; with -1 both are appended.
                CurrentWizardDialog.InsertColumnDef(tableDef.TableName, selectedNode.Text, tableDef.TableAlias, If(orderNumber >= 0, orderNumber + 1, -1))
                If orderNumber >= 0 Then
                    orderNumber += 1
                End If
                CurrentWizardDialog.AddSort(New SortObject(tableDef.TableName, selectedNode.Text, True))
            End If
        Next

        ' The second pass repeats the same positions for the list box so list index i keeps
        ' matching ColumnDefs index i; nodes are removed only here, after the loop over
        ' SelectedNodes has finished.
        orderNumber = originalOrderNumber
        For Each selectedNode In selectedNodes
            listItemText = selectedNode.Parent.Text & "." & selectedNode.Text
            Dim selectedTableDef As XmlTableDefinition = GetLinkedOrUnlinkedTableDef(CType(selectedNode.Tag, DatabaseTable).TableName, _
                                                                                     CurrentWizardDialog.CurrentDBConnection)
            If selectedTableDef.Type = TABLETYPES.VIRTUAL Then
                listItemText = selectedNode.Text
            End If
            listItemValue = CreateFieldIdentifier(CType(selectedNode.Tag, DatabaseTable), selectedNode.Text)
            item = New ListItem(listItemText, listItemValue)

            ' Add always if the node is to be added at the bottom of the list box
            If orderNumber = -1 OrElse orderNumber + 1 >= lbxSelectedFields.Items.Count Then
                lbxSelectedFields.Items.Add(item)
            Else
                lbxSelectedFields.Items.Insert(orderNumber + 1, item)
            End If

            If orderNumber >= 0 Then
                orderNumber += 1
            End If

            lbxSelectedFields.ClearSelected()
            ' Only the newest item stays selected, found again by its exact display text.
            lbxSelectedFields.SetSelected(lbxSelectedFields.FindStringExact(item.Text), True)

            'This check is made to enable the finish button. The user may click the finish button only after skipping through this step.
            CurrentWizard.FinishEnabled = True
            EnableOptionalBreadcrumbs(True)
            CurrentWizard.NextEnabled = True

            EnableOrDisableMoveButtons()

            ' Tree selection moves to a sibling before the node is removed, so the user can keep
            ' adding from the same table.
            If Not IsNothing(selectedNode.NextNode) Then
                tvSelectedTables.SelectedNode = selectedNode.NextNode
            ElseIf Not IsNothing(selectedNode.PrevNode) Then
                tvSelectedTables.SelectedNode = selectedNode.PrevNode
            End If

            selectedNode.Remove()
        Next

        tvSelectedTables.Focus()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        ' The index is taken before anything is removed so a nearby item can be reselected at the
        ' end.
        Dim originalOrderNumber As Integer = Me.lbxSelectedFields.SelectedIndex
        If Me.lbxSelectedFields.SelectedItems.Count = 0 Then
            EnableOrDisableMoveButtons()
            Exit Sub
        End If
        Dim selectedItem As ListItem
        ' Selected items are copied out first because the loop below removes items from the list,
        ' which would change SelectedItems while it is being read.
        Dim selectedItemsArray As New ArrayList(20)
        For Each selectedItem In Me.lbxSelectedFields.SelectedItems
            selectedItemsArray.Add(selectedItem)
        Next
        Dim selectedNode As TreeNode
        For Each selectedItem In selectedItemsArray
            ' An item whose table node is no longer in the tree stays in both the list and
            ' ColumnDefs.
            selectedNode = Me.FindParentNode(selectedItem)
            If Not IsNothing(selectedNode) Then
                Me.lbxSelectedFields.Items.Remove(selectedItem)
                Me.tvSelectedTables.SelectedNodes.Clear()
                ' The field goes back under its table and becomes the tree selection; its name
                ' comes from the stored identifier, not from the display text.
                Me.tvSelectedTables.SelectedNode = Me.InsertNodeAlphabetically(selectedNode, Me.GetFieldNameOnly(selectedItem))
                ' The column definition is removed by the same identifier that was stored as the
                ' list item's value.
                CurrentWizardDialog.RemoveColumnDef(selectedItem.Value)
            End If

            ' Once the list is empty, moving and Finish are switched off but Next stays on, as in
            ' InitializeUI.
            If lbxSelectedFields.Items.Count < 1 Then
                EnableOrDisableMoveButtons()
                CurrentWizard.FinishEnabled = False
                EnableOptionalBreadcrumbs(False)
                CurrentWizard.NextEnabled = True
            End If
        Next

        ' Reselects near the old position: with 5 items and index 2 removed, index 2 (the next
        ' item) is selected; with index 4 removed the count becomes 4 and index 3 is selected.
        If Me.lbxSelectedFields.Items.Count > originalOrderNumber Then
            Me.lbxSelectedFields.SelectedIndex = originalOrderNumber
        ElseIf Me.lbxSelectedFields.Items.Count = originalOrderNumber Then
            Me.lbxSelectedFields.SelectedIndex = originalOrderNumber - 1
        End If
        Me.lbxSelectedFields.Focus()
    End Sub

    ''' <summary>
    ''' Inserts before the first sibling whose text sorts after fieldName by String.Compare
    ''' (culture-aware, case-sensitive) or appends at the end; the result is in order only where the
    ''' siblings already are. The new node copies the table's tag so it builds the same identifier
    ''' as before.
    ''' </summary>
    Private Function InsertNodeAlphabetically(ByVal parentNode As TreeNode, ByVal fieldName As String) As TreeNode
        Dim node As TreeNode = New TreeNode(fieldName)
        node.Tag = parentNode.Tag
        For Each siblingNode As TreeNode In parentNode.Nodes
            If String.Compare(siblingNode.Text, fieldName) > 0 Then
                parentNode.Nodes.Insert(siblingNode.Index, node)
                Return node
            End If
        Next

        parentNode.Nodes.Add(node)
        Return node
    End Function

    ''' <summary>
    ''' Parses the database and table from the item's identifier and scans every table node under
    ''' every root, comparing upper-cased identifiers so case makes no difference; returns Nothing
    ''' when the table is no longer in the tree.
    ''' </summary>
    Private Function FindParentNode(ByVal item As ListItem) As TreeNode
        Dim tableName As String
        Dim dbName As String
        Dim fieldName As String
        ParseFieldIdentifier(item.Value, dbName, tableName, fieldName)
        Dim tableNodeRef As String = CreateTableIdentifier(dbName, tableName)
        Dim tableOrView As TreeNode
        Dim tableNode As TreeNode
        For Each tableOrView In tvSelectedTables.Nodes
            For Each tableNode In tableOrView.Nodes
                Dim dbTableRef As DatabaseTable = CType(tableNode.Tag, DatabaseTable)
                Dim treeNodeRef As String = CreateTableIdentifier(dbTableRef)
                If InvariantUCase(treeNodeRef) = InvariantUCase(tableNodeRef) Then
                    Return tableNode
                End If
            Next
        Next
        Return Nothing
    End Function

    Private Function GetFieldNameOnly(ByVal item As ListItem) As String
        Dim fieldName As String
        Dim tableName As String
        Dim dbName As String
        ' The out variables are passed in a different order, so the returned tableName variable
        ' gets the third parsed part, which ReorderGlobalFieldList treats as the field name.
        ParseFieldIdentifier(item.Value, dbName, fieldName, tableName)
        Return tableName
    End Function

    ''' <summary>
    ''' Each selected item moves up one place in list order, and the same move is made in ColumnDefs
    ''' at the same index; if any selected item is already first, nothing moves, so a selected block
    ''' keeps its shape.
    ''' </summary>
    Private Sub btnMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        If lbxSelectedFields.SelectedItems.Count = 0 Then
            MessageBox.Show(Me, "Please select a field from the ""Selected Fields"" list.", "No fields selected.", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            lbxSelectedFields.Focus()
            Exit Sub
        End If
        Dim itemsToBeMoved As New ArrayList(lbxSelectedFields.Items.Count)
        Dim item As ListItem = CType(lbxSelectedFields.Items(lbxSelectedFields.Items.Count - 1), ListItem)
        Dim alreadyAtTop As Boolean = False
        If item.Selected = False Then
            For Each item In lbxSelectedFields.SelectedItems
                itemsToBeMoved.Add(item)
                If lbxSelectedFields.Items.IndexOf(item) = 0 Then
                    alreadyAtTop = True
                End If
            Next
            If alreadyAtTop = False Then
                For i As Integer = 0 To itemsToBeMoved.Count - 1
                    item = CType(itemsToBeMoved(i), ListItem)
                    Dim originalIndex As Integer = lbxSelectedFields.Items.IndexOf(item)
                    lbxSelectedFields.Items.Remove(item)
                    lbxSelectedFields.Items.Insert(originalIndex - 1, item)
                    lbxSelectedFields.SetSelected(originalIndex - 1, True)
                    ' This mirrored remove and insert is what keeps ColumnDefs in the list's
                    ' order; it depends on the two being aligned before the move.
                    Dim columnDef As AliasColumnDefinition = CType(CurrentWizardDialog.ColumnDefs(originalIndex), AliasColumnDefinition)
                    CurrentWizardDialog.ColumnDefs.RemoveAt(originalIndex)
                    CurrentWizardDialog.ColumnDefs.Insert(originalIndex - 1, columnDef)
                Next
            End If
        End If
        lbxSelectedFields.Focus()
    End Sub

    ''' <summary>
    ''' Items are handled from last to first so each moves into a slot its lower selected neighbour
    ''' has already left, e.g. items at 1 and 2 end at 2 and 3.
    ''' </summary>
    Private Sub btnMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        If Me.lbxSelectedFields.SelectedItems.Count = 0 Then
            MessageBox.Show(Me, "Please select a field from the ""Selected Fields"" list.", "No fields selected.", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Me.lbxSelectedFields.Focus()
            Exit Sub
        End If
        Dim itemsToBeMoved As New ArrayList(Me.lbxSelectedFields.Items.Count)
        Dim item As ListItem = Nothing
        item = CType(Me.lbxSelectedFields.Items(Me.lbxSelectedFields.Items.Count - 1), ListItem)
        Dim alreadyAtBottom As Boolean = False
        If item.Selected = False Then
            For Each item In Me.lbxSelectedFields.SelectedItems
                itemsToBeMoved.Add(item)
                If lbxSelectedFields.Items.IndexOf(item) = lbxSelectedFields.Items.Count - 1 Then
                    alreadyAtBottom = True
                End If
            Next
            If alreadyAtBottom = False Then
                For i As Integer = itemsToBeMoved.Count - 1 To 0 Step -1
                    item = CType(itemsToBeMoved(i), ListItem)
                    Dim originalIndex As Integer = lbxSelectedFields.Items.IndexOf(item)
                    lbxSelectedFields.Items.Remove(item)
                    lbxSelectedFields.Items.Insert(originalIndex + 1, item)
                    lbxSelectedFields.SetSelected(originalIndex + 1, True)
                    ' Same mirrored move in ColumnDefs as in btnMoveUp_Click, one index further
                    ' down.
                    Dim columnDef As AliasColumnDefinition = CType(CurrentWizardDialog.ColumnDefs(originalIndex), AliasColumnDefinition)
                    CurrentWizardDialog.ColumnDefs.RemoveAt(originalIndex)
                    CurrentWizardDialog.ColumnDefs.Insert(originalIndex + 1, columnDef)
                Next
            End If
        End If
        Me.lbxSelectedFields.Focus()
    End Sub

    ''' <summary>
    ''' insertAt counts up from 0 so the selected items keep their relative order at the top: items
    ''' at 2 and 5 end at 0 and 1.
    ''' </summary>
    Private Sub btnMoveTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveTop.Click
        If Me.lbxSelectedFields.SelectedItems.Count = 0 Then
            MessageBox.Show(Me, "Please select a field from the ""Selected Fields"" list.", "No fields selected.", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Me.lbxSelectedFields.Focus()
            Exit Sub
        End If
        Dim itemsToBeMoved As New ArrayList(Me.lbxSelectedFields.Items.Count)
        Dim item As ListItem = CType(Me.lbxSelectedFields.Items(Me.lbxSelectedFields.Items.Count - 1), ListItem)
        Dim alreadyAtTop As Boolean = False
        If item.Selected = False Then
            For Each item In Me.lbxSelectedFields.SelectedItems
                itemsToBeMoved.Add(item)
                If Me.lbxSelectedFields.Items.IndexOf(item) = 0 Then
                    alreadyAtTop = True
                End If
            Next
            If alreadyAtTop = False Then
                Dim insertAt As Integer = 0
                For i As Integer = 0 To itemsToBeMoved.Count - 1
                    item = CType(itemsToBeMoved(i), ListItem)
                    ' The index is read again for each item because earlier moves can shift it.
                    Dim originalIndex As Integer = Me.lbxSelectedFields.Items.IndexOf(item)
                    Me.lbxSelectedFields.Items.Remove(item)
                    Me.lbxSelectedFields.Items.Insert(insertAt, item)
                    Me.lbxSelectedFields.SetSelected(insertAt, True)
                    ' ColumnDefs is changed at the same two indices as the list, so the order
                    ' stays aligned.
                    Dim columnDef As AliasColumnDefinition = CType(CurrentWizardDialog.ColumnDefs(originalIndex), AliasColumnDefinition)
                    CurrentWizardDialog.ColumnDefs.RemoveAt(originalIndex)
                    CurrentWizardDialog.ColumnDefs.Insert(insertAt, columnDef)
                    insertAt += 1
                Next
            End If
        End If
        Me.lbxSelectedFields.Focus()
    End Sub

    ''' <summary>
    ''' Walks the selection backwards with insertAt counting down from the last index: in a 6-item
    ''' list, items at 1 and 3 end at 4 and 5, keeping their order.
    ''' </summary>
    Private Sub btnMoveBottom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveBottom.Click
        If Me.lbxSelectedFields.SelectedItems.Count = 0 Then
            MessageBox.Show(Me, "Please select a field from the ""Selected Fields"" list.", "No fields selected.", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Me.lbxSelectedFields.Focus()
            Exit Sub
        End If
        Dim itemsToBeMoved As New ArrayList(Me.lbxSelectedFields.Items.Count)
        Dim item As ListItem = CType(Me.lbxSelectedFields.Items(Me.lbxSelectedFields.Items.Count - 1), ListItem)
        Dim alreadyAtBottom As Boolean = False
        If item.Selected = False Then
            For Each item In Me.lbxSelectedFields.SelectedItems
                itemsToBeMoved.Add(item)
                If Me.lbxSelectedFields.Items.IndexOf(item) = Me.lbxSelectedFields.Items.Count - 1 Then
                    alreadyAtBottom = True
                End If
            Next
            If alreadyAtBottom = False Then
                Dim insertAt As Integer = lbxSelectedFields.Items.Count - 1
                For i As Integer = itemsToBeMoved.Count - 1 To 0 Step -1
                    item = CType(itemsToBeMoved(i), ListItem)
                    Dim originalIndex As Integer = lbxSelectedFields.Items.IndexOf(item)
                    lbxSelectedFields.Items.Remove(item)
                    lbxSelectedFields.Items.Insert(insertAt, item)
                    lbxSelectedFields.SetSelected(insertAt, True)
                    ' ColumnDefs is changed at the same two indices as the list, so the order
                    ' stays aligned.
                    Dim columnDef As AliasColumnDefinition = CType(CurrentWizardDialog.ColumnDefs(originalIndex), AliasColumnDefinition)
                    CurrentWizardDialog.ColumnDefs.RemoveAt(originalIndex)
                    CurrentWizardDialog.ColumnDefs.Insert(insertAt, columnDef)
                    insertAt -= 1
                Next
            End If
        End If
        Me.lbxSelectedFields.Focus()
    End Sub

    Private Sub EnableOrDisableMoveButtons()
        ' Moving needs at least two items, a selection, and a wizard type other than Custom Query;
        ' _AllowFieldsMove is set alongside so the keyboard shortcuts agree.
        If lbxSelectedFields.Items.Count > 1 AndAlso _
           lbxSelectedFields.SelectedItems.Count > 0 AndAlso _
           CurrentWizardDialog.CurrentWizardType <> PageBuilderWizardDialog.WizardType.CustomQuery Then
            btnMoveUp.Enabled = True
            btnMoveDown.Enabled = True
            btnMoveTop.Enabled = True
            btnMoveBottom.Enabled = True
            _AllowFieldsMove = True
        Else
            btnMoveUp.Enabled = False
            btnMoveDown.Enabled = False
            btnMoveTop.Enabled = False
            btnMoveBottom.Enabled = False
            _AllowFieldsMove = False
        End If
        ' The tooltip text is only set for the Custom Query wizard and is not changed otherwise.
        If CurrentWizardDialog.CurrentWizardType = PageBuilderWizardDialog.WizardType.CustomQuery Then
            ttpMoveButtons.InfoText = "Moving fields is not allowed in Custom Query Wizard."
        End If
    End Sub

    Private Sub lbxSelectedFields_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxSelectedFields.SelectedValueChanged
        ' Runs on every selection change so the move buttons follow the current selection.
        EnableOrDisableMoveButtons()
    End Sub

    Private Sub lbxSelectedFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxSelectedFields.DoubleClick
        ' Double-clicking removes only when exactly one item is selected, so a double-click cannot
        ' remove several fields at once.
        If lbxSelectedFields.SelectedItems.Count = 1 Then
            Me.btnRemove_Click(Me, Nothing)
        End If
    End Sub

    Private Sub tvSelectedTables_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvSelectedTables.DoubleClick
        ' Double-clicking a single tree node adds it through btnAdd_Click, which then moves the
        ' tree selection to a sibling.
        If Me.tvSelectedTables.SelectedNodes.Count = 1 Then
            Dim tvNode As TreeNode = Me.tvSelectedTables.SelectedNode
            Dim selectNode As TreeNode
            If Not IsNothing(tvNode.NextNode) Then
                selectNode = tvNode.NextNode
            ElseIf Not IsNothing(tvNode.PrevNode) Then
                selectNode = tvNode.PrevNode
            End If
            Me.btnAdd_Click(Me, Nothing)
            Me.tvSelectedTables.SelectedNode = selectNode
        End If
    End Sub

    Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
        ' An empty selection cancels leaving the step; if this step is current the wizard stays
        ' here and shows the message now, otherwise the message is stored for OnShowStep.
        If CurrentWizardDialog.ColumnDefs.Count < 1 Then
            If InvariantLCase(CurrentWizard.CurrentStep.Name) = InvariantLCase(Me.Name) Then
                CurrentWizard.JumpToStep(Me)
                MessageBox.Show(Me, "Please select at least one field.", "No Fields Selected")
            Else
                MessageBoxErrorMsg = "Please select at least one field."
                MessageBoxErrorCaption = "No Fields Selected"
            End If
            e.Cancel = True
        End If

        ' These run even when leaving was cancelled above; with an empty list
        ' ReorderGlobalFieldList leaves ColumnDefs as it was.
        ReorderGlobalFieldList()
        EnsureNecessaryPKsAndFKsAreIncluded()
    End Sub


    ''' <summary>
    ''' Builds a new ColumnDefs in list-box order by looking each item up in the current ColumnDefs;
    ''' items with no match are left out of the result. An empty list leaves ColumnDefs untouched.
    ''' </summary>
    Private Sub ReorderGlobalFieldList()
        If lbxSelectedFields.Items.Count > 0 Then
            Dim columnDefs As ArrayList = New ArrayList()
            Dim item As ListItem
            For Each item In lbxSelectedFields.Items
                Dim tableName As String
                Dim fieldName As String
                Dim dbName As String
                ParseFieldIdentifier(item.Value, dbName, tableName, fieldName)
                ' The second and third parsed parts are used as table and field names for the
                ' lookup.
                Dim columnDef As AliasColumnDefinition = PageBuilderWizardDialog.Instance.FindColumnDef(tableName, fieldName, PageBuilderWizardDialog.Instance.ColumnDefs)
                If columnDef IsNot Nothing Then
                    columnDefs.Add(columnDef)
                End If
            Next
            PageBuilderWizardDialog.Instance.ColumnDefs = columnDefs
        End If
    End Sub

    ''' <summary>
    ''' For every explicit foreign key on the given column, adds each primary key column of the
    ''' parent table that is not in ColumnDefs to RequiredButUnselectedColumns, skipping ones
    ''' already listed there.
    ''' </summary>
    Public Sub EnsurePKsAreIncluded(ByVal fkCol As ColumnDefinition)
        Dim fk As ForeignKey
        Dim parentTableDef As XmlTableDefinition
        Dim pkColName As String
        Dim pkCol As ColumnDefinition
        Dim columnDef As AliasColumnDefinition
        For Each fk In fkCol.GetForeignKeys(False, ForeignKey.ForeignKeyType.Explicit)
            parentTableDef = GetLinkedOrUnlinkedTableDef(fk.ParentTable, PageBuilderWizardDialog.Instance.CurrentDBConnection)
            For Each pkColName In parentTableDef.GetPrimaryColumns()
                columnDef = PageBuilderWizardDialog.Instance.FindColumnDef(fk.ParentTable, pkColName, PageBuilderWizardDialog.Instance.ColumnDefs)
                If columnDef Is Nothing Then
                    pkCol = parentTableDef.GetColumnByAnyName(pkColName)
                    Dim aliasedCol As New AliasColumnDefinition(pkCol)
                    ' Here the duplicate check uses the table name and no alias is set, unlike in
                    ' EnsureNecessaryPKsAndFKsAreIncluded.
                    If Not PageBuilderWizardDialog.Instance.RequiredButUnselectedColumnExists(aliasedCol.TableDef.TableName, aliasedCol.DisplayName) Then
                        PageBuilderWizardDialog.Instance.RequiredButUnselectedColumns.Add(aliasedCol)
                    End If
                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' The first pass adds every primary key column of each page table that is not already selected
    ''' to RequiredButUnselectedColumns. The second pass adds explicit foreign key columns whose parent
    ''' table is also on the page, together with that parent's primary keys.
    ''' </summary>
    Private Sub EnsureNecessaryPKsAndFKsAreIncluded()
        Dim dbTable As DatabaseTable
        Dim tableDef As XmlTableDefinition
        Dim pkColName As String
        Dim pkCol As ColumnDefinition
        For Each dbTable In PageBuilderWizardDialog.Instance.DBTables.Values
            If dbTable IsNot Nothing Then
                tableDef = GetLinkedOrUnlinkedTableDef(dbTable.TableName, PageBuilderWizardDialog.Instance.CurrentDBConnection)
                If tableDef IsNot Nothing Then
                    For Each pkColName In tableDef.GetPrimaryColumns()
                        pkCol = tableDef.GetColumnByAnyName(pkColName)
                        If pkCol IsNot Nothing AndAlso _
                           PageBuilderWizardDialog.Instance.FindColumnDef(dbTable.TableAlias, pkCol.DisplayName, PageBuilderWizardDialog.Instance.ColumnDefs) Is Nothing Then
                            Dim aliasedCol As New AliasColumnDefinition(pkCol)
                            ' The alias is only put on the column when several tables are on the
                            ' page, but the duplicate check below always uses TableAlias.
                            If PageBuilderWizardDialog.Instance.MultipleTablesUsed() Then
                                aliasedCol.AliasName = dbTable.TableAlias
                            End If
                            Dim tableNameOrAlias As String = dbTable.TableAlias
                            If Not PageBuilderWizardDialog.Instance.RequiredButUnselectedColumnExists(tableNameOrAlias, aliasedCol.DisplayName) Then
                                PageBuilderWizardDialog.Instance.RequiredButUnselectedColumns.Add(aliasedCol)
                            End If
                        End If
                    Next

                End If
            End If
        Next
        Dim fk As ForeignKey
        Dim fkCol As ForeignKeyColumn
        Dim col As ColumnDefinition
        For Each dbTable In PageBuilderWizardDialog.Instance.DBTables.Values
            If dbTable IsNot Nothing Then
                tableDef = GetLinkedOrUnlinkedTableDef(dbTable.TableName, PageBuilderWizardDialog.Instance.CurrentDBConnection)
                If tableDef IsNot Nothing Then
                    For Each fk In tableDef.GetForeignKeys(False, ForeignKey.ForeignKeyType.Explicit)
                        For Each fkCol In fk.Columns
                            col = tableDef.GetColumnByAnyName(fkCol.Name)
                            ' The foreign key column is looked up by the key's child table name
                            ' and the column's UniqueName.
                            Dim columnDef As AliasColumnDefinition = PageBuilderWizardDialog.Instance.FindColumnDef(fk.ChildTableName, col.UniqueName, PageBuilderWizardDialog.Instance.ColumnDefs)
                            If columnDef Is Nothing AndAlso _
                               PageBuilderWizardDialog.Instance.TableNameExists(fk.ParentTable) Then
                                Dim aliasedCol As New AliasColumnDefinition(col)
                                If PageBuilderWizardDialog.Instance.MultipleTablesUsed() Then
                                    aliasedCol.AliasName = dbTable.TableAlias
                                End If
                                Dim tableNameOrAlias As String = dbTable.TableAlias
                                If Not PageBuilderWizardDialog.Instance.RequiredButUnselectedColumnExists(tableNameOrAlias, aliasedCol.DisplayName) Then
                                    PageBuilderWizardDialog.Instance.RequiredButUnselectedColumns.Add(aliasedCol)
                                End If
                            End If

                            ' Parent keys are gathered whether or not the foreign key column
                            ' itself was already chosen.
                            If PageBuilderWizardDialog.Instance.TableNameExists(fk.ParentTable) Then
                                EnsurePKsAreIncluded(col)
                            End If
                        Next

                    Next
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Creates a field value and label for each chosen column in list order; when the list is
    ''' empty, as when the step was skipped, every entry of ColumnDefs is used instead.
    ''' </summary>
    Public Sub UpdateFieldsInfo()
        If lbxSelectedFields.Items.Count > 0 Then
            Dim item As ListItem
            Dim tableName As String
            Dim dbName As String
            Dim fieldName As String
            For Each item In lbxSelectedFields.Items
                ' Parsed with the same part order as GetFieldNameOnly, so the second part goes
                ' into fieldName and the third into tableName, and both are passed to
                ' FindColumnDef in that order.
                ParseFieldIdentifier(item.Value, dbName, fieldName, tableName)
                Dim columnDef As AliasColumnDefinition = PageBuilderWizardDialog.Instance.FindColumnDef(fieldName, tableName, PageBuilderWizardDialog.Instance.ColumnDefs)
                ' A column that FindColumnDef does not find comes through as Nothing and is
                ' skipped by CreateFieldValueInfoFromColumnDef.
                CreateFieldValueInfoFromColumnDef(columnDef)
            Next
        Else    'This is the case when we skip through this step
            For Each colDef As AliasColumnDefinition In PageBuilderWizardDialog.Instance.ColumnDefs
                CreateFieldValueInfoFromColumnDef(colDef)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Registers one field value and one field label on the record for a column; Nothing is ignored
    ''' so lookups that found nothing are simply skipped.
    ''' </summary>
    Private Sub CreateFieldValueInfoFromColumnDef(ByVal cd As AliasColumnDefinition)
        If cd Is Nothing Then Exit Sub

        Dim pm As PageBuilderWizardDialog = PageBuilderWizardDialog.Instance
        Dim tableOrAlias As String
        If cd.AliasName <> "" Then
            tableOrAlias = cd.AliasName
        Else
            tableOrAlias = cd.TableDef.TableName
        End If

        ' Labels are sortable only in the Table wizard and only for column types
        ' AppWizardUtils.isSortable accepts.
        Dim sortable As Boolean = (PageBuilderWizardDialog.Instance.CurrentWizardType = PageBuilderWizardDialog.WizardType.Table) AndAlso _
                                  (AppWizardUtils.isSortable(cd.Type))

        ' With several tables or a query name, the field is keyed under QueryName as
        ' "tableOrAlias.UniqueName", e.g. "o.Id"; otherwise it is keyed under the table or alias
        ' with UniqueName alone.
        If PageBuilderWizardDialog.Instance.MultipleTablesUsed() OrElse PageBuilderWizardDialog.Instance.QueryName <> "" Then
            PageBuilderWizardDialog.Instance.record.CreateFieldValue(pm.QueryName, tableOrAlias & "." & cd.UniqueName)
            PageBuilderWizardDialog.Instance.record.CreateFieldLabel(pm.QueryName, tableOrAlias & "." & cd.UniqueName, sortable)
        Else
            PageBuilderWizardDialog.Instance.record.CreateFieldValue(tableOrAlias, cd.UniqueName)
            PageBuilderWizardDialog.Instance.record.CreateFieldLabel(tableOrAlias, cd.UniqueName, sortable)
        End If

    End Sub

    Private Sub tvSelectedTables_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvSelectedTables.KeyDown
        ' Pressing Insert in the tree behaves like clicking Add, including the panel-rebuild
        ' prompt.
        If e.KeyCode = Keys.Insert Then
            btnAdd.PerformClick()
            e.Handled = True
        End If
    End Sub

    Private Sub lbxSelectedFields_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lbxSelectedFields.KeyDown
        ' Ctrl with Up, Down, Home or End moves the selection like the buttons, but only when
        ' moving is allowed.
        If e.Control Then
            If _AllowFieldsMove Then
                Select Case e.KeyCode
                    Case Keys.Down
                        Me.btnMoveDown_Click(Nothing, Nothing)
                        e.Handled = True
                    Case Keys.Up
                        Me.btnMoveUp_Click(Nothing, Nothing)
                        e.Handled = True
                    Case Keys.Home
                        Me.btnMoveTop_Click(Nothing, Nothing)
                        e.Handled = True
                    Case Keys.End
                        Me.btnMoveBottom_Click(Nothing, Nothing)
                        e.Handled = True
                End Select
            End If
        ElseIf e.KeyCode = Keys.Delete Then
            ' Delete removes through the Remove button and then reselects near the index it had
            ' before the removal, using the same rule as btnRemove_Click.
            Dim originalIndex As Integer = lbxSelectedFields.SelectedIndex
            Me.btnRemove.PerformClick()
            e.Handled = True
            If lbxSelectedFields.Items.Count > originalIndex Then
                lbxSelectedFields.SelectedIndex = originalIndex
            ElseIf lbxSelectedFields.Items.Count = originalIndex Then
                lbxSelectedFields.SelectedIndex = originalIndex - 1
            End If
        End If
    End Sub
End Class
End Namespace
