' Builds the designer's presentation-layer tree views from the application directory and from
' parsed code files. At magnification depth 1 it walks the application's folders and lists the
' HTML pages that have a page class behind them. At depth 2 it parses the current code-behind file
' and the related controls file, then shows their classes under one grouping node. The shared
' Settings object supplies the depth, build state, file paths and the remembered selection.
' PopulateTree chooses between the two builders and then restores a selection: the remembered leaf
' if it is still present, otherwise the first leaf.
Imports GalvaVik.Designer
Imports GalvaVik.Designer.SharedLenses
Imports TelescopeShared

Namespace DesignerUI
    ''' <summary>
    ''' Tree lens for the presentation layer; all tree building goes through PopulateTree, and the
    ''' other members are its helpers.
    ''' </summary>
    Public Class PresentationLayerLense
        Inherits LayerLense

#Region " Public Interface "

        Public Sub New(ByVal settings As TelescopeSettings, ByVal sharedLenses As SharedLenseCollection)
            ' Settings and the shared lenses are held by the base class; this class reads them
            ' through Settings and SharedLenses.
            MyBase.New(settings, sharedLenses)
        End Sub

#End Region

#Region " Private Interface "

        ''' <summary>
        ''' Builds a new connection manager over the application directory on every call, so the
        ''' list reflects the directory contents at that moment.
        ''' </summary>
        Private Function GetDatabasesInApp() As ArrayList

            '' get the database connection infos
            Dim connectionMngr As New Designer.DatabaseConnectionManager(ApplicationFunctions.GetApplicationDirectory(), Designer.DatabaseConnectionManager.RetrievalType.ByDirectory)

            Return connectionMngr.GetArrayList()

        End Function

        ''' <summary>
        ''' Returns the database name used as a folder prefix for the linked table whose name
        ''' matches tableName, ignoring case, or "" when no linked table matches or the matched
        ''' table has no connection value.
        ''' </summary>
        Private Function GetDatabaseOfTable(ByVal databaseList As ArrayList, ByVal tableName As String) As String

            Dim dbString As String
            Dim tableDef As Designer.SchemaManagement.XmlTableDefinition
            Dim tableDefs() As Designer.SchemaManagement.XmlTableDefinition

            Dim tableNameToMatch As String
            Dim connInfo As BaseClasses.Configuration.DatabaseConnection

            ' The True argument is passed straight to GetLinkedTables; the first table definition
            ' whose name matches decides the result, and later duplicates are ignored.
            tableDefs = ApplicationFunctions.GetLinkedTables(True)

            For Each tableDef In tableDefs
                tableNameToMatch = tableDef.TableName
                dbString = tableDef.ConnectionName
                ' Table definitions with no name are skipped instead of compared, because ToUpper
                ' would fail on a null reference.
                If (Not IsNothing(tableNameToMatch)) AndAlso tableNameToMatch.ToUpper(System.Globalization.CultureInfo.InvariantCulture).Equals(tableName.ToUpper(System.Globalization.CultureInfo.InvariantCulture)) Then
                    If (Not IsNothing(dbString)) Then
                        ' this is something of a hack. we should instead change the serialized dbref in the html file to a db id.
                        ' right now, it is a connection string.
                        Dim i As Integer = 0
                        Dim matchName As String = Nothing
                        ' The stored value is a connection string, so each known database name is
                        ' looked for inside it, ignoring case. The longest list entry whose name
                        ' occurs anywhere in the string wins. With entries "Sales" then "SalesDb"
                        ' and a string holding "Database=SalesDb", the result is "SalesDb".
                        Do While (i < databaseList.Count)
                            connInfo = CType(databaseList(i), BaseClasses.Configuration.DatabaseConnection)
                            If (dbString.ToUpper(System.Globalization.CultureInfo.InvariantCulture).IndexOf(connInfo.DatabaseName.ToUpper(System.Globalization.CultureInfo.InvariantCulture)) >= 0) AndAlso (IsNothing(matchName) OrElse connInfo.DatabaseName.Length > matchName.Length) Then
                                matchName = connInfo.DatabaseName
                            End If
                            i = (i + 1)
                        Loop
                        ' When no listed database name occurs in the connection string, the raw
                        ' connection string itself is returned unchanged.
                        If matchName IsNot Nothing Then
                            dbString = matchName
                        End If
                        Return dbString
                    End If
                End If

            Next

            ' Reached when the loop ends with no usable match; the caller treats "" as "no
            ' prefix".
            Return ""

        End Function

        ''' <summary>
        ''' Counts the same connections GetDatabasesInApp returns, yielding 0 rather than failing
        ''' when the manager gives back no list.
        ''' </summary>
        Private Function DatabaseCountInApp() As Integer

            '' get the database connection infos
            Dim connectionMngr As New Designer.DatabaseConnectionManager(ApplicationFunctions.GetApplicationDirectory(), Designer.DatabaseConnectionManager.RetrievalType.ByDirectory)

            Dim list As ArrayList = connectionMngr.GetArrayList()

            If Not IsNothing(list) Then
                Return list.Count
            End If

            Return 0

        End Function

        ''' <summary>
        ''' Builds the depth-1 tree: one "Presentation Layer" root, one child per visible
        ''' application folder, and under each folder one node per HTML page backed by a page.
        ''' Folders with no such page are dropped. The page argument and presLayerCodePath are not
        ''' read here.
        ''' </summary>
        Private Function PopulatePresentationClassesTree(ByVal tree As System.Windows.Forms.TreeView, ByVal page As String, Optional ByVal presLayerCodePath As String = Nothing) As Boolean


            Dim appPath As String
            Dim dirs() As String
            Dim newNode As System.Windows.Forms.TreeNode
            Dim parentNode As System.Windows.Forms.TreeNode
            Dim subFolderNode As System.Windows.Forms.TreeNode
            Dim subFolderName As String
            Dim shortSubFolderName As String

            ' The Try has only an empty Finally, so any IO or parsing exception propagates to
            ' PopulateTree; the True result therefore means only that no exception occurred.
            Try

                '' create parent node
                parentNode = New TelescopeTreeNode("Presentation Layer", NodeTypes.PresentationLayer, Nothing, Nothing)
                parentNode.ImageIndex = NodeTreeBase.IconIndices.presentationLayerIcon
                parentNode.SelectedImageIndex = NodeTreeBase.IconIndices.presentationLayerIcon
                ' The root is added before the directory is checked, so a missing application
                ' directory still leaves the bare root node in the tree.
                tree.Nodes.Add(parentNode)

                '' get the application directory for the current app
                appPath = ApplicationFunctions.GetApplicationDirectory()

                If System.IO.Directory.Exists(appPath) Then

                    '' get all the sub-directories in the application directory
                    dirs = System.IO.Directory.GetDirectories(appPath)

                    Dim curDir As String
                    Dim dirName As String
                    Dim dbConnectionList As ArrayList
                    For Each curDir In dirs

                        ' Takes the text after the last backslash, e.g. "C:\App\Orders" gives
                        ' "Orders"; reserved-folder and display checks use this short name.
                        dirName = curDir.Substring(curDir.LastIndexOf("\") + 1)

                        '' make sure that the directory is not a reserved directory
                        If Not DesignerContext.IsReservedFolder(dirName, False) Then

                            '' make sure that the directory is a normal directory (not a ',' containing directory).
                            '' The name of a plain directory will not have ',' in it. Sub-dirs or links will not have 
                            '' ',' in them
                            If Main.MainForm.Instance.objTreeView.IsValidDirectory(curDir) Then
                                ' special case for styles folder, we don't show that in the tree.
                                If (dirName <> "Styles") AndAlso (dirName <> "Menu Panels") AndAlso (dirName <> "Header and Footer") AndAlso (dirName <> "Images") Then


                                    ' Rebuilt from appPath and the short name, and stored as the
                                    ' folder node's value so later lookups get the full path.
                                    subFolderName = appPath & "\" & dirName

                                    ' Fetched again for every folder, so each folder pays for a
                                    ' new scan of the connection definitions.
                                    dbConnectionList = GetDatabasesInApp()

                                    If Not IsNothing(dbConnectionList) = True Then
                                        ' A database prefix is added only when the application has
                                        ' more than one database. With one database, or none, the
                                        ' plain folder name is used.
                                        If dbConnectionList.Count > 1 Then
                                            Dim strDbName As String = ""
                                            strDbName = GetDatabaseOfTable(dbConnectionList, dirName)
                                            If strDbName <> "" Then
                                                ' The dot separates the prefix from the folder name,
                                                ' e.g. database "SalesDb" and folder "Orders" give
                                                ' the label "SalesDb.Orders".
                                                strDbName += "."
                                            End If
                                            subFolderNode = New TelescopeTreeNode(strDbName & dirName, NodeTypes.Folder, subFolderName, Nothing)
                                        Else
                                            subFolderNode = New TelescopeTreeNode(dirName, NodeTypes.Folder, subFolderName, Nothing)
                                        End If
                                    Else
                                        subFolderNode = New TelescopeTreeNode(dirName, NodeTypes.Folder, subFolderName, Nothing)
                                    End If

                                    subFolderNode.ImageIndex = NodeTreeBase.IconIndices.folderIcon
                                    subFolderNode.SelectedImageIndex = NodeTreeBase.IconIndices.folderIcon

                                    ''get all the html pages in this folder
                                    Dim aFile() As String = System.IO.Directory.GetFiles(subFolderName, "*.html")

                                    Dim file As String
                                    Dim shortFilename, codeBehindFilePath, userControlFilePath, xmlPageDefFilePath As String
                                    Dim classExists As Boolean
                                    Dim isAUserControl As Boolean
                                    For Each file In aFile
                                        shortFilename = System.IO.Path.GetFileName(file)

                                        ' Preview copies of pages, named with ".preview.html" or
                                        ' the "%isd_page_preview%_" marker, are skipped so each
                                        ' page shows only once.
                                        If shortFilename.EndsWith(".preview.html") = False AndAlso shortFilename.IndexOf("%isd_page_preview%_") < 0 Then

                                            '' build node for page (aspx pages only)

                                            codeBehindFilePath = file.Replace(".html", ".aspx")   '' page will have extension ".aspx"
                                            userControlFilePath = file.Replace(".html", ".ascx")   '' user control will have extension ".ascx"
                                            xmlPageDefFilePath = file.Replace(".html", ".xml")   '' page definition will have extension ".xml"

                                            classExists = False
                                            isAUserControl = False
                                            ' Checks run in a fixed order: an .aspx file wins,
                                            ' then an .ascx file, and only when neither exists is
                                            ' the XML definition read. Only the page outcome sets
                                            ' classExists.
                                            If System.IO.File.Exists(codeBehindFilePath) Then
                                                classExists = True
                                            ElseIf System.IO.File.Exists(userControlFilePath) Then
                                                isAUserControl = True
                                            ElseIf System.IO.File.Exists(xmlPageDefFilePath) Then
                                                Dim xmlCode As String = CommonUtils.ReadTextFile(xmlPageDefFilePath)
                                                ' A plain text search: any XML containing
                                                ' "<Type>Page</Type" counts as a page, and any other
                                                ' content is treated as a user control.
                                                If xmlCode.IndexOf("<Type>Page</Type") >= 0 Then
                                                    classExists = True
                                                Else
                                                    isAUserControl = True
                                                End If
                                            End If

                                            ' The date selector and large list selector pages are
                                            ' never listed, whatever files exist beside them.
                                            If shortFilename.ToUpper(System.Globalization.CultureInfo.InvariantCulture).EndsWith("DATESELECTOR.HTML") _
                                               OrElse shortFilename.ToUpper(System.Globalization.CultureInfo.InvariantCulture).EndsWith("LARGELISTSELECTOR.HTML") Then

                                                classExists = False
                                                isAUserControl = False
                                            End If


                                            If classExists Then
                                                ' The label is the .aspx file name followed by
                                                ' "...", e.g. "Orders.html" shows as
                                                ' "Orders.aspx...", and the node value is the .aspx
                                                ' path even when only the XML definition was found.
                                                newNode = New TelescopeTreeNode(shortFilename.Replace(".html", ".aspx") & "...", NodeTypes.Page, codeBehindFilePath, Nothing)
                                                newNode.ImageIndex = NodeTreeBase.IconIndices.pageIcon
                                                newNode.SelectedImageIndex = NodeTreeBase.IconIndices.pageIcon

                                                subFolderNode.Nodes.Add(newNode)
                                            End If
                                        End If

                                    Next       '' end for each

                                    '' add the folder node after looping thru the files in this folder.
                                    '' The folder node is added only if atleast one page is found underneath it.
                                    If subFolderNode.GetNodeCount(False) > 0 Then
                                        parentNode.Nodes.Add(subFolderNode)
                                    End If
                                End If
                            End If
                        End If  '' end if

                    Next

                End If

                ' Runs after every folder has been added, so the prefix applies to the finished
                ' top node.
                Settings.AddPrefixToTopNode(tree)

            Finally
            End Try

            Return True

        End Function

        ''' <summary>
        ''' Returns the part of filePath between the last backslash and the first dot anywhere in
        ''' the path, or "" when the path is null, the file does not exist, or no such span exists.
        ''' For "C:\App\Page.aspx", nStart is 7 and nEnd is 11, which gives "Page". For
        ''' "C:\v1.0\Page.aspx", the first dot falls before the last backslash, so the result is "".
        ''' </summary>
        Private Function GetFileNameFromFilePath(ByVal filePath As String) As String

            If Not IsNothing(filePath) Then
                If System.IO.File.Exists(filePath) Then
                    Dim strName As String = ""
                    Dim strSearchingStr As String = ""
                    Dim strOutStr As String = ""
                    Dim nStart As Integer = 0
                    Dim nEnd As Integer = 0

                    strName = BaseClasses.Utils.StringUtils.InvariantUCase(filePath)
                    strSearchingStr = ""
                    strSearchingStr = BaseClasses.Utils.StringUtils.InvariantUCase("\")
                    strOutStr = ""
                    strOutStr = BaseClasses.Utils.StringUtils.InvariantUCase(".")

                    ' LastIndexOf returns -1 when there is no backslash, so nStart is 0 at the
                    ' lowest and the nStart >= 0 test always passes. Only nEnd > nStart decides
                    ' the outcome.
                    nStart = strName.LastIndexOf(strSearchingStr) + 1
                    nEnd = strName.IndexOf(strOutStr)

                    If (nStart >= 0 And nEnd > nStart) Then
                        ' The span is cut from the original filePath, not the upper-cased copy, so
                        ' the returned name keeps its original casing.
                        Return filePath.Substring(nStart, nEnd - nStart)
                    Else
                        Return ""
                    End If
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' True only when the file exists and its name stem, as worked out by
        ''' GetFileNameFromFilePath, equals className ignoring case. A null argument or a missing
        ''' file gives False.
        ''' </summary>
        Private Function IsPageClass(ByVal className As String, ByVal fileContainingClass As String) As Boolean

            Dim returnValue As Boolean = False

            If IsNothing(className) OrElse IsNothing(fileContainingClass) Then
                returnValue = False
                Return returnValue
            End If

            If System.IO.File.Exists(fileContainingClass) Then
                Dim fileName As String = ""
                fileName = GetFileNameFromFilePath(fileContainingClass)
                If BaseClasses.Utils.StringUtils.InvariantUCase(fileName).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(className)) Then
                    returnValue = True
                Else
                    returnValue = False
                End If
            Else
                returnValue = False
            End If

            Return returnValue

        End Function

        ' nodeFound - it is set if any node is found which has the same name as nodeTextToSelect or same Type as nodeTypeToSelect 
        Function PopulatePageClassTree(ByVal tree As System.Windows.Forms.TreeView, ByRef nodeFound As TelescopeTreeNode, Optional ByVal nodeTextToSelect As String = Nothing, Optional ByVal nodeTypeToSelect As NodeTypes = NodeTypes.Invalid) As TelescopeTreeNode
            ' Any exception while parsing or filling nodes is swallowed, and the Nothing returned
            ' below tells the caller that the tree could not be built.
            Try


                Dim classesGroupingNode As TelescopeTreeNode

                '' create parent node
                Dim classGroupingTitle As String = "Classes"
                ' The build hint goes into the grouping title itself, so the user sees from the
                ' label whether a build or rebuild is needed.
                If Settings.NeedToBuildApplication Then
                    classGroupingTitle = classGroupingTitle & " (click to build code)"
                ElseIf Settings.DoesCodeBehindExistButIsOutOfDate Then
                    classGroupingTitle = classGroupingTitle & " (click to rebuild code)"
                End If

                classesGroupingNode = New TelescopeTreeNode(classGroupingTitle, NodeTypes.ClassGroupings, Nothing, Nothing)
                classesGroupingNode.ImageIndex = NodeTreeBase.IconIndices.classesIcon
                classesGroupingNode.SelectedImageIndex = NodeTreeBase.IconIndices.classesIcon
                ' Expanding before the node is in a tree only marks it as expanded; it shows
                ' opened once the caller adds it.
                classesGroupingNode.Expand()

                ' The True argument is passed straight through to GetParsedFile. A parse failure
                ' here lands in the Catch below, and the whole grouping is abandoned.
                Dim parsedFile As CodeParser = CodeManager.GetParsedFile(Settings.CodeBehindFilepath, True)

                Dim classes As ArrayList = parsedFile.Classes("")
                Dim node As TelescopeTreeNode
                Dim classInfo As CodeParser.ClassInfo
                For Each classInfo In classes

                    Dim className As String = classInfo.Name
                    Dim classType As NodeTypes = classInfo.Type
                    ' The node value keeps the bare class name, while the text may carry the "
                    ' (Page Class)" suffix; selectPageClassNode later searches for that suffix.
                    Dim value As String = className

                    If classType = NodeTypes.PageClass Then
                        className = className & " (Page Class)"
                    End If

                    node = New TelescopeTreeNode(className, classType, value, Nothing)
                    node.ImageIndex = NodeTreeBase.IconIndices.classesIcon
                    node.SelectedImageIndex = NodeTreeBase.IconIndices.classesIcon

                    classesGroupingNode.Nodes.Add(node)

                    If classType = NodeTypes.PageClass Then
                        ' Only page classes get their function children filled at this stage.
                        ' Non-page classes from the controls file are filled in AddClassToTree.
                        SharedLenses.Control.FillFunctions(node)
                    End If

                    ' Matching checks the bare class name, so the suffix does not block a text
                    ' match. A later match overwrites an earlier one, so the last matching class
                    ' is selected. With the default Invalid type, the type test matches only
                    ' classes whose parsed type is Invalid.
                    If (BaseClasses.Utils.StringUtils.InvariantUCase(classInfo.Name).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(nodeTextToSelect)) OrElse _
                    (node.Type = nodeTypeToSelect)) Then
                        nodeFound = node
                    End If

                Next

                Return classesGroupingNode

            Catch ex As Exception
                '' Do nothing
            End Try

            Return Nothing

        End Function

        ''' <summary>
        ''' Filters classInfoList in place. A class is kept only when the name that NamingPolicy
        ''' derives as its base control class is also in the list. An empty or null list is left as
        ''' it is, and the result is True on every path that returns.
        ''' </summary>
        Private Function RemoveBaseClasses(ByRef classInfoList As ArrayList) As Boolean

            If IsNothing(classInfoList) OrElse classInfoList.Count < 1 Then
                Return True
            Else
                ' The list is keyed by class name. Hashtable.Add throws on a duplicate key, so two
                ' classes with the same name raise an exception to the caller.
                Dim classInfoListTable As New Hashtable
                Dim classInfo As CodeParser.ClassInfo
                Dim i As Integer
                Dim className, baseClassName As String

                For Each classInfo In classInfoList
                    className = classInfo.Name
                    classInfoListTable.Add(className, classInfo)
                Next


                ' The loop walks the table's keys rather than the list, so removing entries from
                ' classInfoList does not disturb the enumeration.
                For Each classInfoListTableKey As String In classInfoListTable.Keys
                    className = classInfoListTableKey
                    baseClassName = Designer.NamingPolicy.GetBaseControlClassName(className)
                    '' Remove it if the corresponding base class is not present in the classInfo list
                    If classInfoListTable.ContainsKey(baseClassName) = False Then
                        ' ArrayList.Remove drops the first list item equal to the stored
                        ' ClassInfo.
                        classInfoList.Remove(classInfoListTable(classInfoListTableKey))
                    End If

                Next

            End If


            Return True

        End Function

        ' This function adds the classes of the file to the parentNode given as input parameter.
        ' It returns false if there is any exception. This will happen if the file cannot be opened or parsed
        Private Function AddClassToTree(ByVal parentNode As TreeNode, ByVal filePath As String, ByRef nodeToSelect As TelescopeTreeNode, Optional ByVal nodeTextToSelect As String = Nothing, Optional ByVal nodeTypeToSelect As NodeTypes = NodeTypes.Invalid) As Boolean

            ' Adds the filtered classes parsed from filePath under parentNode and returns False if
            ' opening, parsing or filling raised an exception. Nodes added before a failure stay
            ' in the tree.
            Dim parsingSucceeded As Boolean = False

            Try
                Dim parsedFile As CodeParser = CodeManager.GetParsedFile(filePath, True)

                Dim classes As ArrayList = parsedFile.Classes("")
                Dim node As TelescopeTreeNode
                Dim classInfo As CodeParser.ClassInfo

                ' The filtering runs before the loop, so classes that lack a matching base control
                ' class never reach the tree.
                RemoveBaseClasses(classes)
                For Each classInfo In classes

                    Dim className As String = classInfo.Name
                    Dim classType As NodeTypes = classInfo.Type
                    Dim value As String = className

                    ' Classes the parser could not classify are skipped, so the default Invalid
                    ' select type can never match here.
                    If Not (classType = NodeTypes.Invalid) Then
                        node = New TelescopeTreeNode(className, classType, value, Nothing)
                        node.ImageIndex = NodeTreeBase.IconIndices.classesIcon
                        node.SelectedImageIndex = NodeTreeBase.IconIndices.classesIcon

                        parentNode.Nodes.Add(node)

                        SharedLenses.Control.FillFunctions(node)

                        ' A selection already found, including one passed in from
                        ' PopulatePageClassTree, is kept. Within this file the first matching
                        ' class wins.
                        If IsNothing(nodeToSelect) Then
                            If BaseClasses.Utils.StringUtils.InvariantUCase(nodeTextToSelect).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(classInfo.Name)) OrElse _
                            (node.Type = nodeTypeToSelect) Then
                                nodeToSelect = node
                            End If
                        End If
                    End If

                Next

                parsingSucceeded = True

            Catch ex As Exception
                parsingSucceeded = False
            End Try

            Return parsingSucceeded

        End Function

        ' This function returns false if the tree cannot be populated. this may happen if the parsing failed
        Function PopulatePresentationClassesAndControlsTree(ByVal tree As System.Windows.Forms.TreeView, Optional ByVal nodeTextToSelect As String = Nothing, Optional ByVal nodeTypeToSelect As NodeTypes = NodeTypes.Invalid) As Boolean
            ' Rebuilds the depth-2 tree from scratch: the page classes from the code-behind file,
            ' followed by the classes from the controls file in the same grouping node. It then
            ' selects and expands the requested node if one matched.
            Dim pageClassesGroupingNode As TelescopeTreeNode
            Dim pageClassesGroupingNameString As String
            Dim classesNodeSuccess As Boolean = True
            Dim codeFilePath As String

            Dim nodeFound As TelescopeTreeNode = Nothing
            ' Clearing first means a failed build leaves an empty tree rather than stale nodes.
            tree.Nodes.Clear()

            ' nodeFound is passed ByRef through both builders, so a match in either file sets the
            ' final selection.
            pageClassesGroupingNode = PopulatePageClassTree(tree, nodeFound, nodeTextToSelect, nodeTypeToSelect)
            If IsNothing(pageClassesGroupingNode) Then
                Return False
            End If

            tree.Nodes.Add(pageClassesGroupingNode)

            ' The controls file path is derived from the code-behind path; its classes go into the
            ' same "Classes" grouping, not into a separate node.
            codeFilePath = DesignerContext.GetTargetControlsPath(Settings.CodeBehindFilepath)
            ' populate the tree with the non page classes. The code is in the code file
            ' whose path is returned by the GetTargetControlsPath function
            If classesNodeSuccess Then
                ' Because classesNodeSuccess starts True, this always runs. Its outcome alone
                ' decides the return value, and the grouping node stays even when it fails.
                If (AddClassToTree(pageClassesGroupingNode, codeFilePath, nodeFound, nodeTextToSelect, nodeTypeToSelect)) Then
                    classesNodeSuccess = True
                Else
                    classesNodeSuccess = False
                End If
            End If

            ' Runs before the selection is made, so the top-node prefix is already in place when
            ' the selected node is shown.
            Settings.AddPrefixToTopNode(tree)

            If Not IsNothing(nodeFound) Then
                nodeFound.Expand()
                tree.SelectedNode = nodeFound
                ' Recording the selection in Settings sets IsTreeSelected, which PopulateTree
                ' checks so it does not replace this choice with a fallback.
                Settings.SetTreeSelection(nodeFound)
            End If

            Return classesNodeSuccess

        End Function

#End Region

#Region " Public Interface "

        ''' <summary>
        ''' Picks the builder for Settings.MagnificationDepth and returns its result. Depth 0, and
        ''' any depth without a case, leaves the tree untouched and returns False, although the
        ''' selection fallback below still runs.
        ''' </summary>
        Public Overrides Function PopulateTree(ByVal tree As System.Windows.Forms.TreeView, Optional ByVal nodeTextToSelect As String = Nothing, Optional ByVal nodeTypeToSelect As NodeTypes = NodeTypes.Invalid) As Boolean

            Dim treePopulationSuccess As Boolean = False

            Try

                Select Case Settings.MagnificationDepth
                    Case 0

                    Case 1
                        ' at this level, the tree of the application's folders and pages is built
                        tree.Nodes.Clear()
                        ' The folder tree builder returns True unless it throws; the second
                        ' argument is not read by it.
                        treePopulationSuccess = PopulatePresentationClassesTree(tree, Nothing)
                        tree.ExpandAll()

                    Case 2

                        If Not Settings.NeedToBuildApplication Then
                            treePopulationSuccess = PopulatePresentationClassesAndControlsTree(tree, nodeTextToSelect, nodeTypeToSelect)

                        Else
                            ' The tree is made visible only while the warning is shown and hidden
                            ' again afterwards; the recursive call below rebuilds it at the
                            ' earlier depth.
                            tree.Visible = True
                            MessageBox.Show("This information is not available until the application is built.", "Application Not Built", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                            tree.Visible = False
                            ' Going back to the previous depth and calling PopulateTree again
                            ' makes the shown tree match the depth that is actually available. The
                            ' result of that call becomes this call's result.
                            Settings.MagnificationDepth = Settings.PreviousMagnificationDepth
                            treePopulationSuccess = PopulateTree(tree)
                        End If

                End Select

            Finally

            End Try

            ' When no builder chose a node, the node remembered for this depth is restored, but
            ' only if it is a leaf and a node with the same text still exists. Otherwise the first
            ' leaf is selected.
            If Not Settings.IsTreeSelected Then
                Dim node As TelescopeTreeNode

                node = Settings.GetPreviouslySelectedNodeAtThisLevel(Settings.MagnificationDepth)
                If Not IsNothing(node) AndAlso node.GetNodeCount(False) <= 0 Then
                    If Me.IsNodePresentInTree(tree, node) Then
                        ' Selection is done by text, value and type from the top node, so the new
                        ' tree's node is selected, not the old node object held in Settings.
                        Lense.SelectThisNode(CType(tree.TopNode, TelescopeTreeNode), node.Text, node.Value, node.Type)
                        Settings.SetTreeSelection(node)
                    Else
                        SelectFirstLeafNodeByVal(tree)
                    End If
                Else
                    SelectFirstLeafNodeByVal(tree)
                End If
            End If

            Return treePopulationSuccess
        End Function

        ''' <summary>
        ''' Selects the first node whose text contains "(Page Class)", the suffix
        ''' PopulatePageClassTree adds to page classes. If none exists, nothing changes.
        ''' </summary>
        Private Function selectPageClassNode(ByVal tree As System.Windows.Forms.TreeView) As Boolean

            Dim pageClassNode As TelescopeTreeNode
            '' Check for the names of the nodes in all the nodes
            Dim textToSearch As String = "(Page Class)"

            pageClassNode = Lense.FindNodeContainingText(CType(tree.TopNode, TelescopeTreeNode), textToSearch)
            ' Select the FirstNode Found
            If (Not IsNothing(pageClassNode)) Then
                Lense.SelectThisNode(CType(tree.TopNode, TelescopeTreeNode), pageClassNode.Text, pageClassNode.Value, pageClassNode.Type)
                Settings.SetTreeSelection(pageClassNode)
            End If

        End Function

        ''' <summary>
        ''' Presence is judged by node text alone, searched from the tree's top node. A different
        ''' node with the same text counts as present.
        ''' </summary>
        Private Function IsNodePresentInTree(ByVal tree As System.Windows.Forms.TreeView, ByVal node As TelescopeTreeNode) As Boolean

            Dim foundNode, startNode As TelescopeTreeNode

            startNode = CType(tree.TopNode, TelescopeTreeNode)

            '' Find the node in the serverControls node
            foundNode = Lense.FindNodeByText(startNode, node.Text)

            If IsNothing(foundNode) Then
                Return False

            Else
                Return True
            End If

        End Function

        Public Overrides Sub ShowDescription(ByVal browser As AxSHDocVw.AxWebBrowser)

            ' Delegates entirely to StubShowDescription.
            StubShowDescription(browser)

        End Sub


#End Region

    End Class
End Namespace
