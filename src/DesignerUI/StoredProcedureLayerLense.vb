Imports TelescopeShared

Namespace DesignerUI
    ''' <summary>
    ''' Lens for the generated stored procedures. At depth 1 it lists the .sql files of the
    ''' StoredProcedures folder, grouped by table; depth 0 shows an empty tree.
    ''' </summary>
    Public Class StoredProcedureLayerLense
        Inherits LayerLense

#Region " Public Interface "

        ''' <summary>
        ''' The constructor only forwards its arguments to the base class. The Settings object that
        ''' PopulateTree reads and writes is not declared in this class.
        ''' </summary>
        Public Sub New(ByVal settings As TelescopeSettings, ByVal sharedLenses As SharedLenseCollection)
            MyBase.New(settings, sharedLenses)
        End Sub

#End Region

#Region " Public Interface "

        ''' <summary>
        ''' PopulateTree returns True once the depth-1 tree has been built. That includes the
        ''' unlicensed case and the missing-directory case, where only the top node is shown. It
        ''' returns False at depth 0, for an empty StoredProcedures folder, for any depth other than
        ''' 0 or 1, and when it falls back to depth 0. The optional selection parameters are not
        ''' read anywhere in this body.
        ''' </summary>
        Public Overrides Function PopulateTree(ByVal tree As System.Windows.Forms.TreeView, Optional ByVal nodeTextToSelect As String = Nothing, Optional ByVal nodeTypeToSelect As NodeTypes = NodeTypes.Invalid) As Boolean

            ' The flag starts False, so a depth outside 0 and 1 matches no Case and returns False.
            ' That path still runs the selection, prefix and ExpandAll steps after the Try.
            Dim bPopulated As Boolean = False

            ' The Finally block is empty, so any exception, such as the Substring one on short
            ' file names, propagates to the caller. It also skips every step after End Try.
            Try

                ' Only depths 0 and 1 are handled, and there is no Case Else.
                Select Case Settings.MagnificationDepth
                    Case 0
                        ' Marking the tree as selected skips the selection step below. The early
                        ' Return also skips the prefix and ExpandAll steps.
                        tree.Nodes.Clear()
                        Settings.IsTreeSelected = True
                        Return False
                    Case 1

                        ' Check if app can have stored procedures
                        Dim bCanAppHaveStoredProcedures As Boolean = Designer.DesignerContext.ShouldGenerateAnyStoredProcedures()

                        ' When the application generates no stored procedures, this goes straight
                        ' to the warning fallback at the bottom. The directory is then never
                        ' checked.
                        If (bCanAppHaveStoredProcedures) Then
                            ' The folder path is built by plain concatenation with a backslash. It
                            ' is used both for building the tree and in the not-built branch.
                            Dim pathToStoredProcedureDir As String = Designer.ApplicationFunctions.GetApplicationDirectory() & "\StoredProcedures"

                            ' The tree is cleared and rebuilt from disk on every call. Nodes from
                            ' an earlier population are never reused.
                            If Not Settings.NeedToBuildApplication Then
                                ' build the store procedures tree inside the directory
                                tree.Nodes.Clear()
                                ' The top node has no value and no tag. It is the parent of every
                                ' table folder, and IsNodePresentInTree can also match it by its
                                ' text.
                                Dim storedProcedureNode As TelescopeTreeNode = New TelescopeTreeNode("Stored Procedures", NodeTypes.StoredProceduresLayer, Nothing, Nothing)

                                storedProcedureNode.ImageIndex = NodeTreeBase.IconIndices.storedProceduresLayerIcon
                                storedProcedureNode.SelectedImageIndex = NodeTreeBase.IconIndices.storedProceduresLayerIcon

                                ' The top node is added before the license and directory checks,
                                ' so it shows even when nothing below it is listed.
                                tree.Nodes.Add(storedProcedureNode)

                                ' Without the license feature, only the empty top node is shown
                                ' and the call still reports success.
                                If (Designer.Licensing.LicenseManager.IsFeatureEnabled(Designer.Licensing.LicenseManager.Features.StoredProcedure)) Then
                                    ' check wether there is a directory
                                    If System.IO.Directory.Exists(pathToStoredProcedureDir) Then
                                        ' Pick all the files inside the directory
                                        Dim storedProcedureFiles() As String = System.IO.Directory.GetFiles(pathToStoredProcedureDir)
                                        ' This counts all files, not only .sql ones. A folder
                                        ' holding only other files passes this test, yields just
                                        ' the top node and still returns True.
                                        If storedProcedureFiles.Length > 0 Then
                                            Dim curFile As String
                                            Dim shortFilename As String
                                            Dim nodeName, shortNodeName, tempContent As String
                                            Dim isItAPSPHash As Boolean
                                            Dim curSPHsahKey As TelescopeTreeNode
                                            Dim bDoesKeyExist As Boolean

                                            ' Folders and procedure nodes appear in the order
                                            ' Directory.GetFiles returns the files. This code does
                                            ' not sort them.
                                            For Each curFile In storedProcedureFiles
                                                ' The name is taken after the last backslash. If
                                                ' there is no backslash, LastIndexOf gives -1 and
                                                ' the whole string is kept.
                                                shortFilename = curFile.Substring(curFile.LastIndexOf("\") + 1)
                                                ' The flag is reset for each file, so one file's
                                                ' suffix match never carries over to the next.
                                                isItAPSPHash = False

                                                ' String.EndsWith with one argument is
                                                ' case-sensitive, so a file ending in ".SQL" is
                                                ' skipped entirely.
                                                If shortFilename.EndsWith(".sql") Then
                                                    ' Replace removes every ".sql" in the name, not only
                                                    ' the trailing one. For example, "a.sqlb.sql"
                                                    ' becomes "ab".
                                                    nodeName = shortFilename.Replace(".sql", "")

                                                    ' File names are expected to start with one
                                                    ' character followed by the application name. With
                                                    ' application "Shop", "pShopOrdersGetList.sql" gives
                                                    ' "OrdersGetList". A name shorter than the
                                                    ' application name plus one throws, and the
                                                    ' exception leaves this method.
                                                    shortNodeName = nodeName.Substring(Designer.ApplicationFunctions.GetApplicationName().Length + 1)

                                                    ' The "p" test is case-sensitive. Stripping the
                                                    ' known suffix leaves the table name, so
                                                    ' "OrdersGetList" becomes "Orders".
                                                    If shortFilename.StartsWith("p") Then
                                                        ' The first suffix that matches in this chain wins,
                                                        ' and only one suffix is removed. A table whose own
                                                        ' name ends in a suffix keeps it: "ItemAddAdd" gives
                                                        ' the folder "ItemAdd".
                                                        If shortNodeName.EndsWith("Add") Then
                                                            ' For "OrdersAdd", the length is 9 minus 3, so
                                                            ' Substring(0, 6) gives "Orders".
                                                            shortNodeName = shortNodeName.Substring(0, shortNodeName.Length - "Add".Length)
                                                            isItAPSPHash = True
                                                        ElseIf shortNodeName.EndsWith("DeleteRecords") Then
                                                            ' For "OrdersDeleteRecords", the length is 19 minus
                                                            ' 13, giving "Orders". A name ending in
                                                            ' "DeleteRecords" does not end in "Delete", so this
                                                            ' branch and the next never compete.
                                                            shortNodeName = shortNodeName.Substring(0, shortNodeName.Length - "DeleteRecords".Length)
                                                            isItAPSPHash = True
                                                        ElseIf shortNodeName.EndsWith("Delete") Then
                                                            shortNodeName = shortNodeName.Substring(0, shortNodeName.Length - "Delete".Length)
                                                            isItAPSPHash = True
                                                        ElseIf shortNodeName.EndsWith("DrillDown") Then
                                                            ' For "OrdersDrillDown", the length is 15 minus 9,
                                                            ' giving "Orders".
                                                            shortNodeName = shortNodeName.Substring(0, shortNodeName.Length - "DrillDown".Length)
                                                            isItAPSPHash = True
                                                        ElseIf shortNodeName.EndsWith("Export") Then
                                                            shortNodeName = shortNodeName.Substring(0, shortNodeName.Length - "Export".Length)
                                                            isItAPSPHash = True
                                                        ElseIf shortNodeName.EndsWith("GetList") Then
                                                            ' For "OrdersGetList", the length is 13 minus 7,
                                                            ' giving "Orders". The same table therefore shares
                                                            ' one folder with "OrdersAdd" and "OrdersUpdate".
                                                            shortNodeName = shortNodeName.Substring(0, shortNodeName.Length - "GetList".Length)
                                                            isItAPSPHash = True
                                                        ElseIf shortNodeName.EndsWith("GetStats") Then
                                                            shortNodeName = shortNodeName.Substring(0, shortNodeName.Length - "GetStats".Length)
                                                            isItAPSPHash = True
                                                        ElseIf shortNodeName.EndsWith("Get") Then
                                                            ' A plain "Get" suffix is tested after "GetList" and
                                                            ' "GetStats". "OrdersGet" gives "Orders", and
                                                            ' neither longer name ends in "Get".
                                                            shortNodeName = shortNodeName.Substring(0, shortNodeName.Length - "Get".Length)
                                                            isItAPSPHash = True
                                                        ElseIf shortNodeName.EndsWith("Update") Then
                                                            shortNodeName = shortNodeName.Substring(0, shortNodeName.Length - "Update".Length)
                                                            ' If no suffix matches, the flag stays False even
                                                            ' for a "p" file. The file is then handled by the
                                                            ' text scan below, and its folder name is taken from
                                                            ' the untrimmed name.
                                                            isItAPSPHash = True
                                                        End If
                                                    End If

                                                    ' Files without a known suffix strip only the
                                                    ' application name's length. Their procedures are
                                                    ' found by scanning the file text below.
                                                    If Not isItAPSPHash Then
                                                        shortNodeName = nodeName.Substring(Designer.ApplicationFunctions.GetApplicationName().Length)
                                                    End If

                                                    ' Both values are reset per file. After a For Each
                                                    ' with no match, VB leaves the loop variable on the
                                                    ' last child it visited, so only bDoesKeyExist, not
                                                    ' curSPHsahKey, tells whether a folder was found.
                                                    curSPHsahKey = Nothing
                                                    bDoesKeyExist = False
                                                    ' Groups are matched by Value, case-sensitively, so
                                                    ' every file of one table lands in the same folder
                                                    ' node.
                                                    For Each curSPHsahKey In storedProcedureNode.Nodes
                                                        ' Each child of the top node is read as a
                                                        ' TelescopeTreeNode. Every child added here is a
                                                        ' folder node, so the cast holds.
                                                        If curSPHsahKey.Value = shortNodeName Then
                                                            bDoesKeyExist = True
                                                            ' Exit For leaves curSPHsahKey on the matching
                                                            ' folder, and the node-adding code below uses it.
                                                            Exit For
                                                        End If
                                                    Next

                                                    ' A folder is created even when the file later
                                                    ' yields no procedure node, so an empty folder can
                                                    ' appear.
                                                    If Not bDoesKeyExist Then
                                                        ' The folder's text and value are both the table
                                                        ' name. The value is what the match above compares
                                                        ' against for later files.
                                                        curSPHsahKey = New TelescopeTreeNode(shortNodeName, NodeTypes.Folder, shortNodeName, Nothing)
                                                        curSPHsahKey.ImageIndex = NodeTreeBase.IconIndices.folderIcon
                                                        curSPHsahKey.SelectedImageIndex = NodeTreeBase.IconIndices.folderIcon
                                                        ' New folders are appended, so folder order follows
                                                        ' the order in which each table's first file is
                                                        ' reached.
                                                        storedProcedureNode.Nodes.Add(curSPHsahKey)
                                                    End If

                                                    ' A file whose name carried a known suffix always
                                                    ' gets exactly one node, without its text being
                                                    ' read.
                                                    If isItAPSPHash Then
                                                        Dim myNode As TelescopeTreeNode
                                                        ' The node text is the file name without ".sql", and
                                                        ' its value is the file path.
                                                        myNode = New TelescopeTreeNode(nodeName, NodeTypes.StoredProcedures, curFile, Nothing)
                                                        myNode.ImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                        myNode.SelectedImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                        ' The node goes under the folder found or created
                                                        ' just above, never directly under the top node.
                                                        curSPHsahKey.Nodes.Add(myNode)
                                                    Else
                                                        ' One file may hold several procedures. Each marker
                                                        ' found adds a node pointing at the same file.
                                                        tempContent = Designer.CommonUtils.ReadTextFile(curFile)
                                                        ' Each marker check is an independent,
                                                        ' case-sensitive substring search on the whole file
                                                        ' text. The order of the checks only sets the order
                                                        ' of the child nodes, and "PROCEDURE AddRecords"
                                                        ' would also match this one.
                                                        If tempContent.IndexOf("PROCEDURE AddRecord") >= 0 Then
                                                            Dim addUpdateNode As TelescopeTreeNode
                                                            ' Node texts here are fixed marker names, so several
                                                            ' tables can each have a "GetList" node. Because
                                                            ' IsNodePresentInTree matches by text, those nodes
                                                            ' look alike to the selection step.
                                                            addUpdateNode = New TelescopeTreeNode("AddRecord", NodeTypes.StoredProcedures, curFile, Nothing)
                                                            addUpdateNode.ImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            addUpdateNode.SelectedImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            curSPHsahKey.Nodes.Add(addUpdateNode)
                                                        End If
                                                        ' Removing "PROCEDURE DeleteRecords" first keeps the
                                                        ' longer marker from satisfying the shorter search.
                                                        ' A file holding both markers still gets both nodes.
                                                        If tempContent.Replace("PROCEDURE DeleteRecords", "").IndexOf("PROCEDURE DeleteRecord") >= 0 Then
                                                            Dim addUpdateNode As TelescopeTreeNode
                                                            addUpdateNode = New TelescopeTreeNode("DeleteRecord", NodeTypes.StoredProcedures, curFile, Nothing)
                                                            addUpdateNode.ImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            addUpdateNode.SelectedImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            curSPHsahKey.Nodes.Add(addUpdateNode)
                                                        End If
                                                        ' The DeleteRecord check above ignores
                                                        ' "PROCEDURE DeleteRecords", so a file holding only
                                                        ' DeleteRecords gets no DeleteRecord node.
                                                        If tempContent.IndexOf("PROCEDURE DeleteRecords") >= 0 Then
                                                            Dim addUpdateNode As TelescopeTreeNode
                                                            addUpdateNode = New TelescopeTreeNode("DeleteRecords", NodeTypes.StoredProcedures, curFile, Nothing)
                                                            addUpdateNode.ImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            addUpdateNode.SelectedImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            curSPHsahKey.Nodes.Add(addUpdateNode)
                                                        End If
                                                        ' Each found marker adds a node whose value is the
                                                        ' same file path, so several nodes can open one
                                                        ' file.
                                                        If tempContent.IndexOf("PROCEDURE DrillDown") >= 0 Then
                                                            Dim addUpdateNode As TelescopeTreeNode
                                                            addUpdateNode = New TelescopeTreeNode("DrillDown", NodeTypes.StoredProcedures, curFile, Nothing)
                                                            addUpdateNode.ImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            addUpdateNode.SelectedImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            curSPHsahKey.Nodes.Add(addUpdateNode)
                                                        End If
                                                        If tempContent.IndexOf("PROCEDURE Export") >= 0 Then
                                                            Dim addUpdateNode As TelescopeTreeNode
                                                            addUpdateNode = New TelescopeTreeNode("Export", NodeTypes.StoredProcedures, curFile, Nothing)
                                                            addUpdateNode.ImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            addUpdateNode.SelectedImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            curSPHsahKey.Nodes.Add(addUpdateNode)
                                                        End If
                                                        ' This marker is found anywhere in the text,
                                                        ' including comments inside the SQL.
                                                        If tempContent.IndexOf("PROCEDURE GetList") >= 0 Then
                                                            Dim addUpdateNode As TelescopeTreeNode
                                                            addUpdateNode = New TelescopeTreeNode("GetList", NodeTypes.StoredProcedures, curFile, Nothing)
                                                            addUpdateNode.ImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            addUpdateNode.SelectedImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            curSPHsahKey.Nodes.Add(addUpdateNode)
                                                        End If
                                                        ' "PROCEDURE GetRecords" would also satisfy this
                                                        ' search, since IndexOf matches a prefix of the
                                                        ' longer word.
                                                        If tempContent.IndexOf("PROCEDURE GetRecord") >= 0 Then
                                                            Dim addUpdateNode As TelescopeTreeNode
                                                            addUpdateNode = New TelescopeTreeNode("GetRecord", NodeTypes.StoredProcedures, curFile, Nothing)
                                                            addUpdateNode.ImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            addUpdateNode.SelectedImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            curSPHsahKey.Nodes.Add(addUpdateNode)
                                                        End If
                                                        If tempContent.IndexOf("PROCEDURE GetStats") >= 0 Then
                                                            Dim addUpdateNode As TelescopeTreeNode
                                                            addUpdateNode = New TelescopeTreeNode("GetStats", NodeTypes.StoredProcedures, curFile, Nothing)
                                                            addUpdateNode.ImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            addUpdateNode.SelectedImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            curSPHsahKey.Nodes.Add(addUpdateNode)
                                                        End If
                                                        ' This is the last marker checked. A file with none
                                                        ' of the markers is left with its folder only.
                                                        If tempContent.IndexOf("PROCEDURE UpdateRecord") >= 0 Then
                                                            Dim addUpdateNode As TelescopeTreeNode
                                                            addUpdateNode = New TelescopeTreeNode("UpdateRecord", NodeTypes.StoredProcedures, curFile, Nothing)
                                                            addUpdateNode.ImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            addUpdateNode.SelectedImageIndex = NodeTreeBase.IconIndices.storedProcedureIcon
                                                            curSPHsahKey.Nodes.Add(addUpdateNode)
                                                        End If
                                                    End If

                                                End If

                                            Next

                                        Else
                                            ' An empty folder returns False here, and the
                                            ' selection, prefix and ExpandAll steps after the Try
                                            ' are skipped.
                                            Return False
                                        End If
                                    End If
                                    ' This is also reached when the directory does not exist. The
                                    ' tree then holds only the top node, and the call reports
                                    ' True.
                                    bPopulated = True
                                End If
                            Else
                                ' This Layer cannot be shown before the application is built
                                If System.IO.Directory.Exists(pathToStoredProcedureDir) Then
                                    ' Both branches of this check show the same warning, so the
                                    ' directory's existence does not change what happens here.
                                    tree.Visible = True
                                    MessageBox.Show("This information is not available until the application is built.", "Application Not Built", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                                    ' The tree is left hidden after the warning. Nothing later in
                                    ' this method makes it visible again.
                                    tree.Visible = False
                                Else
                                    tree.Visible = True
                                    MessageBox.Show("This information is not available until the application is built.", "Application Not Built", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                                    tree.Visible = False
                                End If

                                ' Depth 0 clears the tree and marks it selected, so this call
                                ' returns False with an empty tree.
                                Settings.MagnificationDepth = 0
                                ' The recursive call returns False at the depth-0 Return. This
                                ' outer call then skips selection, because IsTreeSelected is now
                                ' True, but still runs AddPrefixToTopNode and ExpandAll on the
                                ' empty tree. MagnificationDepth stays 0 afterwards.
                                bPopulated = PopulateTree(tree)

                            End If

                        Else

                            ' Same fallback as an unbuilt application: warn, drop to depth 0 and
                            ' return False.
                            MessageBox.Show("There is no stored procedures generated for this application.", "Stored Procedures Not Generated", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                            ' Unlike the not-built branch, this path leaves the tree's visibility
                            ' unchanged.
                            Settings.MagnificationDepth = 0
                            bPopulated = PopulateTree(tree)

                        End If

                End Select

            Finally


            End Try

            ' This runs after every path that does not return early, including depths other than 0
            ' and 1.
            If Not Settings.IsTreeSelected Then
                Dim node As TelescopeTreeNode

                ' The remembered node is looked up per magnification depth, so each depth keeps
                ' its own previous selection.
                node = Settings.GetPreviouslySelectedNodeAtThisLevel(Settings.MagnificationDepth)
                ' GetNodeCount(False) counts only direct children. A remembered folder or top node
                ' therefore falls through to the first-leaf selection instead of being reselected.
                If Not IsNothing(node) AndAlso node.GetNodeCount(False) <= 0 Then
                    ' The presence test is by text only, so a remembered "GetList" node can be
                    ' matched by a same-named node in another table's folder.
                    If Me.IsNodePresentInTree(tree, node) Then
                        ' Unlike the presentation lens, no value or type is passed here, only the
                        ' node text.
                        Lense.SelectThisNode(CType(tree.TopNode, TelescopeTreeNode), node.Text, "", NodeTypes.Invalid)
                        ' This records the remembered node object itself in Settings, not the node
                        ' found in the freshly rebuilt tree.
                        Settings.SetTreeSelection(node)
                    Else
                        ' This is reached when the remembered leaf no longer exists in the rebuilt
                        ' tree.
                        SelectFirstLeafNodeByVal(tree)
                    End If
                Else
                    ' This is reached when nothing was remembered for this depth or the remembered
                    ' node has children.
                    SelectFirstLeafNodeByVal(tree)
                End If
            End If

            ' The prefix is added after selection, so selection searches the node texts as they
            ' were built above.
            Settings.AddPrefixToTopNode(tree)
            ' Every table folder is expanded, so all procedure nodes are visible without any user
            ' action.
            tree.ExpandAll()

            Return bPopulated
        End Function


        ''' <summary>
        ''' Matches by text only, so two procedure nodes with the same text count as one.
        ''' </summary>
        Private Function IsNodePresentInTree(ByVal tree As System.Windows.Forms.TreeView, ByVal node As TelescopeTreeNode) As Boolean

            Dim foundNode, startNode As TelescopeTreeNode

            ' The search starts from the TopNode that PopulateTree has just rebuilt.
            startNode = CType(tree.TopNode, TelescopeTreeNode)

            '' Find the node in the serverControls node
            foundNode = Lense.FindNodeByText(startNode, node.Text)

            ' The result depends only on whether FindNodeByText returned a node. The node's type
            ' and value are never compared.
            If IsNothing(foundNode) Then
                Return False

            Else
                Return True
            End If

        End Function

        ''' <summary>
        ''' Writes the feature message only when the feature is enabled; otherwise the browser is
        ''' left unchanged.
        ''' </summary>
        Public Overrides Sub ShowDescription(ByVal browser As AxSHDocVw.AxWebBrowser)

            ' If the stored procedure feature is enabled then show its message
            If Designer.Licensing.LicenseManager.IsFeatureEnabled(Designer.Licensing.LicenseManager.Features.StoredProcedure) Then

                ' The text comes from the license manager for the StoredProcedure feature, not
                ' from this lens.
                Dim description As String = Designer.Licensing.LicenseManager.FeatureMessage(Designer.Licensing.LicenseManager.Features.StoredProcedure)
                ' The message is written into the given browser control through the main form's
                ' helper. When the feature is disabled, the browser keeps whatever it showed
                ' before.
                Main.MainForm.WriteToIEDoc(browser, description)
            End If

        End Sub

#End Region

    End Class
End Namespace
