' Builds and drives the wizard step in which the user picks which generated pages to review and
' adjust, per selected table, view and custom query. InitializeTablePagesTree fills a four-level
' tree: folders, then table nodes (tagged with XmlTableDefinition), then page nodes (tagged with
' PageTable), then either one-to-many child nodes (tagged with TablePropertiesList) or an untagged
' "PlaceHolder" node. Selecting a node reloads that page from the wizard's PredefinedMgr and
' passes it to userPagePropertiesSelection. Edits made there are written back through RebuildPage
' when the step validates, loses focus or receives the editor's RebuildPage event. The
' Initializing, IsVisibleOnce and ForceInitialize flags guard against re-entry, because selecting
' a node raises AfterSelect, which calls GetSelectedPageFullPath, which can call Initialize again.
Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Definition
Imports System.ComponentModel
Imports GalvaVik.Designer.AppWizardUtils

Namespace DesignerUI
    Partial Public Class PageSelectionStep
        Inherits BaseAppWizardStep

        ''' <summary>
        ''' Records the edit mode, wires the editor's RebuildPage event to this step's RebuildPage,
        ''' and sets the help text; the tree itself is not built until the step is first shown.
        ''' </summary>
        Public Sub New(ByVal isEditMode As Boolean)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            Me.IsEditMode = isEditMode
            ' Back navigation from this step goes to the wizard step named "Step4".
            PreviousStep = "Step4"
            ' The inherited description panel is taken out of the layout; this step shows its text
            ' through userStepDescriptionTip and userDescriptionInfo1 instead.
            Me.Controls.Remove(pnlStepDescription)

            ' Lets the page properties editor ask for an immediate rebuild; RebuildPage returns
            ' early unless the page has pending changes and is not read-only.
            AddHandler userPagePropertiesSelection.RebuildPage, AddressOf Me.RebuildPage

            InitializeUI()
        End Sub

#Region "Properties"

        ''' <summary>
        ''' Full layout page path that the next Initialize should select in the tree; Initialize
        ''' clears it after one use, whether or not a matching node exists.
        ''' </summary>
        Public Property SelectedLayoutPage() As String = ""

        Public Property DefaultStartPage() As PreDefinedPageProperties

        ''' <summary>
        ''' Re-entry guard for Initialize. GetSelectedPageFullPath checks it so that node selection
        ''' during a tree build does not start a second build.
        ''' </summary>
        Private Property Initializing() As Boolean

#End Region

#Region "Initialization and UI Handling"

        ''' <summary>
        ''' Both description controls get the same text; the "&lt;br&gt;" markers split it into
        ''' three display lines.
        ''' </summary>
        Private Sub InitializeUI()
            Me.userStepDescriptionTip.InfoText = "Select the specific pages you would like to automatically create." & _
                                                 "<br>" & _
                                                 "The set of pages you choose will be created for the selected database" & _
                                                 "<br>" & _
                                                 "tables, database views, and named queries."

            Me.userDescriptionInfo1.InfoText = "Select the specific pages you would like to automatically create." & _
                                                 "<br>" & _
                                                 "The set of pages you choose will be created for the selected database" & _
                                                 "<br>" & _
                                                 "tables, database views, and named queries."
        End Sub

        ''' <summary>
        ''' Runs each time the step is displayed. It updates the preview availability flag, builds
        ''' the tree if needed, and enables Finish. Any exception is shown to the user as a message
        ''' rather than propagated, and the cursor is restored in every case.
        ''' </summary>
        Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
            Try
                MyBase.OnShowStep(e)

                'Show the hourglass courser
                Wizard.Cursor = Cursors.WaitCursor

                'Initialize the Page Preview Button
                Dim SelectedPageFullPath As String = Me.GetSelectedPageFullPath()

                ' GetSelectedPageFullPath returns "" when the step has never been shown or no page
                ' node is selected, so the preview stays disabled on a first visit.
                If SelectedPageFullPath IsNot Nothing AndAlso SelectedPageFullPath.Trim <> "" Then
                    ContextManager.SetLayoutPageSelected(True)
                Else
                    ContextManager.SetLayoutPageSelected(False)
                End If

                ' Initialize returns at once after the first visit unless ForceInitialize was set,
                ' so returning to the step normally keeps the existing tree and selection.
                Initialize()

                'Reset the Focus
                userTablePagesTree.Focus()

                ' Updates the text next to the Next button on the parent AppWizard; this cast
                ' requires the hosting wizard to be an AppWizard.
                CType(Wizard, AppWizard).lblNextDescription.Text = "Click Next to configure the application's menu items."
                Wizard.FinishEnabled = True
            Catch ex As Exception
                DesignerUtilities2.ShowMessage(Wizard.Parent, "Application Wizard", ex.Message)
            Finally
                'Restore the default cursor
                Wizard.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds the tree from the currently selected table definitions, then applies any
        ''' pending SelectedLayoutPage request. A rebuild happens only on the first visit or when
        ''' ForceInitialize is set, and never while a rebuild is already running.
        ''' </summary>
        Private Sub Initialize()

            If Me.IsVisibleOnce AndAlso Not Me.ForceInitialize Then
                Return
            End If

            ' Re-entry can occur because InitializeTablePagesTree sets SelectedNode, which raises
            ' AfterSelect, which calls GetSelectedPageFullPath and then Initialize.
            If Initializing Then
                Return
            End If
            Initializing = True
            Try

                Dim appWizard As AppWizard = CType(Wizard, AppWizard)

                'Get the selected table definitions
                Dim selectedTableDefs As XmlTableDefinition() = appWizard.PredefinedMgr.GetSelectedTableDefinitions(appWizard.SchemaMgr)

                ' Set before the tree is built so that GetSelectedPageFullPath, called from
                ' AfterSelect during the build, does not return "" early just because this is the
                ' first visit.
                Me.IsVisibleOnce = True

                Me.InitializeTablePagesTree(selectedTableDefs)

                ' Cleared only after a successful build; if InitializeTablePagesTree throws, the
                ' Finally still releases the guard but ForceInitialize stays set, so the next
                ' Initialize tries again.
                Me.ForceInitialize = False

                'Allow validation now
                Me.ShouldValidate = True

            Finally
                Initializing = False
            End Try

            'This part of the code should come below the Initializing = False.  Otherwise the SelectPageNode will not perform the selection.
            If Me.SelectedLayoutPage IsNot Nothing AndAlso Me.SelectedLayoutPage.Trim <> "" Then
                ' Runs after the guard is released. The AfterSelect raised here therefore goes
                ' through GetSelectedPageFullPath into an Initialize that returns at once, because
                ' IsVisibleOnce is now True and ForceInitialize is False.
                SelectPageNode(Me.SelectedLayoutPage)
                Me.SelectedLayoutPage = ""
            Else
                Me.SelectedLayoutPage = ""
            End If

        End Sub

        ''' <summary>
        ''' Before the wizard leaves the step, commits pending edits of the page open in the editor.
        ''' e.Cancel is always left False, so validation never blocks navigation.
        ''' </summary>
        Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
            Try
                'Show the hourglass courser
                Wizard.Cursor = Cursors.WaitCursor

                IsValidated = True
                ' Only a page whose PagePanelProps.Changed flag is set is rebuilt; RebuildPage
                ' clears that flag after a successful build.
                If Not Me.userPagePropertiesSelection.PredefinedPage Is Nothing AndAlso Me.userPagePropertiesSelection.PredefinedPage.PagePanelProps.Changed Then
                    Me.RebuildPage(Me.userPagePropertiesSelection.PredefinedPage)
                End If

                e.Cancel = False
            Catch ex As Exception
            Finally
                'Restore the default cursor
                Wizard.Cursor = Cursors.Default
            End Try
        End Sub

#End Region

#Region "Tree Population"

        ''' <summary>
        ''' Clears and refills the tree in three folders. Each table definition that has at least
        ''' one column gets a table node, with its page nodes added beneath it in sorted order.
        ''' Afterwards the previous selection is restored by text, or the first page node is
        ''' selected instead.
        ''' </summary>
        Private Sub InitializeTablePagesTree(ByVal selectedTableDefs As XmlTableDefinition())

            Dim appWizard As AppWizard = CType(Wizard, AppWizard)
            Dim predefinedMgr As PredefinedPageManger

            ' Captured before Nodes.Clear, because clearing the tree drops the selection;
            ' SelectNode later matches it by text against the rebuilt nodes.
            Dim selectedNode As TreeNode = userTablePagesTree.SelectedNode

            'Remove all the nodes first
            userTablePagesTree.Nodes.Clear()

            ' The three folder nodes are created again on every build. The fields TablesNode,
            ' ViewsNode and QueriesNode always refer to the folders of the current tree.
            TablesNode = New TreeNode("Tables")
            userTablePagesTree.Nodes.Add(TablesNode)
            ViewsNode = New TreeNode("Views")
            userTablePagesTree.Nodes.Add(ViewsNode)
            QueriesNode = New TreeNode("Custom Queries")
            userTablePagesTree.Nodes.Add(QueriesNode)

            predefinedMgr = appWizard.PredefinedMgr

            ' A new page-path lookup is created for each build, so stale entries from the previous
            ' tree cannot be returned by GetFromNodePageCache.
            NodePageCache = New Hashtable(150, 0.75)

            Dim def As XmlTableDefinition
            Dim addedInTables As Boolean = False
            Dim addedInViews As Boolean = False
            Dim addedInQueries As Boolean = False
            Dim newTreeNode As TreeNode

            For Each def In selectedTableDefs
                ' Definitions with no columns get no node and therefore no pages.
                If def.GetColumns.Length > 0 Then

                    ' Node text is "DatabaseName.TableName", for example "Sales.Orders"; the table
                    ' node's Tag carries the definition that AddPages reads.
                    newTreeNode = New TreeNode(def.Connection.DatabaseName & "." & def.TableName)
                    newTreeNode.Tag = def

                    ' VIEW and USERVIEW go to Views, VIRTUAL goes to Custom Queries, and every
                    ' other type goes to Tables.
                    If def.Type = TABLETYPES.VIEW OrElse def.Type = TABLETYPES.USERVIEW Then
                        AddSortedNode(ViewsNode, newTreeNode)
                        addedInViews = True
                    ElseIf def.Type = TABLETYPES.VIRTUAL Then
                        AddSortedNode(QueriesNode, newTreeNode)
                        addedInQueries = True
                    Else
                        AddSortedNode(TablesNode, newTreeNode)
                        addedInTables = True
                    End If

                    AddPages(newTreeNode)
                End If
            Next

            ' Only the first non-empty folder is expanded, checked in the order Tables, Views,
            ' Queries; for example, if there are views and queries but no tables, only Views
            ' opens.
            If addedInTables Then
                TablesNode.Expand()
            ElseIf addedInViews Then
                ViewsNode.Expand()
            ElseIf addedInQueries Then
                QueriesNode.Expand()
            End If

            'Now select the selected node
            SelectNode(selectedNode)

        End Sub

        ''' <summary>
        ''' Restores a selection after a rebuild by searching the page nodes of every table node in
        ''' the order Tables, Views, Queries. If the old node was a one-to-many child, the search
        ''' matches its parent page's text and then a child with the same TableDescription.
        ''' Otherwise the search matches the old node's own text against the page node texts. When
        ''' nothing matches, or there was no previous selection, the first page node found is
        ''' selected.
        ''' </summary>
        Private Sub SelectNode(ByVal selectedNode As TreeNode)

            Dim firstNode As TreeNode = Nothing
            Dim selectedNodeIsATypicalNode As Boolean = False

            Dim otmPropertyFound As Boolean = False

            Dim selectedtableNodeText As String = ""
            Dim pageTable As TreeNode

            Dim selectedTableNodeTablePropertiesList As TablePropertiesList = Nothing

            ' A TablePropertiesList tag marks a one-to-many child; its parent is a page node, so
            ' the parent's text (such as "OrdersList.aspx") is the text to look for.
            If selectedNode IsNot Nothing AndAlso TypeOf (selectedNode.Tag) Is TablePropertiesList Then
                selectedNodeIsATypicalNode = True
                selectedTableNodeTablePropertiesList = selectedNode.Tag
                selectedtableNodeText = selectedNode.Parent.Text
            End If

            'First check Tables folder
            For Each pageTable In TablesNode.Nodes
                For Each tableproperty As TreeNode In pageTable.Nodes

                    ' Remembers the first page node of the whole tree as the fallback selection.
                    If firstNode Is Nothing Then
                        firstNode = tableproperty
                    End If

                    ' Matching ignores case, so a previously selected "OrdersList.aspx" matches a
                    ' rebuilt node "orderslist.aspx". A previously selected folder or table node
                    ' has text such as "Sales.Orders", which no page node carries, so such a
                    ' selection falls through to the fallback.
                    If selectedNode IsNot Nothing AndAlso Not selectedNodeIsATypicalNode Then
                        If BaseClasses.Utils.StringUtils.InvariantUCase(selectedNode.Text).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(tableproperty.Text)) Then
                            ' Found the node.
                            pageTable.Expand()
                            userTablePagesTree.SelectedNode = tableproperty
                            Return
                        End If

                    ElseIf selectedNode IsNot Nothing AndAlso selectedNodeIsATypicalNode Then

                        ' Both the page node and its table node are expanded so that the
                        ' reselected child is visible.
                        If selectedNodeIsATypicalNode AndAlso BaseClasses.Utils.StringUtils.InvariantUCase(selectedtableNodeText) = BaseClasses.Utils.StringUtils.InvariantUCase(tableproperty.Text) Then
                            pageTable.Expand()
                            tableproperty.Expand()

                            'expand all the child nodes
                            For Each OtmPageNode As TreeNode In tableproperty.Nodes
                                ' Children are matched by TableDescription, ignoring case; if no
                                ' child matches, the outer loops continue and may end at the
                                ' fallback selection.
                                Dim tpl As TablePropertiesList = OtmPageNode.Tag
                                If BaseClasses.Utils.StringUtils.InvariantUCase(selectedTableNodeTablePropertiesList.TableDescription) = BaseClasses.Utils.StringUtils.InvariantUCase(tpl.TableDescription) Then
                                    userTablePagesTree.SelectedNode = OtmPageNode
                                    Return
                                End If
                            Next
                        End If

                    End If
                Next

            Next

            'Views folder
            For Each pageTable In ViewsNode.Nodes
                ' Same matching as the Tables folder loop, applied to view pages.
                For Each tableproperty As TreeNode In pageTable.Nodes

                    If firstNode Is Nothing Then
                        firstNode = tableproperty
                    End If

                    If selectedNode IsNot Nothing AndAlso Not selectedNodeIsATypicalNode Then
                        If BaseClasses.Utils.StringUtils.InvariantUCase(selectedNode.Text).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(tableproperty.Text)) Then
                            ' Found the node.
                            pageTable.Expand()
                            userTablePagesTree.SelectedNode = tableproperty
                            Return
                        End If

                    ElseIf selectedNode IsNot Nothing AndAlso selectedNodeIsATypicalNode Then

                        If selectedNodeIsATypicalNode AndAlso BaseClasses.Utils.StringUtils.InvariantUCase(selectedtableNodeText) = BaseClasses.Utils.StringUtils.InvariantUCase(tableproperty.Text) Then
                            pageTable.Expand()
                            tableproperty.Expand()

                            'expand all the child nodes
                            For Each OtmPageNode As TreeNode In tableproperty.Nodes
                                Dim tpl As TablePropertiesList = OtmPageNode.Tag
                                If BaseClasses.Utils.StringUtils.InvariantUCase(selectedTableNodeTablePropertiesList.TableDescription) = BaseClasses.Utils.StringUtils.InvariantUCase(tpl.TableDescription) Then
                                    userTablePagesTree.SelectedNode = OtmPageNode
                                    Return
                                End If
                            Next
                        End If

                    End If
                Next
            Next

            'Queries folder
            For Each pageTable In QueriesNode.Nodes
                ' Same matching as the Tables folder loop, applied to custom query pages.
                For Each tableproperty As TreeNode In pageTable.Nodes

                    If firstNode Is Nothing Then
                        firstNode = tableproperty
                    End If

                    If selectedNode IsNot Nothing AndAlso Not selectedNodeIsATypicalNode Then
                        If BaseClasses.Utils.StringUtils.InvariantUCase(selectedNode.Text).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(tableproperty.Text)) Then
                            ' Found the node.
                            pageTable.Expand()
                            userTablePagesTree.SelectedNode = tableproperty
                            Return
                        End If

                    ElseIf selectedNode IsNot Nothing AndAlso selectedNodeIsATypicalNode Then

                        If selectedNodeIsATypicalNode AndAlso BaseClasses.Utils.StringUtils.InvariantUCase(selectedtableNodeText) = BaseClasses.Utils.StringUtils.InvariantUCase(tableproperty.Text) Then
                            pageTable.Expand()
                            tableproperty.Expand()

                            'expand all the child nodes
                            For Each OtmPageNode As TreeNode In tableproperty.Nodes
                                Dim tpl As TablePropertiesList = OtmPageNode.Tag
                                If BaseClasses.Utils.StringUtils.InvariantUCase(selectedTableNodeTablePropertiesList.TableDescription) = BaseClasses.Utils.StringUtils.InvariantUCase(tpl.TableDescription) Then
                                    userTablePagesTree.SelectedNode = OtmPageNode
                                    Return
                                End If
                            Next
                        End If

                    End If
                Next
            Next

            ' firstNode is a page node, so its parent is the table node, which must be expanded
            ' for the selection to be visible; if no page nodes exist, the selection stays empty.
            If firstNode IsNot Nothing Then
                firstNode.Parent.Expand()
                userTablePagesTree.SelectedNode = firstNode
            End If
        End Sub

        ''' <summary>
        ''' Indexes a page node by its destination layout page path in upper case, so lookups ignore
        ''' case. When two pages share a path, the first node added keeps the entry.
        ''' </summary>
        Private Sub AddToNodePageCache(ByVal predefinedPage As PreDefinedPageProperties, ByVal node As TreeNode)
            Dim key As String = BaseClasses.Utils.StringUtils.InvariantUCase(predefinedPage.DestinationLaoutPageFullPath)

            If Not NodePageCache.ContainsKey(key) Then
                NodePageCache.Add(key, node)
            End If
        End Sub

        ''' <summary>
        ''' Returns Nothing for a null path, for a path not in the lookup, or before the first tree
        ''' build, when NodePageCache has not yet been created.
        ''' </summary>
        Private Function GetFromNodePageCache(ByVal pageFullPath As String) As TreeNode

            If pageFullPath Is Nothing OrElse NodePageCache Is Nothing Then
                Return Nothing
            End If

            Dim key As String = BaseClasses.Utils.StringUtils.InvariantUCase(pageFullPath)
            If NodePageCache.ContainsKey(key) Then
                Return CType(NodePageCache(key), TreeNode)
            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Replaces the children of a table node with one node per page that PredefinedMgr reports
        ''' for that table. Each page node is inserted in sorted order, added to the path lookup,
        ''' and given its one-to-many children or a placeholder.
        ''' </summary>
        Private Sub AddPages(ByVal node As TreeNode)

            ' The table node is expanded here; this does not refresh pages, because AfterExpand
            ' reacts only to nodes tagged with PageTable.
            If Not node Is Nothing AndAlso Not node.IsExpanded Then
                node.Expand()
            End If

            Dim tableDef As XmlTableDefinition = Nothing
            If Not node Is Nothing Then
                tableDef = CType(node.Tag, XmlTableDefinition)
            End If

            Dim appWizard As AppWizard = CType(Wizard, AppWizard)
            Dim predefinedMgr As PredefinedPageManger = appWizard.PredefinedMgr

            Dim predefinedPage As PreDefinedPageProperties
            Dim predefinesPages As PreDefinedPageProperties() = _
                        predefinedMgr.GetTablePages(tableDef, Nothing)
            node.Nodes.Clear()
            Dim newTreeNode As TreeNode

            For Each predefinedPage In predefinesPages
                ' Page node text is the destination page name plus ".aspx", for example
                ' "OrdersList.aspx"; SelectNode and SelectPageNode compare against this text.
                newTreeNode = New TreeNode(predefinedPage.DestinationLayoutPageName & ".aspx")
                newTreeNode.Tag = New PageTable(tableDef, predefinedPage)
                AddSortedNode(node, newTreeNode)
                ' Each page node is both the tree item and the lookup target for SelectPageNode.
                Me.AddToNodePageCache(predefinedPage, newTreeNode)
                AddOneToMany(newTreeNode, predefinedPage)
            Next

        End Sub

        ''' <summary>
        ''' Syncs a page node's children with the page's one-to-many settings. Existing tagged
        ''' children are kept as they are; the child list is built only when it is empty or holds
        ''' the placeholder. With nothing configured, the page node gets no children.
        ''' </summary>
        Private Sub AddOneToMany(ByVal parentNode As TreeNode, ByVal predefinedPage As PreDefinedPageProperties)

            Dim otm As TablePropertiesList
            Dim otmNode As TreeNode

            If predefinedPage.PagePanelProps.IsOneToManyConfigured Then
                If predefinedPage.PagePanelProps.OneToManyTablePropertiesLists.Count > 0 Then
                    ' A first child without a Tag is the placeholder, so it is replaced; real
                    ' one-to-many children carry a TablePropertiesList Tag and are left unchanged.
                    If parentNode.FirstNode Is Nothing OrElse _
                        (Not parentNode.FirstNode Is Nothing AndAlso parentNode.FirstNode.Tag Is Nothing) Then
                        parentNode.Nodes.Clear()
                        For Each otm In predefinedPage.PagePanelProps.OneToManyTablePropertiesLists
                            ' Only one-to-many tables marked Selected get a child node, so two
                            ' configured lists with one selected yield one child.
                            If otm.Selected Then
                                otmNode = New TreeNode(otm.TableDescription)
                                otmNode.Tag = otm
                                parentNode.Nodes.Add(otmNode)
                            End If
                        Next
                    End If
                Else
                    ' A configured one-to-many setup with an empty list still gets one untagged
                    ' child, so the page node shows an expand glyph. Expanding it raises
                    ' AfterExpand, which reloads the page and can replace the placeholder with
                    ' real children.
                    Dim placeHolder As TreeNode = New TreeNode("PlaceHolder")
                    parentNode.Nodes.Clear()
                    parentNode.Nodes.Add(placeHolder)

                End If
            Else
                parentNode.Nodes.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Inserts a child before the first existing sibling whose upper-cased text sorts after it,
        ''' which keeps the children in order. For example, inserting "A.PARTS" among "A.ORDERS" and
        ''' "B.ITEMS" gives index 1. A child with equal text goes after its equals.
        ''' </summary>
        Private Sub AddSortedNode(ByVal parentNode As TreeNode, ByVal childNode As TreeNode)
            Dim currentTableCounter As Integer = 0
            For Each Node As TreeNode In parentNode.Nodes
                ' String.CompareTo returns 1 when the existing sibling sorts after the new child;
                ' at that point the counter holds the insert position.
                If BaseClasses.Utils.StringUtils.InvariantUCase(Node.Text).CompareTo(BaseClasses.Utils.StringUtils.InvariantUCase(childNode.Text)) = 1 Then
                    Exit For
                End If
                currentTableCounter += 1
            Next
            ' If no sibling sorts after the child, the counter equals the child count and the node
            ' is appended.
            parentNode.Nodes.Insert(currentTableCounter, childNode)
        End Sub

        ''' <summary>
        ''' Selects the page node for a full layout page path, ignoring case. It does nothing for an
        ''' empty or unknown path, or when the current selection is a one-to-many child of that same
        ''' page. Setting SelectedNode raises AfterSelect, which loads the page into the editor.
        ''' </summary>
        Public Sub SelectPageNode(ByVal pageFullPath As String)
            If pageFullPath Is Nothing Then
                Return
            End If
            If pageFullPath.Trim = "" Then
                Return
            End If

            Dim tn As TreeNode = Me.GetFromNodePageCache(pageFullPath)
            If tn Is Nothing Then
                Return
            End If

            Dim selectedTN As TreeNode = userTablePagesTree.SelectedNode

            If selectedTN IsNot Nothing Then
                ' Keeps a one-to-many child selected when the request targets its own parent page,
                ' so the user's position inside that page is not lost.
                If TypeOf (selectedTN.Tag) Is TablePropertiesList Then
                    Dim parentText As String = BaseClasses.Utils.StringUtils.InvariantUCase(selectedTN.Parent.Text)
                    If parentText = BaseClasses.Utils.StringUtils.InvariantUCase(tn.Text) Then
                        Return
                    End If
                End If
            End If

            userTablePagesTree.SelectedNode = tn
            Return

        End Sub

        ''' <summary>
        ''' Loads the clicked page into the editor. A folder or table node clears the editor and
        ''' disables preview. A page node reloads its page and refreshes its children. A one-to-many
        ''' child reloads its parent's page and finds the matching one-to-many settings by
        ''' TableDescription.
        ''' </summary>
        Private Sub userTablePagesTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles userTablePagesTree.AfterSelect

            Dim selectedNode As TreeNode = userTablePagesTree.SelectedNode
            Dim selectedTablePropsList As TablePropertiesList = Nothing

            'Show the layout page information of the parent  
            If selectedNode.Parent Is Nothing OrElse _
                selectedNode.Parent.Parent Is Nothing Then
                'if clicked on a folder or a table node then reset the selected property of the pagePropertiesSelection
                userPagePropertiesSelection.InitializeUI(Nothing, Nothing, Me.ForceInitialize)
                ContextManager.SetLayoutPageSelected(False)
                Return
            End If

            Try
                'Show the hourglass courser
                Wizard.Cursor = Cursors.WaitCursor

                Dim appWizard As AppWizard = CType(Wizard, AppWizard)

                Dim schemaMgr As SchemaManager = appWizard.SchemaMgr
                Dim predefinedMgr As PredefinedPageManger = appWizard.PredefinedMgr

                Dim pageTable As PageTable

                ' A PageTable tag means the node is a page node; any deeper node, including the
                ' placeholder, is handled by the Else branch through its parent's Tag.
                If TypeOf selectedNode.Tag Is PageTable Then
                    pageTable = CType(selectedNode.Tag, PageTable)

                    Dim refreshedPage As PreDefinedPageProperties
                    ' The page is fetched again from PredefinedMgr and stored back into the node's
                    ' PageTable, so the editor works on current data rather than the copy taken
                    ' when the tree was built.
                    refreshedPage = predefinedMgr.GetTablePage(pageTable.TableDef, pageTable.PredefinedPage.DestinationLayoutPageName, schemaMgr, True)
                    pageTable.PredefinedPage = refreshedPage

                    'Add One-To-Many placeholder or the one-to-many children nodes 
                    AddOneToMany(selectedNode, refreshedPage)

                Else
                    pageTable = CType(selectedNode.Parent.Tag, PageTable)

                    Dim refreshedPage As PreDefinedPageProperties
                    refreshedPage = predefinedMgr.GetTablePage(pageTable.TableDef, pageTable.PredefinedPage.DestinationLayoutPageName, schemaMgr, True)
                    pageTable.PredefinedPage = refreshedPage

                    Dim selectedTableProps As TablePropertiesList = CType(selectedNode.Tag, TablePropertiesList)
                    ' The lookup goes through the freshly loaded page, so the editor receives the
                    ' current TablePropertiesList instance, not the one stored in the child node's
                    ' Tag.
                    For Each tableProps As TablePropertiesList In pageTable.PredefinedPage.PagePanelProps.OneToManyTablePropertiesLists
                        If BaseClasses.Utils.StringUtils.InvariantUCase(tableProps.TableDescription).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(selectedTableProps.TableDescription)) Then
                            selectedTablePropsList = tableProps
                            Exit For
                        End If
                    Next
                End If

                'Enable the Preview Layout Page Button
                Dim SelectedPageFullPath As String = Me.GetSelectedPageFullPath()
                If SelectedPageFullPath IsNot Nothing AndAlso SelectedPageFullPath.Trim <> "" Then
                    ContextManager.SetLayoutPageSelected(True)
                Else
                    ContextManager.SetLayoutPageSelected(False)
                End If

                ' Announces the selected page by its full path; ShouldEntityChangeForceReinitalize
                ' in this class returns False for events whose sender is this step.
                RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.PageLayout, EntityChangeEventArgs.EntityAction.Selected, pageTable.PredefinedPage.DestinationLaoutPageFullPath, False)

                'Load the predefined page etc
                userPagePropertiesSelection.InitializeUI(pageTable.PredefinedPage, selectedTablePropsList, Me.ForceInitialize)

            Catch ex As Exception
                DesignerUtilities2.ShowMessage(Wizard.Parent, "Application Wizard", ex.Message)
            Finally
                'Restore the default cursor
                Wizard.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Expanding a page node reloads its page, stores it back into the node's PageTable and
        ''' rebuilds its one-to-many children. This is how a placeholder is replaced once
        ''' one-to-many tables have been selected.
        ''' </summary>
        Private Sub userTablePagesTree_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles userTablePagesTree.AfterExpand
            If TypeOf e.Node.Tag Is PageTable Then
                Try
                    'Show the hourglass courser
                    Wizard.Cursor = Cursors.WaitCursor

                    Dim appWizard As AppWizard = CType(Wizard, AppWizard)

                    Dim schemaMgr As SchemaManager = appWizard.SchemaMgr
                    Dim predefinedMgr As PredefinedPageManger = appWizard.PredefinedMgr

                    Dim pageTable As PageTable
                    Dim refreshedPage As PreDefinedPageProperties

                    pageTable = CType(e.Node.Tag, PageTable)
                    'Refresh the PreDefinedPageProp data
                    refreshedPage = predefinedMgr.GetTablePage(pageTable.TableDef, pageTable.PredefinedPage.DestinationLayoutPageName, schemaMgr, True)
                    ' Any exception from the reload is discarded here; the cursor is still
                    ' restored.
                    pageTable.PredefinedPage = refreshedPage

                    'Add One-To-Many placeholder
                    AddOneToMany(e.Node, refreshedPage)
                Catch ex As Exception
                Finally
                    'Restore the default cursor
                    Wizard.Cursor = Cursors.Default
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Sets the text color of every page node (the children of each table node in all three
        ''' folders) back to black.
        ''' </summary>
        Private Sub ResetOldDefaultStartPageNode()
            For Each tablesFolder As TreeNode In TablesNode.Nodes
                For Each node As TreeNode In tablesFolder.Nodes
                    node.ForeColor = Color.Black
                Next
            Next

            For Each viewsFolder As TreeNode In ViewsNode.Nodes
                For Each node As TreeNode In viewsFolder.Nodes
                    node.ForeColor = Color.Black
                Next
            Next

            For Each queriesFolder As TreeNode In QueriesNode.Nodes
                For Each node As TreeNode In queriesFolder.Nodes
                    node.ForeColor = Color.Black
                Next
            Next

        End Sub

#End Region

#Region "Page Reload And Rebuild Mechanism"

        ''' <summary>
        ''' Decides whether an entity change raised elsewhere in the wizard should force this step
        ''' to reinitialize. It also marks the predefined page data for reload or updates it
        ''' directly. A True result is given for All, Culture and SelectorControl, and for the
        ''' listed schema, menu, start page, page and theme types. Changes this step raised itself
        ''' and any other type give False.
        ''' </summary>
        Protected Overrides Function ShouldEntityChangeForceReinitalize(ByVal sender As Object, ByVal e As EntityChangeEventArgs) As Boolean

            Dim appWizard As AppWizard = CType(Wizard, AppWizard)

            'Event may be raised by PredefinedPage objects
            If sender Is Me Then
                'Changes by this step do not affect this step's display
                Return False

            ElseIf e.Type = EntityChangeEventArgs.EntityType.All Then
                ' Setting ShouldRefreshPredefinedMgr asks the wizard to reload the predefined page
                ' data; the flag is set for All, Culture and SelectorControl changes.
                appWizard.ShouldRefreshPredefinedMgr = True
                Return True

            ElseIf e.Type = EntityChangeEventArgs.EntityType.Culture Then
                appWizard.ShouldRefreshPredefinedMgr = True
                Return True

            ElseIf e.Type = EntityChangeEventArgs.EntityType.SelectorControl Then
                appWizard.ShouldRefreshPredefinedMgr = True
                Return True

            ElseIf e.Type = EntityChangeEventArgs.EntityType.DBServer OrElse _
                e.Type = EntityChangeEventArgs.EntityType.DBConnection OrElse _
                 e.Type = EntityChangeEventArgs.EntityType.Table OrElse _
                 e.Type = EntityChangeEventArgs.EntityType.Menu OrElse _
                 e.Type = EntityChangeEventArgs.EntityType.StartPage OrElse _
                e.Type = EntityChangeEventArgs.EntityType.PageBindings OrElse _
                e.Type = EntityChangeEventArgs.EntityType.PageLayout OrElse _
                e.Type = EntityChangeEventArgs.EntityType.Theme Then

                ' Only PageBindings, PageLayout and Table changes do work here beyond returning
                ' True; DBServer, DBConnection, Menu, StartPage and Theme changes fall through to
                ' the True result.
                Select Case e.Type

                    Case EntityChangeEventArgs.EntityType.PageBindings, _
                        EntityChangeEventArgs.EntityType.PageLayout

                        ' An added or changed page with a name refreshes just that page in
                        ' PredefinedMgr; without a name, the whole page data is marked for reload.
                        If e.Action = EntityChangeEventArgs.EntityAction.Changed _
                            OrElse e.Action = EntityChangeEventArgs.EntityAction.Added Then
                            If Not e.Name Is Nothing AndAlso e.Name.Trim <> "" Then
                                appWizard.PredefinedMgr.RefreshPages(e.Name, appWizard.SchemaMgr)
                            Else
                                appWizard.ShouldRefreshPredefinedMgr = True
                            End If

                        ElseIf e.Action = EntityChangeEventArgs.EntityAction.Deleted Then
                            appWizard.ShouldRefreshPredefinedMgr = True

                        ElseIf e.Action = EntityChangeEventArgs.EntityAction.Renamed Then
                            If Not e.Name Is Nothing AndAlso e.Name.Trim <> "" Then

                                Dim originalLathName As String = ""
                                ' For a rename, e.Name holds the old and new values joined by
                                ' "<>", for example "A<>B", which gives names(0) = "A" and
                                ' names(1) = "B".
                                Dim names As String() = Split(e.Name, "<>")
                                appWizard.PredefinedMgr.RenamePage(names(0), names(1), originalLathName)
                            End If

                            appWizard.ShouldRefreshPredefinedMgr = True
                        End If

                    Case EntityChangeEventArgs.EntityType.All
                        If Not e.Name Is Nothing AndAlso e.Name.Trim <> "" Then
                            appWizard.PredefinedMgr.RefreshPages(e.Name, appWizard.SchemaMgr)
                        Else
                            appWizard.ShouldRefreshPredefinedMgr = True
                        End If

                    Case EntityChangeEventArgs.EntityType.Table
                        If e.Action = EntityChangeEventArgs.EntityAction.Changed Then
                            'Only for Virtual table we need to reload the page      
                            If Not e.Name Is Nothing AndAlso e.Name.Trim <> "" Then
                                Dim connectionName As String
                                Dim tableName As String
                                ' For a table change, e.Name is split by SplitConnectionTable into
                                ' a connection name and a table name, and both must be non-blank
                                ' before the definition is looked up.
                                Dim connAndTable As String() = SplitConnectionTable(e.Name)
                                connectionName = connAndTable(0)
                                tableName = connAndTable(1)

                                If connectionName IsNot Nothing AndAlso connectionName.Trim <> "" AndAlso tableName IsNot Nothing AndAlso tableName.Trim <> "" Then
                                    Dim tableDef As XmlTableDefinition = appWizard.SchemaMgr.GetCurrentlyLinkedTableDefinition(tableName, connectionName)

                                    If Not tableDef Is Nothing Then
                                        ' Only custom query (VIRTUAL) definitions have their pages
                                        ' rebuilt immediately.
                                        If tableDef.Type = TABLETYPES.VIRTUAL Then
                                            appWizard.PredefinedMgr.RebuildPages(tableDef, appWizard.SchemaMgr)
                                        End If
                                    End If

                                End If
                            End If
                        End If

                        ' Every Table change, whatever its action, also marks the page data and
                        ' the schema for reload.
                        appWizard.ShouldRefreshPredefinedMgr = True

                        'New table should force refresh
                        appWizard.SchemaMgr.IsNeedsRefresh = True

                End Select

                Return True

            End If

            Return False

        End Function

#End Region

#Region "Rebuild the page changes made by the user"

        'Rebuilds the page if it has changed
        Private Sub RebuildPage(ByVal predefinedPage As PreDefinedPageProperties)

            ' Rebuilds the generated files of one page from its edited settings. It does nothing
            ' for Nothing, for an unchanged page, or for a read-only page. Button URLs are
            ' reloaded first so that only the actions the user selected are built. After a
            ' successful build the Changed flag is cleared. A failure is reported to the user, and
            ' the page-change events are raised in either case.
            If predefinedPage Is Nothing Then
                Return
            End If

            If Not predefinedPage.PagePanelProps.Changed Then
                'No changes were made to the page so dont rebuild it
                Return
            End If

            ' Read-only pages keep Changed set, because the flag is cleared only after a
            ' successful build.
            If predefinedPage.IsReadOnly Then
                Return
            End If

            Dim appWizard As AppWizard = CType(Wizard, AppWizard)

            Try
                'When you rebuild the page, reload the button actions so that only those are shown that users have selected
                appWizard.PredefinedMgr.InitializeButtonUrls(predefinedPage)

                'Just build the page for the currently selected node on the treeview
                Dim statusManager As New PreDefinedPageBuilder(predefinedPage, False, Nothing)
                ' If Process throws, the Changed reset below is skipped, so the next validation or
                ' lost focus tries the rebuild again.
                statusManager.Process()

                'Right now we set the Changed property of the predefinepage to true everytime user changes something.
                'Here predefined page is rebuilt based on the Changed property so we need to reset it to false after rebuiling the page
                predefinedPage.PagePanelProps.Changed = False
            Catch ex As Exception
                DesignerUtilities2.ShowMessage(Wizard.Parent, "Application Wizard", "Failed to rebuild page " & predefinedPage.DestinationLayoutPageName & ".aspx. " & ex.Message)
            Finally
                'After the rebuild raise the entity change
                RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.PageBindings, EntityChangeEventArgs.EntityAction.Changed, "", False)
                ' Both events carry an empty name; when such an event reaches
                ' ShouldEntityChangeForceReinitalize from another sender, the empty name marks the
                ' whole predefined page data for reload rather than a single page.
                RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.PageLayout, EntityChangeEventArgs.EntityAction.Changed, "", False)
            End Try
        End Sub

        Protected Overrides Sub SuccessfulProcessingCleanup()
        End Sub

        ''' <summary>
        ''' Commits pending edits for the selected page: for a page node its own page, for a
        ''' one-to-many child its parent's page. It does nothing when no node is selected or the
        ''' selection is a folder or table node.
        ''' </summary>
        Public Overrides Sub SaveCurrentChanges()

            If Me.userTablePagesTree Is Nothing Then
                Return
            End If

            Dim selectedNode As TreeNode = Me.userTablePagesTree.SelectedNode

            If selectedNode Is Nothing Then
                Return
            End If

            ' A node with no parent is a folder and a node with no grandparent is a table node;
            ' neither has a page to save.
            If selectedNode.Parent Is Nothing OrElse selectedNode.Parent.Parent Is Nothing Then
                Return
            End If

            Dim pageTable As PageTable
            If TypeOf selectedNode.Tag Is PageTable Then
                pageTable = CType(selectedNode.Tag, PageTable)
            Else
                pageTable = CType(selectedNode.Parent.Tag, PageTable)
            End If

            RebuildPage(pageTable.PredefinedPage)

        End Sub

        ''' <summary>
        ''' Leaving the step by focus change also commits pending edits of the selected page.
        ''' </summary>
        Protected Sub step_OnLostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
            Me.SaveCurrentChanges()

        End Sub

#End Region

        ''' <summary>
        ''' To handle the Enter/Return key press for MoveUp action
        ''' </summary>
        Public Sub GenericEnterHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles pnlMainContent.KeyDown, pnlTablePropsContents.KeyDown, userPagePropertiesSelection.KeyDown, lblStepDescription1.KeyDown, userDescriptionInfo1.KeyDown, pnlStepDescription1.KeyDown, pnlTree.KeyDown, userTablePagesTree.KeyDown, spContent.KeyDown, _
                                                        userStepDescriptionTip.KeyDown, MyBase.KeyDown

            ' Enter in any of the listed controls moves the wizard forward; marking it handled
            ' stops the key from reaching the control's own processing.
            If e.KeyCode = Keys.Enter Then
                OnNext()
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Returns the destination layout page path for the selected page node or one-to-many
        ''' child, and "" for a folder, table or placeholder node, for no selection, and before the
        ''' step has been shown. Outside a tree build it first runs Initialize, so a pending forced
        ''' rebuild happens before the path is read.
        ''' </summary>
        Public Function GetSelectedPageFullPath() As String

            'If the user clicked on the Page Preview Buttons before visiting this step then make sure the predfinedPages are loaded/initialized
            'properly. Otherwise this code throws a Null ref exception and the application crashes.
            If Not Me.IsVisibleOnce Then
                Return ""
            End If
            Dim appWizard As AppWizard = CType(Wizard, AppWizard)
            appWizard.RefreshObjects()

            ' While a tree build is running, the call to Initialize is skipped; this is what stops
            ' AfterSelect during the build from starting a second build.
            If Not Me.Initializing Then
                Me.Initialize()
            End If

            Dim selectedNode As TreeNode = userTablePagesTree.SelectedNode
            Dim predefinedPage As PreDefinedPageProperties = Nothing
            If Not selectedNode Is Nothing Then
                If TypeOf selectedNode.Tag Is PageTable Then
                    predefinedPage = CType(selectedNode.Tag, PageTable).PredefinedPage
                ElseIf TypeOf selectedNode.Tag Is TablePropertiesList Then
                    ' A one-to-many child reports the path of its parent page.
                    predefinedPage = CType(selectedNode.Parent.Tag, PageTable).PredefinedPage
                End If
                If Not predefinedPage Is Nothing Then
                    Return predefinedPage.DestinationLaoutPageFullPath
                End If
            End If
            Return ""
        End Function


        ''' <summary>
        ''' Folder nodes of the current tree, created again by each InitializeTablePagesTree and
        ''' walked by SelectNode and ResetOldDefaultStartPageNode.
        ''' </summary>
        Dim TablesNode As TreeNode
        Dim ViewsNode As TreeNode
        Dim QueriesNode As TreeNode

        ''' <summary>
        ''' Maps an upper-cased destination layout page path to its page node for the current tree;
        ''' it is created by InitializeTablePagesTree and filled by AddToNodePageCache.
        ''' </summary>
        Dim NodePageCache As Hashtable

    End Class


End Namespace
