Imports System.IO

Namespace DesignerUI

    ''' <summary>
    ''' What the code telescope's layer lenses share: the catalogue's node kinds (TelescopeShared.NodeTypes
    ''' is DesignerCatalog.NodeTypes), the tree node they build, the search helpers and the depth levels.
    ''' </summary>
    Public Class TelescopeShared
        Inherits DesignerCatalog

        ''' <summary>
        ''' Depths of a lense: the N-tier overview, then the tables and views of a layer.
        ''' </summary>
        Public Enum MagnificationLevels
            NTierNtimesN = 0
            TablesAndViews = 1
        End Enum

        ''' <summary>
        ''' A telescope tree node: the catalogue's tree node, with its text, node kind, value (a table
        ''' name or a file path) and payload.
        ''' </summary>
        Public Class TelescopeTreeNode
            Inherits DesignerCatalog.DesignerTreeNode

            Public Sub New(ByVal text As String, ByVal type As NodeTypes, ByVal value As String, ByVal data As Object)
                MyBase.New(text, type, value, data)
            End Sub

        End Class

        ''' <summary>
        ''' Searches and selects nodes of a telescope tree, depth first, parent before children.
        ''' </summary>
        Public Class Lense

            ''' <summary>The first node whose whole text matches, ignoring case.</summary>
            Public Shared Function FindNodeByText(ByVal node As TreeNode, ByVal text As String) As TelescopeTreeNode
                Return FindNode(node, text, Nothing, NodeTypes.Invalid, False)
            End Function

            ''' <summary>The first node whose text contains the given text, ignoring case.</summary>
            Public Shared Function FindNodeContainingText(ByVal node As TreeNode, ByVal text As String) As TelescopeTreeNode
                Return FindNode(node, text, Nothing, NodeTypes.Invalid, True)
            End Function

            ''' <summary>
            ''' Selects in its tree the first node with this text; a value and a kind, when given, must match too.
            ''' </summary>
            Public Shared Sub SelectThisNode(ByVal node As TreeNode, ByVal text As String, ByVal value As String, ByVal type As NodeTypes)
                Dim found As TelescopeTreeNode = FindNode(node, text, value, type, False)
                If Not IsNothing(found) AndAlso Not IsNothing(found.TreeView) Then
                    found.TreeView.SelectedNode = found
                End If
            End Sub

            Private Shared Function FindNode(ByVal node As TreeNode, ByVal text As String, ByVal value As String, ByVal type As NodeTypes, ByVal containing As Boolean) As TelescopeTreeNode
                If IsNothing(node) OrElse IsNothing(text) Then Return Nothing
                Dim telescopeNode As TelescopeTreeNode = TryCast(node, TelescopeTreeNode)
                If Not IsNothing(telescopeNode) Then
                    Dim nodeText As String = telescopeNode.Text.ToUpperInvariant()
                    Dim textMatches As Boolean
                    If containing Then
                        textMatches = nodeText.IndexOf(text.ToUpperInvariant()) >= 0
                    Else
                        textMatches = nodeText = text.ToUpperInvariant()
                    End If
                    If textMatches AndAlso (String.IsNullOrEmpty(value) OrElse telescopeNode.Value = value) _
                            AndAlso (type = NodeTypes.Invalid OrElse telescopeNode.Type = type) Then
                        Return telescopeNode
                    End If
                End If
                For Each child As TreeNode In node.Nodes
                    Dim found As TelescopeTreeNode = FindNode(child, text, value, type, containing)
                    If Not IsNothing(found) Then Return found
                Next
                Return Nothing
            End Function

        End Class

    End Class

    ''' <summary>
    ''' The state of one code telescope that its lenses read and change: the depth shown, the node
    ''' selected at each depth, the page's code-behind file and table, and the build prompt.
    ''' </summary>
    Public Class TelescopeSettings

        ''' <summary>When set, the lenses show generated classes they hide otherwise (SqlTableGen).</summary>
        Public Shared ShowAll As Boolean = False

        Private _magnificationDepth As Integer
        Private _previousMagnificationDepth As Integer
        Private ReadOnly _selectedNodes As New Hashtable

        Public IsTreeSelected As Boolean
        Public BuildPromptDisplayed As Boolean
        Public CodeBehindFilepath As String
        Public TableName As String

        ''' <summary>Setting a new depth keeps the old one as PreviousMagnificationDepth and clears the selection flag.</summary>
        Public Property MagnificationDepth() As Integer
            Get
                Return _magnificationDepth
            End Get
            Set(ByVal value As Integer)
                _previousMagnificationDepth = _magnificationDepth
                _magnificationDepth = value
                IsTreeSelected = False
            End Set
        End Property

        Public ReadOnly Property PreviousMagnificationDepth() As Integer
            Get
                Return _previousMagnificationDepth
            End Get
        End Property

        ''' <summary>The page's code is not generated yet: its code-behind file does not exist.</summary>
        Public ReadOnly Property NeedToBuildApplication() As Boolean
            Get
                Return String.IsNullOrEmpty(CodeBehindFilepath) OrElse Not File.Exists(CodeBehindFilepath)
            End Get
        End Property

        ''' <summary>The code-behind file exists but is older than its page (Page.aspx.vb against Page.aspx).</summary>
        Public ReadOnly Property DoesCodeBehindExistButIsOutOfDate() As Boolean
            Get
                If NeedToBuildApplication Then Return False
                Dim pagePath As String = Path.Combine(Path.GetDirectoryName(CodeBehindFilepath), Path.GetFileNameWithoutExtension(CodeBehindFilepath))
                Return File.Exists(pagePath) AndAlso File.GetLastWriteTime(CodeBehindFilepath) < File.GetLastWriteTime(pagePath)
            End Get
        End Property

        ''' <summary>Remembers the node as the selection at the current depth.</summary>
        Public Sub SetTreeSelection(ByVal node As TelescopeShared.TelescopeTreeNode)
            _selectedNodes(_magnificationDepth) = node
            IsTreeSelected = True
        End Sub

        Public Function GetPreviouslySelectedNodeAtThisLevel(ByVal depth As Integer) As TelescopeShared.TelescopeTreeNode
            Return CType(_selectedNodes(depth), TelescopeShared.TelescopeTreeNode)
        End Function

        ''' <summary>Fills the tree with the N-tier overview: one node for each layer.</summary>
        Public Sub PopulateNTierLevel(ByVal tree As TreeView)
            tree.Nodes.Clear()
            tree.Nodes.Add(New TelescopeShared.TelescopeTreeNode(DesignerCatalog.PresentationLayerName, DesignerCatalog.NodeTypes.PresentationLayer, Nothing, Nothing))
            tree.Nodes.Add(New TelescopeShared.TelescopeTreeNode(DesignerCatalog.BusinessLayerName, DesignerCatalog.NodeTypes.BusinessLayer, Nothing, Nothing))
            tree.Nodes.Add(New TelescopeShared.TelescopeTreeNode(DesignerCatalog.DataAccessLayerName, DesignerCatalog.NodeTypes.DataAccessLayer, Nothing, Nothing))
            tree.Nodes.Add(New TelescopeShared.TelescopeTreeNode(DesignerCatalog.StoredProceduresName, DesignerCatalog.NodeTypes.StoredProceduresLayer, Nothing, Nothing))
        End Sub

        ''' <summary>Puts the depth shown before the top node's text, once: "[1] Business Layer".</summary>
        Public Sub AddPrefixToTopNode(ByVal tree As TreeView)
            If IsNothing(tree.TopNode) Then Return
            Dim prefix As String = "[" & _magnificationDepth & "] "
            If Not tree.TopNode.Text.StartsWith(prefix) Then
                tree.TopNode.Text = prefix & tree.TopNode.Text
            End If
        End Sub

    End Class

    ''' <summary>
    ''' The settings of the code telescope's trees (the newer trees' name for TelescopeSettings).
    ''' </summary>
    Public Class PageSettings
        Inherits TelescopeSettings

        ''' <summary>The node kind of that name (as the hierarchy files write it), ignoring case; Invalid when there is none.</summary>
        Public Shared Function GetNodeTypeNumber(ByVal type As String) As DesignerCatalog.NodeTypes
            Dim nodeType As DesignerCatalog.NodeTypes
            If Not String.IsNullOrEmpty(type) AndAlso [Enum].TryParse(type.Trim(), True, nodeType) _
                    AndAlso [Enum].IsDefined(GetType(DesignerCatalog.NodeTypes), nodeType) Then
                Return nodeType
            End If
            Return DesignerCatalog.NodeTypes.Invalid
        End Function

    End Class

    ''' <summary>
    ''' Base of the code telescope's layer lenses: each fills a tree with its layer at the depth its
    ''' settings name and describes its layer in a browser.
    ''' </summary>
    Public MustInherit Class LayerLense
        Inherits TelescopeShared

        Private ReadOnly _settings As TelescopeSettings
        Private ReadOnly _sharedLenses As SharedLenseCollection

        Public Sub New(ByVal settings As TelescopeSettings, ByVal sharedLenses As SharedLenseCollection)
            _settings = settings
            _sharedLenses = sharedLenses
        End Sub

        Public ReadOnly Property Settings() As TelescopeSettings
            Get
                Return _settings
            End Get
        End Property

        Public ReadOnly Property SharedLenses() As SharedLenseCollection
            Get
                Return _sharedLenses
            End Get
        End Property

        Public MustOverride Function PopulateTree(ByVal tree As TreeView, Optional ByVal nodeTextToSelect As String = Nothing, Optional ByVal nodeTypeToSelect As NodeTypes = NodeTypes.Invalid) As Boolean

        Public MustOverride Sub ShowDescription(ByVal browser As AxSHDocVw.AxWebBrowser)

        ''' <summary>Selects the first leaf of the tree, depth first, and keeps it as the selection at this depth.</summary>
        Protected Sub SelectFirstLeafNodeByVal(ByVal tree As TreeView)
            Dim node As TreeNode = tree.TopNode
            While Not IsNothing(node) AndAlso node.Nodes.Count > 0
                node = node.Nodes(0)
            End While
            If IsNothing(node) Then Return
            tree.SelectedNode = node
            If TypeOf node Is TelescopeTreeNode Then
                Settings.SetTreeSelection(CType(node, TelescopeTreeNode))
            End If
        End Sub

        ''' <summary>The description of a lense that has none of its own: its layer's name.</summary>
        Protected Sub StubShowDescription(ByVal browser As AxSHDocVw.AxWebBrowser)
            browser.DocumentText = "<html><body><h1>" & System.Net.WebUtility.HtmlEncode(Me.GetType().Name) & "</h1></body></html>"
        End Sub

    End Class

End Namespace
