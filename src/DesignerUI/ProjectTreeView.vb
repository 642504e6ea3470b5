' Shows a loaded project as a tree of layer, folder, file and database-connection nodes. Icons are
' chosen by TreeImage values, which index an ImageList built in the same order. Nodes are made
' through AddNode, either at the root or through the parent's CreateChildNode. File-backed nodes
' keep their absolute path in Tag, and FindNodeByPath and FindNodeByTag later match against it by
' a case-insensitive suffix test. LoadCodeFolder and AddCodeBehindNodes fill branches from disk,
' while GetDatabaseLabel and FindDatabaseNode tie connection objects to their nodes by label. The
' layer and database nodes live in fields that ClearTree sets back to Nothing, and a right-click
' selects the node under the pointer before the context menu is updated.
Option Explicit On 

Imports System.IO
Imports System.Globalization
Imports System.Management
Imports BaseClasses.Utils.StringUtils
Imports GalvaVik.Designer

Namespace DesignerUI
    Partial Friend Class ProjectTreeView
        Inherits BaseTreeView

        ''' <summary>
        ''' These are the labels of the top-level layer nodes. IsSystemPage and CanEditPage write
        ''' the "Presentation Layer (Pages)\" prefix out literally instead of using
        ''' PresentationLayerName, so changing this constant alone does not change those checks.
        ''' </summary>
        Friend Const PresentationLayerName As String = "Presentation Layer (Pages)"
        Friend Const BusinessLayerName As String = "Business Layer"
        Friend Const DataAccessLayerName As String = "Data Access Layer"

        ''' <summary>
        ''' Appended to a database node's label when the connection is offline. FindDatabaseNode
        ''' tries the plain label first and then the label plus this suffix, so the text, including
        ''' the leading space and dash, must match what the node was created with.
        ''' </summary>
        Friend Const OfflineSuffix As String = " - OFFLINE"

#Region "Enums"

        ''' <summary>
        ''' Each value is the position of an image added by InitializeImageList, which adds them in
        ''' exactly this order. Inserting or reordering a member without moving the matching Add
        ''' call gives nodes the wrong icon. For example, VbIcon = 16 is the seventeenth image
        ''' added, "vb.gif".
        ''' </summary>
        Friend Enum TreeImage As Integer
            myapp_gif = 0
            HtmlIcon = 1
            database_gif = 2
            application_gif = 3
            documentation_gif = 4
            folder_gif = 5
            folder_aspx_gif = 6
            folder_vb_gif = 7
            folder_cs_gif = 8
            folder_sql_gif = 9
            MyDocIcon = 10
            aspx_gif = 11
            aspx_vb_gif = 12
            aspx_start_gif = 13
            AscxIcon = 14
            AscxVbIcon = 15
            VbIcon = 16
            CsIcon = 17
            sql_gif = 18
            image_gif = 19
            config_gif = 20
            css_gif = 21
            blank_gif = 22
            table_normal_gif = 23
            table_unlinked_gif = 24
            view_normal_gif = 25
            view_unlinked_gif = 26
            queries_gif = 27
            report_gif = 28
            word_gif = 29
            sitemap_gif = 30
        End Enum

        ''' <summary>
        ''' Holds one table of one connection so that entries can be sorted. The HasChanges,
        ''' IsModified and IsLocked flags start False; only IsDeleted and IsLinked come from the
        ''' constructor.
        ''' </summary>
        Private Class TableEntry
            Implements IComparable

            Friend ConnectionName, TableName, TableId, TableKind As String
            Friend HasChanges, IsModified, IsLocked As Boolean
            Friend IsDeleted, IsLinked As Boolean

            Public Sub New(ByVal connection As String, ByVal name As String, ByVal id As String, ByVal tableType As String, ByVal delete As Boolean, ByVal linked As Boolean)
                ConnectionName = connection
                TableName = name
                TableId = id
                TableKind = tableType
                HasChanges = False
                IsModified = False
                IsLocked = False
                IsDeleted = delete
                IsLinked = linked
            End Sub

            ''' <summary>
            ''' The IComparable version orders by ConnectionName and then TableName only. It returns
            ''' 0 when obj has a different runtime type, so such an object sorts as equal. A Nothing
            ''' obj throws on GetType, and a Nothing ConnectionName or TableName on this side throws
            ''' on CompareTo.
            ''' </summary>
            Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
                Dim result As Integer = 0

                If obj.GetType Is Me.GetType Then ' if my CompareTo function is called, this should always be true
                    Dim that As TableEntry = DirectCast(obj, TableEntry)

                    result = Me.ConnectionName.CompareTo(that.ConnectionName)
                    If result = 0 Then
                        result = Me.TableName.CompareTo(that.TableName)
                    End If
                End If

                Return result
            End Function


            ''' <summary>
            ''' The typed overload puts TableKind between connection and table name, e.g. the same
            ''' connection and "Orders" with kinds "TABLE" and "VIEW" sort by kind here but compare
            ''' equal through IComparable. Array.Sort or List.Sort without a comparer goes through
            ''' IComparable, since only the non-generic interface is implemented. String.CompareTo
            ''' is culture-sensitive.
            ''' </summary>
            Public Function CompareTo(ByVal that As TableEntry) As Integer
                Dim result As Integer = 0

                result = Me.ConnectionName.CompareTo(that.ConnectionName)
                If result = 0 Then
                    result = Me.TableKind.CompareTo(that.TableKind)
                    If result = 0 Then
                        result = Me.TableName.CompareTo(that.TableName)
                    End If
                End If

                Return result
            End Function
        End Class

        ''' <summary>
        ''' RefreshHandler wraps RefreshTree in this parameterless delegate, so other code can
        ''' trigger a tree refresh through it.
        ''' </summary>
        Public Delegate Sub RefreshCallback()

#End Region

#Region "Variables - Main.TabRelated Variables & Shared Among Classes"

        Friend IsLoaded As Boolean
        Friend IsExpanded As Boolean
        Friend IsDirty As Boolean
        Friend IsFiltered As Boolean
        ''' <summary>
        ''' Set by SuspendRefresh and cleared by ResumeRefresh; OnRefreshRequested returns at once
        ''' while it is True. The calls do not nest: a single ResumeRefresh clears it however many
        ''' SuspendRefresh calls came before.
        ''' </summary>
        Friend RefreshSuspended As Boolean

        Private WithEvents MainFormInstance As Main.MainForm

        Friend CurrentProjectName As String
        Friend CurrentPath As String
        ''' <summary>
        ''' ClearTree sets all of these node fields to Nothing except LastSelectedNodeField,
        ''' StartPageNodeField and DefaultTreeNode. The read-only properties below return the fields
        ''' as they are, so callers must allow for Nothing after a clear.
        ''' </summary>
        Friend PagesNodeField As TypedTreeNode
        Friend BusinessNodeField As TypedTreeNode
        Friend DataAccessNodeField As TypedTreeNode
        Friend SharedNodeField As TypedTreeNode
        Friend ViewsNodeField As TypedTreeNode
        Friend QueriesNodeField As TypedTreeNode
        Friend ReportsNodeField As TypedTreeNode
        Friend LastSelectedNodeField As TypedTreeNode
        Friend DatabaseNodeField As TypedTreeNode
        Friend ActiveDatabaseNodeField As TypedTreeNode
        Friend IsBuildingFlag As Boolean
        Friend StartPageNodeField As TypedTreeNode
        ''' <summary>
        ''' Returned by CurrentNode when no node is selected. CurrentNode is Nothing if this field
        ''' was never assigned.
        ''' </summary>
        Friend DefaultTreeNode As TreeNode

        Friend IsPageMode As Boolean
        Friend IsQueryMode As Boolean
        Friend IsDatabaseMode As Boolean
        Friend EditingEnabled As Boolean

        ''' <summary>
        ''' Shared, so there is one flag for every ProjectTreeView in the process, read and written
        ''' through the shared Updating property.
        ''' </summary>
        Friend Shared UpdatingFlag As Boolean = False

        Friend Property ProjectName() As String
            Get
                Return CurrentProjectName
            End Get
            Set(ByVal value As String)
                CurrentProjectName = value
            End Set
        End Property

        Friend Property PathName() As String
            Get
                Return CurrentPath
            End Get
            Set(ByVal value As String)
                CurrentPath = value
            End Set
        End Property

        Friend ReadOnly Property PagesNode() As TypedTreeNode
            Get
                Return PagesNodeField
            End Get
        End Property

        Friend ReadOnly Property BusinessNode() As TypedTreeNode
            Get
                Return BusinessNodeField
            End Get
        End Property

        Friend ReadOnly Property DataAccessNode() As TypedTreeNode
            Get
                Return DataAccessNodeField
            End Get
        End Property

        Friend ReadOnly Property SharedNode() As TypedTreeNode
            Get
                Return SharedNodeField
            End Get
        End Property

        Friend ReadOnly Property ViewsNode() As TypedTreeNode
            Get
                Return ViewsNodeField
            End Get
        End Property

        Friend ReadOnly Property QueriesNode() As TypedTreeNode
            Get
                Return QueriesNodeField
            End Get
        End Property

        Friend ReadOnly Property ReportsNode() As TypedTreeNode
            Get
                Return ReportsNodeField
            End Get
        End Property

        Friend Property LastSelectedNode() As TypedTreeNode
            Get
                Return LastSelectedNodeField
            End Get
            Set(ByVal value As TypedTreeNode)
                LastSelectedNodeField = value
            End Set
        End Property

        Friend ReadOnly Property DatabaseNode() As TypedTreeNode
            Get
                Return DatabaseNodeField
            End Get
        End Property

        Friend ReadOnly Property ActiveDatabaseNode() As TypedTreeNode
            Get
                Return ActiveDatabaseNodeField
            End Get
        End Property
#End Region

#Region "Variables - Treeview variables"
        Friend Shared Property Updating() As Boolean
            Get
                Return UpdatingFlag
            End Get
            Set(ByVal value As Boolean)
                UpdatingFlag = value
            End Set
        End Property

        ''' <summary>
        ''' Private wrapper over the Friend field IsBuildingFlag, so code outside this class can
        ''' still set the field directly without going through the property.
        ''' </summary>
        Private Property IsBuilding() As Boolean
            Get
                Return IsBuildingFlag
            End Get
            Set(ByVal value As Boolean)
                IsBuildingFlag = value
            End Set
        End Property

        Friend Property StartPageNode() As TypedTreeNode
            Get
                Return StartPageNodeField
            End Get
            Set(ByVal value As TypedTreeNode)
                StartPageNodeField = value
            End Set
        End Property

        ''' <summary>
        ''' The getter falls back to DefaultTreeNode when SelectedNode is Nothing. The setter writes
        ''' SelectedNode directly.
        ''' </summary>
        Friend Property CurrentNode() As TreeNode
            Get
                If SelectedNode Is Nothing Then
                    Return DefaultTreeNode
                End If
                Return SelectedNode
            End Get
            Set(ByVal Value As TreeNode)
                SelectedNode = Value
            End Set
        End Property

#End Region

#Region "Initialization routines (Initialize Treeview image list, InitializeComponent)"

        ''' <summary>
        ''' Replaces ImageList with a new list and adds the icons in TreeImage order, which is what
        ''' lets node code pass TreeImage values as image indexes.
        ''' </summary>
        Private Sub InitializeImageList()

            'Initialize the tree ImageList
            ImageList = New ImageList
            ' Resource names do not always match the enum member names: html.gif is HtmlIcon,
            ' help_contents.gif is documentation_gif and query.gif is queries_gif. Keep the
            ' position, not the name, in step with TreeImage.
            ImageList.Images.Add(Main.MainForm.LoadImageResource("myapp.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("html.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("database.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("view_application.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("help_contents.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("folder.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("folder_aspx.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("folder_vb.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("folder_cs.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("folder_sql.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("mydoc.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("aspx.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("aspx.vb.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("aspx_start.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("ascx.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("ascx.vb.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("vb.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("cs.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("sql.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("image.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("config.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("css.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("Blank.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("table_normal.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("table_unlinked.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("view_normal.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("view_unlinked.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("query.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("report.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("word.gif"))
            ImageList.Images.Add(Main.MainForm.LoadImageResource("sitemap.gif"))
        End Sub

#Region "Context Menu"

        ''' <summary>
        ''' These menu items are WithEvents so that the Click handlers further down can bind to them
        ''' through Handles clauses.
        ''' </summary>
        Friend WithEvents TreeMenu As ContextMenu
        Friend WithEvents PropertiesMenuItem As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents NewPageMenuItem As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents NewQueryMenuItem As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents miNewDB As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents SetStartPageItem As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents CopyMenuItem As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents DeleteMenuItem As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents RenameMenuItem As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents ScanChangesMenuItem As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents AcceptChangesMenuItem As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents IncludeTableMenuItem As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents miAllowEditing As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents CodeCustomizationsItem As Genghis.Windows.Forms.CoolMenuItem
        Friend WithEvents CodeTelescopeMenuItem As Genghis.Windows.Forms.CoolMenuItem


#End Region

#End Region

#Region "Context Menu"

        ''' <summary>
        ''' Returns False for Nothing or for a root node. Any other node counts as shared when its
        ''' full path contains "Shared" anywhere, ignoring case, so "Pages\SharedWidgets\a.aspx"
        ''' counts as well as a folder named exactly Shared.
        ''' </summary>
        Private Function IsSharedNode(ByVal node As TypedTreeNode) As Boolean
            If IsNothing(node) OrElse IsNothing(node.Parent) Then
                Return False
            End If

            Dim tparent As TypedTreeNode = CType(node.Parent, TypedTreeNode)

            If InvariantUCase(node.FullPath).IndexOf(InvariantUCase("Shared"), StringComparison.InvariantCulture) >= 0 Then
                Return True
            End If

            Return False
        End Function

        '// [ContextMenu visibility controls]
        Private Sub UpdateCodeCustomizationsMenu()
            ' Visible and Enabled are always set together from CanShowCodeCustomizations, so the
            ' item is either shown and usable or hidden and disabled.
            If Me.CanShowCodeCustomizations() Then
                Me.CodeCustomizationsItem.Visible = True
                Me.CodeCustomizationsItem.Enabled = True
            Else
                Me.CodeCustomizationsItem.Visible = False
                Me.CodeCustomizationsItem.Enabled = False
            End If
        End Sub

        ''' <summary>
        ''' Strips the pages-layer prefix, turns backslashes into forward slashes and compares the
        ''' result exactly, case-sensitive, with three configuration values. For example,
        ''' "Presentation Layer (Pages)\Shared\Login.aspx" becomes "Shared/Login.aspx" and matches
        ''' only if one of those values is that exact string.
        ''' </summary>
        Private Function IsSystemPage(ByVal nodeKey As String) As Boolean
            Dim checkString As String = nodeKey

            ' StartsWith with no comparison argument uses the current culture. A key without the
            ' prefix is still normalised to forward slashes and compared as it is.
            If checkString.StartsWith("Presentation Layer (Pages)\") Then
                checkString = checkString.Substring("Presentation Layer (Pages)\".Length)
            End If

            checkString = checkString.Replace("\"c, "/"c)

            Dim compare As String = ""

            compare = DesignerContext.GetConfigValueKey6()
            If compare = checkString Then
                Return True
            End If

            compare = DesignerContext.GetConfigValueKey11()
            If compare = checkString Then
                Return True
            End If

            compare = DesignerContext.GetConfigValueKey10()
            If compare = checkString Then
                Return True
            End If

            Return False
        End Function

        Private Sub RefreshMenuState()
        End Sub

        ''' <summary>
        ''' Always refuses while BuildProgressNotifier.StartDebugging is True, and for Nothing.
        ''' Otherwise a node is editable only if its full path lies under the pages layer and its
        ''' own text is not a standard folder per DesignerContext.IsStandardFolder. The layer node's
        ''' own FullPath has no trailing backslash, so it is never editable.
        ''' </summary>
        Friend Function CanEditPage(ByVal aTreeNode As TypedTreeNode) As Boolean
            If BuildProgressNotifier.StartDebugging Then
                Return False
            End If

            If IsNothing(aTreeNode) Then
                Return False
            End If

            If aTreeNode.FullPath.StartsWith("Presentation Layer (Pages)\") AndAlso Not DesignerContext.IsStandardFolder(aTreeNode.Text, False) Then
                Return True
            End If
            Return False
        End Function

#End Region


        ''' <summary>
        ''' Resets the project name, path and layer and database node fields, then removes every
        ''' node. LastSelectedNode, StartPageNode, DefaultTreeNode, IsLoaded and the mode flags keep
        ''' their values.
        ''' </summary>
        Friend Sub ClearTree()
            CurrentProjectName = Nothing
            CurrentPath = Nothing

            PagesNodeField = Nothing
            BusinessNodeField = Nothing
            DataAccessNodeField = Nothing
            SharedNodeField = Nothing
            ViewsNodeField = Nothing
            QueriesNodeField = Nothing
            ReportsNodeField = Nothing
            DatabaseNodeField = Nothing
            ActiveDatabaseNodeField = Nothing
            Nodes.Clear()

        End Sub


#Region "Tree Node Management"
        ''' <summary>
        ''' With no parent, the node is built directly and added at the root. Otherwise creation
        ''' goes to the parent's CreateChildNode, which alone receives dontSaveTree. In both cases
        ''' the check state is set to 0 before the node is returned. p_parent is ByRef but is not
        ''' reassigned here.
        ''' </summary>
        Friend Function AddNode(ByRef p_parent As TypedTreeNode, _
                            ByVal p_nodename As String, _
                            ByVal p_iImageIndex As Integer, _
                            ByVal p_iSelectedImageIndex As Integer, _
                            ByVal p_webXPnodeType As TypedTreeNode.TreeNodeType, _
                            ByVal p_status As TypedTreeNode.TreeNodeStatusType, _
                            Optional ByVal dontSaveTree As Boolean = False) As TypedTreeNode

            Dim CurNode As TypedTreeNode = Nothing


            'Add custom node
            If IsNothing(p_parent) Then
                CurNode = New TypedTreeNode(p_nodename, p_iImageIndex, p_iSelectedImageIndex, p_webXPnodeType, p_status)
                Nodes.Add(CurNode)
            Else
                CurNode = p_parent.CreateChildNode(p_nodename, p_iImageIndex, p_iSelectedImageIndex, p_webXPnodeType, p_status, dontSaveTree)
            End If

            SetCheckState(CurNode, 0)


            Return CurNode
        End Function

        ''' <summary>
        ''' Returns False for a Nothing path, for a folder carrying Hidden, System, Temporary or
        ''' Offline, and for any exception while reading attributes, which the Catch turns into
        ''' False. Returns True otherwise.
        ''' </summary>
        Friend Function IsVisibleDirectory(ByVal p_folderPath As String) As Boolean
            Try
                If Not IsNothing(p_folderPath) Then

                    Dim folderIsCheckedOut As DirectoryInfo = New DirectoryInfo(p_folderPath)

                    ' For example, Directory|Hidden gives a nonzero result against the mask and
                    ' returns False, while Directory|ReadOnly gives 0 and returns True.
                    If (folderIsCheckedOut.Attributes And (FileAttributes.Hidden Or FileAttributes.System Or FileAttributes.Temporary Or FileAttributes.Offline)) <> 0 Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return False
                End If

            Catch ex As Exception
                Return False
            End Try

        End Function


        ''' <summary>
        ''' The steps run in a fixed order: two registration passes bracket AddNodesRecursively, the
        ''' node is reselected when it is not Nothing, and
        ''' RemoveUnregisteredCheckedInNodesRecursively runs last. A Nothing node is still passed to
        ''' the three recursive calls.
        ''' </summary>
        Private Sub RefreshNodeTree(ByVal node As TypedTreeNode)
            RegisterAllNodesForDeletionRecursively(node)
            AddNodesRecursively(node)
            RegisterSubNodesForDeletionRecursively(node)

            If Not IsNothing(node) Then
                SelectTreeNode(node, False)
            End If

            RemoveUnregisteredCheckedInNodesRecursively()
        End Sub

        ' Adds the code-behind file of each page and user control as a child node
        Private Sub AddCodeBehindNodes(ByVal parentNode As TreeNode)
            Dim index As Integer
            Dim childNode As TreeNode
            ' count is read once; the loop only adds nodes under parentNode's children, never to
            ' parentNode.Nodes itself, so the count stays valid throughout.
            Dim count As Integer = parentNode.Nodes.Count

            Dim extension, fileName, filePath As String
            Dim newNode As TreeNode
            For index = 0 To count - 1
                childNode = parentNode.Nodes(index)
                ' Recursion runs first, and a child is only considered as a page if it still has
                ' no children. A page that already has a code-behind node is therefore skipped, so
                ' calling this again adds no duplicates.
                If childNode.Nodes.Count > 0 Then
                    Me.AddCodeBehindNodes(childNode)
                End If

                ' This EndsWith test is case-sensitive, so a node named "Home.ASPX" is skipped,
                ' even though the branch below lowercases the text.
                If childNode.Nodes.Count = 0 AndAlso (childNode.Text.EndsWith(".ascx") Or childNode.Text.EndsWith(".aspx")) Then
                    If DesignerContext.GetCodeLanguage() = CodeLanguage.CSharp Then
                        extension = ".cs"
                    Else
                        extension = ".vb"
                    End If

                    ' Tag must hold the page's full file path; a Tag of Nothing makes ToString
                    ' throw here.
                    filePath = childNode.Tag.ToString()
                    If childNode.Text.ToLower().EndsWith(".ascx") Then
                        ' Replace swaps every occurrence, not only the ending. With VB, for
                        ' example, "C:\App\Menu.ascx" becomes "C:\App\Menu.Controls.vb".
                        filePath = filePath.Replace(".ascx", ".Controls" + extension)
                    Else
                        filePath = filePath.Replace(".aspx", ".Controls" + extension)
                    End If

                    ' Takes the text after the last backslash; if there is no backslash,
                    ' LastIndexOf gives -1 and the whole path is used.
                    fileName = filePath.Substring(filePath.LastIndexOf("\") + 1)

                    ' Only a file that exists gets a node. The icon and node type come from
                    ' AppInfoSettings, while the extension above came from DesignerContext. The
                    ' Tag is set to the derived path so that FindNodeByPath can find the node
                    ' later.
                    If File.Exists(filePath) Then
                        If AppInfoSettings.Current.GetCodeLanguageFromString() = CodeLanguage.VB Then
                            newNode = Me.AddNode(CType(childNode, TypedTreeNode), fileName, TreeImage.VbIcon, TreeImage.VbIcon, TypedTreeNode.TreeNodeType.VisualBasicCodeBehind, TypedTreeNode.TreeNodeStatusType.Active, False)
                        Else
                            newNode = Me.AddNode(CType(childNode, TypedTreeNode), fileName, TreeImage.CsIcon, TreeImage.CsIcon, TypedTreeNode.TreeNodeType.CSharpCodeBehind, TypedTreeNode.TreeNodeStatusType.Active, False)
                        End If
                        newNode.Tag = filePath
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Each read creates a new delegate bound to this instance's RefreshTree.
        ''' </summary>
        Friend ReadOnly Property RefreshHandler() As RefreshCallback
            Get
                Return New RefreshCallback(AddressOf Me.RefreshTree)
            End Get
        End Property

        Private Sub RefreshFromApplicationFolder(ByVal node As TypedTreeNode)
            Try
                ' Tag is overwritten with the application directory before the folders are loaded,
                ' so whatever the node held before is lost. Errors end in a message box instead of
                ' reaching the caller.
                node.Tag = SharedUtils.GetApplicationDirectory()
                AddFolderNodes(node)
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show("Unable to refresh tree. " + ex.Message, "Unable To Refresh Tree", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

        ''' <summary>
        ''' Removes one generated-class suffix plus the language extension. The "Sql" form of each
        ''' suffix is tested before the shorter one, because "OrdersSqlTable.vb" also ends with
        ''' "Table.vb" and would otherwise come back as "OrdersSql". Names matching no branch,
        ''' including those of the other language, are returned unchanged.
        ''' </summary>
        Private Function StripTableSuffix(ByVal p_filename As String) As String
            Dim lang As String = "vb"
            If AppInfoSettings.Current.GetCodeLanguageFromString() = CodeLanguage.CSharp Then
                lang = "cs"
            End If

            If p_filename.EndsWith("SqlTable." + lang) Then
                ' The VB Replace function removes every occurrence, case-sensitive under the
                ' default binary compare, not just the trailing one.
                p_filename = Replace(p_filename, "SqlTable." + lang, "")
            ElseIf p_filename.EndsWith("Table." + lang) Then
                p_filename = Replace(p_filename, "Table." + lang, "")
            ElseIf p_filename.EndsWith("SqlView." + lang) Then
                p_filename = Replace(p_filename, "SqlView." + lang, "")
            ElseIf p_filename.EndsWith("View." + lang) Then
                p_filename = Replace(p_filename, "View." + lang, "")
            ElseIf p_filename.EndsWith("SqlQuery." + lang) Then
                p_filename = Replace(p_filename, "SqlQuery." + lang, "")
            ElseIf p_filename.EndsWith("Query." + lang) Then
                p_filename = Replace(p_filename, "Query." + lang, "")
            ElseIf p_filename.EndsWith("Record." + lang) Then
                p_filename = Replace(p_filename, "Record." + lang, "")
            ElseIf p_filename.EndsWith("Definition." + lang) Then
                p_filename = Replace(p_filename, "Definition." + lang, "")
            End If

            Return p_filename
        End Function

        ''' <summary>
        ''' Returns Nothing for a Nothing parent, a Nothing or empty name, or no match. Otherwise
        ''' FindNodeByKey does the search and the result is cast to TypedTreeNode, which throws
        ''' InvalidCastException if the match is a KeyedTreeNode of another type.
        ''' </summary>
        Friend Function FindChildNode(ByVal parent As TypedTreeNode, ByVal childName As String, Optional ByVal ignoreContents As Boolean = False) As TypedTreeNode
            'given the parent in the tree and the child name, this routine will search for the child
            If Not IsNothing(parent) AndAlso Not IsNothing(childName) AndAlso Not childName.Equals("") Then
                Dim matchingChild As KeyedTreeNode = parent.FindNodeByKey(childName, ignoreContents)
                If Not IsNothing(matchingChild) Then
                    Return CType(matchingChild, TypedTreeNode)
                End If
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Selects and returns the active node when FindActiveNode finds one. Otherwise it returns
        ''' FindDefaultNode's result without selecting it.
        ''' </summary>
        Friend Function SelectActiveNode() As TypedTreeNode
            Dim tnde As TypedTreeNode = FindActiveNode()
            If Not IsNothing(tnde) Then
                SelectedNode = tnde
                Return tnde
            End If
            Return FindDefaultNode()
        End Function

        ' This function expands the treenode and selects it. to expand without selecting
        ' call treenode.expand() 
        Friend Function ExpandToSelectedNode() As TypedTreeNode
            ' Only the ancestors are expanded, walking up until Parent is Nothing; the node itself
            ' stays collapsed. The result is Nothing, with nothing changed, when FindSelectedNode
            ' finds no node.
            Dim tnde As TypedTreeNode = FindSelectedNode()
            If Not IsNothing(tnde) Then
                Dim pnde As TypedTreeNode = CType(tnde.Parent, TypedTreeNode)
                While Not IsNothing(pnde)
                    pnde.Expand()
                    pnde = CType(pnde.Parent, TypedTreeNode)
                End While
                SelectedNode = tnde
            End If
            Return tnde
        End Function


        ''' <summary>
        ''' Builds the label by which a connection's node is found. It is "DatabaseName on
        ''' DatabaseServerDisplayName" for NativeWindowsNet, OdbcMySQL and OleDbAccess, the display
        ''' name alone for NativeOracleOci, and Nothing for any other type. For example, "Sales" on
        ''' "SRV1" gives "Sales on SRV1".
        ''' </summary>
        Private Function GetDatabaseLabel(ByVal sqlConnObj As BaseClasses.Configuration.DatabaseConnection) As String
            If sqlConnObj.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.NativeWindowsNet Then
                Return sqlConnObj.DatabaseName + " on " + sqlConnObj.DatabaseServerDisplayName
            ElseIf sqlConnObj.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.NativeOracleOci Then
                Return sqlConnObj.DatabaseServerDisplayName
            ElseIf sqlConnObj.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.OdbcMySQL Then
                Return sqlConnObj.DatabaseName + " on " + sqlConnObj.DatabaseServerDisplayName
            ElseIf sqlConnObj.TypeOfServer = BaseClasses.Configuration.DatabaseConnection.ServerType.OleDbAccess Then
                Return sqlConnObj.DatabaseName + " on " + sqlConnObj.DatabaseServerDisplayName
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Tries the exact label first, then the label with OfflineSuffix, e.g. "Sales on SRV1 -
        ''' OFFLINE", and returns Nothing if neither is found. For an unlisted server type the label
        ''' is Nothing; in VB concatenation that acts as an empty string, so the second lookup uses
        ''' " - OFFLINE".
        ''' </summary>
        Friend Function FindDatabaseNode(ByVal databasesNode As TypedTreeNode, ByVal sqlConnObj As BaseClasses.Configuration.DatabaseConnection) As TypedTreeNode
            Dim nodeLabel As String = Me.GetDatabaseLabel(sqlConnObj)
            Dim tmp As TypedTreeNode = CType(databasesNode.FindNodeByKey(nodeLabel, False), TypedTreeNode)

            ' Maybe we are offline?
            If IsNothing(tmp) Then
                tmp = CType(databasesNode.FindNodeByKey(nodeLabel + OfflineSuffix, False), TypedTreeNode)
            End If
            Return tmp
        End Function

        ''' <summary>
        ''' Exact key lookup only, with no offline fallback; databasesNode must not be Nothing.
        ''' </summary>
        Friend Function FindNodeByName(ByVal databasesNode As TypedTreeNode, ByVal databaseName As String) As TypedTreeNode
            Return CType(databasesNode.FindNodeByKey(databaseName, False), TypedTreeNode)
        End Function

#End Region

#Region "PageTypeMap"
        ' maps a table type to the label of its group in the tree
        Friend Function GetGroupLabel(ByVal pageType As String) As String
            ' Select Case takes the first Case that matches, case-sensitively. Where an enum name
            ' equals a literal above it, the literal arm is the one that runs. The enum arms add
            ' WORKFLOW, WORKFLOWJOURNAL and NAVMENU under "Tables". An unlisted type, lowercase
            ' text or Nothing gives Nothing.
            Select Case pageType
                Case "GENERIC", "TABLE", "USER"
                    Return "Tables"
                Case "VIEW", "USERVIEW"
                    Return "Views"
                Case "VIRTUAL"
                    Return "Custom Queries"
                Case TableDefinition2.TABLETYPES.GENERIC.ToString(),
                        TableDefinition2.TABLETYPES.USER.ToString(),
                        TableDefinition2.TABLETYPES.WORKFLOW.ToString(),
                        TableDefinition2.TABLETYPES.WORKFLOWJOURNAL.ToString(),
                        TableDefinition2.TABLETYPES.NAVMENU.ToString()
                    Return "Tables"
                Case TableDefinition2.TABLETYPES.VIEW.ToString(),
                            TableDefinition2.TABLETYPES.USERVIEW.ToString()
                    Return "Views"
                Case TableDefinition2.TABLETYPES.VIRTUAL.ToString()
                    Return "Custom Queries"
            End Select
            Return Nothing
        End Function

        ' Adds a red node for a database connection that has no Web.config setting
        Friend Function AddMissingConfigNode(ByVal databaseNode As TypedTreeNode, ByVal dbConnName As String) As TypedTreeNode
            Dim tnode As TypedTreeNode
            ' The node text is the connection name plus this suffix, while the Tag set below keeps
            ' the bare name, e.g. "Main" shows as "Main (missing Web.config setting)" but has Tag
            ' "Main".
            Dim tmpl As String = dbConnName + " (missing Web.config setting)"
            tnode = Me.AddNode(databaseNode, tmpl, TreeImage.database_gif, TreeImage.database_gif, TypedTreeNode.TreeNodeType.DatabaseConnection, TypedTreeNode.TreeNodeStatusType.Active, False)
            tnode.Tag = dbConnName
            tnode.ForeColor = System.Drawing.Color.Red
            Return tnode
        End Function

#End Region

#Region "Select Nodes"

        ''' <summary>
        ''' Searches only under the business layer node. It does nothing when that node is Nothing
        ''' or no key matches, and passes True to SelectTreeNode where RefreshNodeTree passes False.
        ''' </summary>
        Friend Sub SelectNodeByName(ByVal name As String)
            'Find and select the node
            If IsNothing(BusinessNodeField) = False Then
                Dim tnode As KeyedTreeNode
                tnode = BusinessNodeField.FindNodeByKey(name, False)
                If IsNothing(tnode) = False Then
                    SelectTreeNode(tnode, True)
                End If
            End If
        End Sub


        ''' <summary>
        ''' Just reads and writes EditingEnabled; setting it has no other effect in this property.
        ''' </summary>
        Friend Property AllowEditing() As Boolean
            Get
                Return EditingEnabled
            End Get
            Set(ByVal value As Boolean)
                EditingEnabled = value
            End Set
        End Property

#End Region


#Region "Event Delegates - Main"
        ''' <summary>
        ''' On a right-click, the node under the pointer becomes the selection before
        ''' UpdateContextMenuItems runs, so the menu reflects the clicked node; clicking empty space
        ''' makes SelectedNode Nothing. Any exception from either step is caught and ignored.
        ''' </summary>
        Private Sub OnTreeMouseDown(ByVal eventSender As Object, ByVal eventArgs As MouseEventArgs)
            Try
                If eventArgs.Button = MouseButtons.Right Then
                    SelectedNode = GetNodeAt(eventArgs.X, eventArgs.Y)
                    UpdateContextMenuItems()
                End If
            Catch ex As Exception
            End Try
        End Sub

#End Region


#Region "Event Delegates for ContextMenus"
#Region "Wizard Launching Stubs"

        ''' <summary>
        ''' This handler and the next three call MenuActions with no arguments and pass on neither
        ''' sender nor e.
        ''' </summary>
        Private Sub OnScanForChangesClick(ByVal sender As System.Object, ByVal e As EventArgs) Handles ScanChangesMenuItem.Click
            MenuActions.ScanForChanges()
        End Sub

        Private Sub OnAcceptChangesClick(ByVal sender As System.Object, ByVal e As EventArgs) Handles AcceptChangesMenuItem.Click
            MenuActions.AcceptChanges()
        End Sub

        Private Sub OnIncludeTableClick(ByVal sender As System.Object, ByVal e As EventArgs) Handles IncludeTableMenuItem.Click
            MenuActions.IncludeTable()
        End Sub

        Private Sub OnAllowEditingClick(ByVal sender As System.Object, ByVal e As EventArgs) Handles miAllowEditing.Click
            MenuActions.AllowEditing()
        End Sub

        ''' <summary>
        ''' Passes this item's sender and event arguments straight on to the main form's handler.
        ''' </summary>
        Private Sub OnCodeCustomizationsClick(ByVal sender As System.Object, ByVal e As EventArgs) Handles CodeCustomizationsItem.Click
            Main.MainForm.Instance.OnCodeCustomizationWizardClick(sender, e)
        End Sub

        ''' <summary>
        ''' Friend, so it can also be called directly. It returns without doing anything unless
        ''' ApplicationFolderHelper reports that an application is loaded.
        ''' </summary>
        Friend Sub OnCodeTelescopeClick(ByVal sender As System.Object, ByVal e As EventArgs) Handles CodeTelescopeMenuItem.Click
            If Not ApplicationFolderHelper.IsApplicationLoaded() Then
                Return
            End If
            SourceFileLocator.SelectPrimaryTab(SourceFileLocator.PrimaryTabs.CodeTelescope)
        End Sub

#End Region

#End Region


#Region "Application and database scripting utility functions"

        ''' <summary>
        ''' Mirrors the folder whose path is in the node's Tag. Subfolders come first: each is added
        ''' as a folder node with its path in Tag and then loaded recursively. After that come only
        ''' this level's .vb and .cs files; other files are skipped, and a folder named "obj" is
        ''' left out with everything under it.
        ''' </summary>
        Private Sub LoadCodeFolder(ByVal p_connectionNode As TypedTreeNode)
            Dim folderPath As String
            Try
                ' A Tag of Nothing gives Nothing here; Directory.Exists returns False for it, so
                ' nothing is added.
                folderPath = CType(p_connectionNode.Tag, String)
                If System.IO.Directory.Exists(folderPath) Then
                    Dim dirs() As String = Directory.GetDirectories(folderPath)

                    ' add all the folders and their sub-contents
                    Dim dir As String
                    For Each dir In dirs
                        Dim p_nodename As String = dir.Substring(dir.LastIndexOf("\") + 1)
                        ' The comparison is case-sensitive, so a folder named "Obj" or "OBJ" is
                        ' still loaded.
                        If p_nodename <> "obj" Then
                            Dim nodeFolder As TypedTreeNode = AddNode(p_connectionNode, p_nodename, TreeImage.folder_gif, TreeImage.folder_gif, TypedTreeNode.TreeNodeType.Folder, TypedTreeNode.TreeNodeStatusType.Active, False)
                            nodeFolder.Tag = dir
                            LoadCodeFolder(nodeFolder)
                        End If
                    Next


                    Dim files() As String = System.IO.Directory.GetFiles(folderPath)

                    ' add all top-level files
                    Dim file As String
                    For Each file In files
                        Dim node As String = file.Substring(file.LastIndexOf("\") + 1)
                        Dim newFile As TypedTreeNode = Nothing
                        ' EndsWith is case-sensitive, so a file like "Form1.VB" gets no node.
                        If node.EndsWith(".vb") Then
                            newFile = AddNode(p_connectionNode, node, TreeImage.VbIcon, TreeImage.VbIcon, TypedTreeNode.TreeNodeType.VisualBasicClass, TypedTreeNode.TreeNodeStatusType.Active, False)
                        ElseIf node.EndsWith(".cs") Then
                            newFile = AddNode(p_connectionNode, node, TreeImage.CsIcon, TreeImage.CsIcon, TypedTreeNode.TreeNodeType.CSharpClass, TypedTreeNode.TreeNodeStatusType.Active, False)
                        End If

                        If Not IsNothing(newFile) Then
                            newFile.Tag = file
                        End If
                    Next
                End If
                If p_connectionNode Is ActiveDatabaseNodeField AndAlso CType(p_connectionNode, KeyedTreeNode).NodeType Then
                    ActiveDatabaseNodeField = Nothing
                End If
            Catch ex As Exception
                ' Each recursive call has its own Try. A failure deep in the tree shows this box
                ' for that folder only, then the calling level's loop carries on with its next
                ' folder.
                System.Windows.Forms.MessageBox.Show("Unable to refresh tree. " + ex.Message, "Unable To Refresh Tree", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

        ' This function finds a node associated with an absolute OS file path

        Friend Function FindNodeByPath(ByVal absolutePath As String) As TypedTreeNode
            ' Gets the associated treenode from the treeview given the absolute path of the file
            Dim rv As TypedTreeNode = Nothing   ' assume we are going to fail.....

            Dim textInTree As String
            ' Normalises forward slashes to backslashes, so "C:/App/a.vb" can match a Tag of
            ' "C:\App\a.vb".
            textInTree = absolutePath.Replace("/"c, "\"c)
            ' Roots are searched in order, depth-first, and the first node whose Tag ends with the
            ' path, ignoring case, wins. A short relative path such as "a.vb" therefore matches
            ' whichever node ends with it first. Every root must be a TypedTreeNode, since For
            ' Each casts each one.
            For Each tn As TypedTreeNode In Nodes
                rv = FindNodeByTag(textInTree, tn)
                If Not IsNothing(rv) Then
                    Return rv
                End If
            Next
            Return rv
        End Function

        ''' <summary>
        ''' Checks the node itself before its children, so a node whose Tag ends with the path is
        ''' returned ahead of anything below it. Tags are compared through ToString, so non-string
        ''' Tags take part too.
        ''' </summary>
        Private Function FindNodeByTag(ByVal absolutePath As String, ByVal betterMatch As TypedTreeNode) As TypedTreeNode
            Dim rv As TypedTreeNode = Nothing

            If Not IsNothing(betterMatch.Tag) AndAlso InvariantUCase(betterMatch.Tag.ToString()).EndsWith(InvariantUCase(absolutePath), System.StringComparison.InvariantCulture) Then
                Return betterMatch
            Else
                For Each tn As TypedTreeNode In betterMatch.Nodes
                    rv = FindNodeByTag(absolutePath, tn)
                    If Not IsNothing(rv) Then
                        Return rv
                    End If
                Next
            End If
            Return rv
        End Function

#End Region


#Region "Set Tree Attributes"
        ' returns true if should create a designer file

        Private Function ShouldCreateDesignerFile(ByVal pageName As String) As Boolean
            ' Nothing returns False here, and an empty name returns False in the Select below.
            If IsNothing(pageName) Then
                Return False
            End If

            ' Normalises the name to .html and returns True only when it resolves to a page. That
            ' means an .aspx exists on disk, or, failing .aspx and .ascx, an .xml exists whose
            ' DesignerUtilities.ToDisplayPath result contains "<Type>Page</Type".
            Dim truncatedName As String = pageName

            ' Each Replace swaps every occurrence, and the three checks run in turn on the updated
            ' name. For example, "Home.aspx" becomes "Home.html", which matches neither later
            ' check, and later yields "Home.aspx" as aspxPageVersion.
            If truncatedName.EndsWith(".aspx") Then
                truncatedName = truncatedName.Replace(".aspx", ".html")
            End If

            If truncatedName.EndsWith(".ascx") Then
                truncatedName = truncatedName.Replace(".ascx", ".html")
            End If

            If truncatedName.EndsWith(".xml") Then
                truncatedName = truncatedName.Replace(".xml", ".html")
            End If

            Select Case truncatedName
                Case "" ' empty
                    Return False

                Case Else
                    ' Preview names, those ending in ".preview.html" or containing
                    ' "%isd_page_preview%_", always return False.
                    If Not (truncatedName.EndsWith(".preview.html") OrElse truncatedName.IndexOf("%isd_page_preview%_", StringComparison.InvariantCulture) >= 0) Then

                        Dim aspxPageVersion As String = truncatedName.Replace(".html", ".aspx")
                        Dim aspxControlVersion As String = truncatedName.Replace(".html", ".ascx")
                        Dim xmlFileName As String = truncatedName.Replace(".html", ".xml")
                        Dim determinedToBeAnAspxPage As Boolean
                        Dim determinedToBeAnAscxPage As Boolean


                        determinedToBeAnAspxPage = False
                        determinedToBeAnAscxPage = False

                        ' The .aspx check runs first, so when both Home.aspx and Home.ascx exist
                        ' the name counts as a page. A relative name is resolved against the
                        ' process's current directory.
                        If IO.File.Exists(aspxPageVersion) Then
                            determinedToBeAnAspxPage = True
                        ElseIf IO.File.Exists(aspxControlVersion) Then
                            determinedToBeAnAscxPage = True
                        ElseIf IO.File.Exists(xmlFileName) Then
                            Dim fileContents As String = DesignerUtilities.ToDisplayPath(xmlFileName)
                            If fileContents.IndexOf("<Type>Page</Type", StringComparison.InvariantCulture) >= 0 Then
                                determinedToBeAnAspxPage = True
                            Else
                                determinedToBeAnAscxPage = True
                            End If

                        End If

                        ' Names ending in these two selector names are forced to neither kind
                        ' after detection, so they always give False. The test is done in upper
                        ' invariant case, so "MyDateSelector.html" is caught too.
                        If truncatedName.ToUpper(CultureInfo.InvariantCulture).EndsWith("DATESELECTOR.HTML") OrElse truncatedName.ToUpper(CultureInfo.InvariantCulture).EndsWith("LARGELISTSELECTOR.HTML") Then
                            determinedToBeAnAspxPage = False
                            determinedToBeAnAscxPage = False
                        End If

                        ' Only the aspx outcome returns True; ascx and undetected names both end
                        ' in False.
                        If determinedToBeAnAspxPage Then
                            ' For aspx pages it should create a designer file
                            Return True
                        ElseIf determinedToBeAnAscxPage Then
                            ' For ascx pages it is not needed to create a designer file
                            Return False
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
            End Select
        End Function

#End Region

#Region "Event delegates"


        Private Sub UpdateSelection(ByVal multiSelect As Boolean)
        End Sub

        Friend Sub SuspendRefresh()
            RefreshSuspended = True
        End Sub

        Friend Sub ResumeRefresh()
            RefreshSuspended = False
        End Sub

        ''' <summary>
        ''' Returns at once while SuspendRefresh is in effect.
        ''' </summary>
        Private Sub OnRefreshRequested(ByVal sender As System.Object, ByVal e As EventArgs)
            If RefreshSuspended Then
                Return
            End If

        End Sub

        ''' <summary>
        ''' Calls ResetSelection only when the click leaves no node selected.
        ''' </summary>
        Private Sub OnTreeClick(ByVal sender As System.Object, ByVal e As EventArgs)
            If SelectedNode Is Nothing Then
                ResetSelection()
            End If
        End Sub

#End Region


    End Class
End Namespace
