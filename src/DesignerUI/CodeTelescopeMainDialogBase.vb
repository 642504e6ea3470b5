' Holds partial pieces of several designer dialogs and a chain of tree classes, NodeTreeBase,
' SharedLensTreeBase and DataSourceTreeSelector, each deriving from the one before. NodeTreeBase
' keeps the page settings and Shared helpers that search a DesignerTreeNode hierarchy depth-first
' and select a match in its TreeView. SharedLensTreeBase adds a shared SettingsWrapper and refills
' trees by clearing them first. DataSourceTreeSelector turns table types and node types into
' folder names, class node types and generated source file paths under the template directory, and
' checks that those files exist. Construction runs base first: settings are stored and Initialize
' runs before the shared lenses are stored.
#Region "Imports statements"

Imports System.Xml

Imports BaseClasses.Utils.StringUtils
Imports GalvaVik.Designer

Imports DotNetMagic.Common

Imports System.IO

#End Region

Namespace DesignerUI

   Partial Friend Class TableSortOptionsDialog

      ' CONSTANTS
      Friend Const SortKeyLimit As Integer = 10

      ' Attributes for sort order fields
      Friend Const SortByKey As String = "DataReaderSortBy"
      ''' <summary>
      ''' These attribute names sit beside SortByKey as keys for sort settings; AscendingText and
      ''' DescendingText are the direction words written with a sort field.
      ''' </summary>
      Friend Const AlwaysSortByKey As String = "DataReaderAlwaysSortBy"
      Friend Const AscendingText As String = "ASC"
      Friend Const DescendingText As String = "DESC"
      Friend Const PanelWidth As Integer = 280

      ''' <summary>
      ''' A single space joins a field name and its direction, giving text such as "Name ASC".
      ''' </summary>
      Friend Const SeparatorText As String = " "

      Private WithEvents _queryPanelTableCombo As ComboBox

      Friend Sub New()

         InitializeComponent()
         ' Handlers are attached only after InitializeComponent, because the controls do not exist
         ' until it has run.
         AddHandler _queryPanelTableCombo.SelectedValueChanged, AddressOf OnQueryPanelTableChanged
         AddHandler _secondarySortOrderCombo.SelectedValueChanged, AddressOf OnSecondarySortOrderChanged

      End Sub

      ''' <summary>
      ''' Wired through the Handles clause rather than AddHandler, so it needs no line in the
      ''' constructor; every change of the sort order combo refreshes the dependent controls.
      ''' </summary>
      Private Sub OnSortOrderChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sortOrderCombo.SelectedValueChanged

         Me.UpdateSortControls()

      End Sub

   End Class


   ''' <summary>
   ''' Base class for the code trees.
   ''' </summary>
   ''' <remarks></remarks>
   Partial Friend MustInherit Class NodeTreeBase

#Region "Instance variables"

      ''' <summary>
      ''' Stored by the constructor and exposed through CurrentSettings; it is the same PageSettings
      ''' object the caller passed in.
      ''' </summary>
      Friend _settings As PageSettings

      ''' <summary>
      ''' Relative folders with leading and trailing backslashes, so they can be joined straight
      ''' onto a base directory and a file name.
      ''' </summary>
      Friend Const HtmlPath As String = "\DesignerUI\CodeTelescope\Html\"
      Friend Const ImagesPath As String = "\DesignerUI\CodeTelescope\Images\"
      Friend Const XmlPath As String = "\DesignerUI\CodeTelescope\XML\"
      Friend Const OverridesEventsPropertiesFile As String = "OverridesEventsProperties.xml"

      Friend Const OverridesEventsPropertiesPath As String = "OverridesEventsProperties.xml"

      Friend Const PresentationLayerHierarchyFile As String = "PresentationLayerHierarchy.xml"

      Friend Const DataAccessLayerHierarchyFile As String = "DataAccessLayerHierarchy.xml"

      Friend Const ClickEventPrefix As String = "(click"

      ''' <summary>
      ''' Shared by every tree instance and Nothing until some code assigns it; the imageList and
      ''' imageIndicesHashtable properties return these fields as they are.
      ''' </summary>
      Friend Shared _iconImageList As ImageList = Nothing
      Friend Shared _nodeImageTable As Hashtable = Nothing

#End Region ' Instance variables

      ''' <summary>
      ''' Constructor
      ''' </summary>
      ''' <remarks></remarks>
      Friend Sub New(ByVal settings As PageSettings)

         MyBase.New()
         ' Assigned before Initialize runs, so anything Initialize reads through _settings or
         ' CurrentSettings already sees the passed value.
         _settings = settings
         Initialize()

      End Sub

      Friend ReadOnly Property CurrentSettings() As PageSettings
         Get
            Return _settings
         End Get
      End Property


#Region "Shared Methods"

      ''' <summary>
      ''' Searches depth-first in pre-order, testing the node itself before its children, and
      ''' returns the first node whose text contains nodeName in either case. For example, "table"
      ''' finds a node titled "Customers Table". An empty nodeName matches the starting node,
      ''' because IndexOf of an empty string is 0. A Nothing nodeName throws on ToUpper.
      ''' </summary>
      Friend Shared Function FindNodeContainingText(ByVal nodes As DesignerCatalog.DesignerTreeNode, ByVal nodeName As String) As DesignerCatalog.DesignerTreeNode

         If IsNothing(nodes) Then Return Nothing

         If nodes.Text.ToUpper(System.Globalization.CultureInfo.InvariantCulture).IndexOf(nodeName.ToUpper(System.Globalization.CultureInfo.InvariantCulture)) >= 0 Then
            Return nodes
         End If

         Dim n2 As DesignerCatalog.DesignerTreeNode
         For Each n As DesignerCatalog.DesignerTreeNode In nodes.Nodes
            n2 = FindNodeContainingText(n, nodeName)
            If Not IsNothing(n2) Then
               Return n2
            End If
         Next

         Return Nothing

      End Function

      ''' <summary>
      ''' Picks a search by its optional arguments. With no nodeText, the whole subtree is searched
      ''' for exact text equal to nodeName. With nodeText but the default Invalid type,
      ''' TraverseTreeAndSelectTextAndNodeType is used; with both given, the NodeTypes variant is
      ''' used. A node is selected only when one is found and it belongs to a TreeView; otherwise
      ''' the call does nothing.
      ''' </summary>
      Friend Shared Sub SelectNode(ByVal node As DesignerCatalog.DesignerTreeNode, ByVal nodeName As String, Optional ByVal nodeText As String = "", Optional ByVal nodeType As DesignerCatalog.NodeTypes = DesignerCatalog.NodeTypes.Invalid)

         If IsNothing(node) Then Return
         If IsNothing(nodeName) Then Return

         Dim n As DesignerCatalog.DesignerTreeNode
         ' In VB a Nothing string compares equal to "", so passing Nothing for nodeText also takes
         ' the exact-text branch.
         If nodeText = "" Then
            n = FindNodeByExactText(node, nodeName)
         ElseIf nodeType = DesignerCatalog.NodeTypes.Invalid Then
            n = TraverseTreeAndSelectTextAndNodeType(node, nodeName, nodeText)
         Else
            n = TraverseTreeAndSelectTextAndNodeTypes(node, nodeName, nodeText, nodeType)
         End If
         If Not IsNothing(n) Then
            If Not IsNothing(n.TreeView) Then
               n.TreeView.SelectedNode = n
            End If

         End If
      End Sub

      ''' <summary>
      ''' Uses the same pre-order, first-match walk as FindNodeContainingText, but both texts are
      ''' put through InvariantUCase and must be equal as whole strings, not merely contain one
      ''' another.
      ''' </summary>
      Friend Shared Function FindNodeByExactText(ByVal nodes As DesignerCatalog.DesignerTreeNode, ByVal nodeName As String) As DesignerCatalog.DesignerTreeNode

         If IsNothing(nodes) Then Return Nothing

         If BaseClasses.Utils.StringUtils.InvariantUCase(nodes.Text).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(nodeName)) Then
            Return nodes
         End If

         Dim n2 As DesignerCatalog.DesignerTreeNode
         For Each n As DesignerCatalog.DesignerTreeNode In nodes.Nodes
            n2 = FindNodeByExactText(n, nodeName)
            If Not IsNothing(n2) Then
               Return n2
            End If
         Next

         Return Nothing

      End Function

      ''' <summary>
      ''' Clears the existing nodes before refilling through populateTreeNodeWithTreeItems, so
      ''' repeated calls do not duplicate entries; the result is True on every return.
      ''' </summary>
      Protected Function ClearAndFillTree(ByVal tree As System.Windows.Forms.TreeView) As Boolean

         tree.Nodes.Clear()
         populateTreeNodeWithTreeItems(tree)

         Return True

      End Function

      Protected Sub ShowPlaceholderPage(ByVal browser As AxSHDocVw.AxWebBrowser)

         Main.MainForm.NavigateToHtml(browser, "<h1>Todo</h1>")

      End Sub

      ''' <summary>
      ''' Computed on each read through GetDesignerPath; nothing is cached here.
      ''' </summary>
      Friend Shared ReadOnly Property kstrHelpBaseDirectory() As String
         Get
            Return GalvaVik.Designer.SharedUtils.GetDesignerPath("", "")
         End Get
      End Property

      Friend Shared ReadOnly Property imageList() As ImageList
         Get
            Return _iconImageList
         End Get
      End Property

      Friend Shared ReadOnly Property imageIndicesHashtable() As Hashtable
         Get
            Return _nodeImageTable
         End Get
      End Property

      Friend Sub OnAsyncComplete(ByVal ar As System.IAsyncResult)

      End Sub

#End Region ' Shared Methods

      ''' <summary>
      ''' Fixed positions 0 to 29 used as icon indexes; ExpandNodeFiles, for example, uses
      ''' tablesIcon (22), viewsIcon (23) and customQueriesIcon (24).
      ''' </summary>
      Friend Enum IconIndices
         blankIcon = 0
         classesIcon = 1
         ccfIcon = 2
         eventsIcon = 3
         eventsDefinedIcon = 4
         overridesIcon = 5
         overridesDefinedIcon = 6
         commonlyCustomizedFunctionsIcon = 7
         propertiesIcon = 8
         buttonIcon = 9
         controlIcon = 10
         fieldIcon = 11
         filterIcon = 12
         imageIcon = 13
         labelsAndLiteralsIcon = 14
         otherIcon = 15
         recordIcon = 16
         tableIcon = 17
         fieldValueHyperlink = 18
         applicationIcon = 19
         folderIcon = 20
         pageIcon = 21
         tablesIcon = 22
         viewsIcon = 23
         customQueriesIcon = 24
         storedProcedureIcon = 25
         presentationLayerIcon = 26
         dataAccessLayerIcon = 27
         storedProceduresLayerIcon = 28
         businessLayerIcon = 29
      End Enum

   End Class


   Partial Friend Class TextInputPanel

      Friend Sub New()

         InitializeComponent()

      End Sub

   End Class


   ''' <summary>
   ''' Abstract class with common code for code trees and lenses.
   ''' </summary>
   ''' <remarks></remarks>
   Friend MustInherit Class SharedLensTreeBase
      Inherits NodeTreeBase


      ''' <summary>
      ''' Set only after the base constructor has returned, so it is still Nothing while
      ''' NodeTreeBase.Initialize runs.
      ''' </summary>
      Friend _sharedLenses As SettingsWrapper


      Friend Sub New(ByVal settings As PageSettings, ByVal sharedLenses As SettingsWrapper)

         MyBase.New(settings)

         _sharedLenses = sharedLenses

      End Sub

#Region "Overridden Methods"

      ''' <summary>
      ''' The preselect arguments are ignored here: the tree is simply cleared and refilled, and the
      ''' result comes from ClearAndFillTree.
      ''' </summary>
      Friend Overrides Function PopulateTree(ByVal tree As System.Windows.Forms.TreeView, Optional ByVal nodeTextToPreselect As String = Nothing, Optional ByVal nodeTypeToSelect As DesignerCatalog.NodeTypes = DesignerCatalog.NodeTypes.Invalid) As Boolean

         Return ClearAndFillTree(tree)

      End Function

      Friend Overrides Sub ShowPlaceholderPage2(ByVal browser As AxSHDocVw.AxWebBrowser)

         ShowPlaceholderPage(browser)

      End Sub

#End Region

      Protected ReadOnly Property SharedLens() As SettingsWrapper
         Get
            Return _sharedLenses
         End Get
      End Property

   End Class


   Partial Friend Class ValueSourceDialog

#Region "Instance variables"

      Friend _isWrappingAllowed As Boolean
      Friend _passthrough As GalvaVik.Designer.ComponentDefinitions.PassthroughValue
      ''' <summary>
      ''' Key names for options of a value source; they sit beside the wrapping flag and the
      ''' passthrough value held in this dialog's fields.
      ''' </summary>
      Friend Const HtmlEncodeWhiteSpaceKey As String = "HtmlEncodeWhiteSpace"
      Friend Const AllowWrappingKey As String = "AllowWrapping"
#End Region ' Instance variables

      Friend Sub New()

         InitializeComponent()
         ' Attached after InitializeComponent has created the radio buttons, so each button's
         ' Click reaches its handler.
         AddHandler _useTextRadio.Click, AddressOf OnUseTextClick
         AddHandler _useResourceRadio.Click, AddressOf OnUseResourceClick

      End Sub

   End Class


   Partial Friend Class DataSourceTreeSelector


      Inherits SharedLensTreeBase


      Friend Sub New(ByVal settings As PageSettings, ByVal sharedLenses As SettingsWrapper)

         MyBase.New(settings, sharedLenses)

      End Sub


#Region "Private Auxilliary methods"
      ''' <summary>
      ''' Maps a table-type string to its folder caption: "TABLE" gives "Tables", "USERVIEW" gives
      ''' "Views", and "VIRTUAL" gives "Custom Queries". Matching is by exact, case-sensitive
      ''' string. A type that matches no case reaches End Function and returns Nothing.
      ''' </summary>
      Private Function mapTableTypeToFolderName(ByVal strTableType As String) As String


         Select Case strTableType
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
            Case TableDefinition2.TABLETYPES.VIEW.ToString(), TableDefinition2.TABLETYPES.USERVIEW.ToString()
               Return "Views"
            Case TableDefinition2.TABLETYPES.VIRTUAL.ToString()
               Return "Custom Queries"
         End Select

      End Function


      ''' <summary>
      ''' Builds the expected generated-file path for a node and reports whether that file exists.
      ''' The suffix comes from the configured code language, and the class-kind word (Table,
      ''' Record, View or Query) comes from the node type.
      ''' </summary>
      Friend Function HasDataAccessFile(ByVal nodeType As DesignerCatalog.NodeTypes, ByVal nodeName As String) As Boolean

         Dim strFileSuffix As String = ""
         Select Case AppInfoSettings.Current.GetCodeLanguageFromString()
            Case System.Management.CodeLanguage.CSharp
               strFileSuffix = ".cs"
            Case System.Management.CodeLanguage.VB
               strFileSuffix = ".vb"
         End Select

         Dim strFileName As String
         Dim nodeNameModified As String = nodeName
         ' Spaces and dots in the formatted name then become underscores. A formatted name
         ' "dbo.Order Items" with DATableClassWithPK under VB gives "<template
         ' directory>\dbo_Order_ItemsTable.vb".
         nodeNameModified = NameFormatter.convertStringToLegalNetObjectStringBackwardsCompatible(nodeNameModified)

         strFileName = ""

         Select Case nodeType
            Case DesignerCatalog.NodeTypes.DATableClassWithPK, DesignerCatalog.NodeTypes.DATableClassWithoutPK
               strFileName = DesignerContext.GetTemplateDirectory() & "\" & (nodeNameModified.Replace(" ", "_")).Replace(".", "_") & "Table" & strFileSuffix
            Case DesignerCatalog.NodeTypes.DARecordClassWithPK, DesignerCatalog.NodeTypes.DARecordClassWithoutPK, _
                 DesignerCatalog.NodeTypes.DAViewRecordClassWithPK, DesignerCatalog.NodeTypes.DAViewRecordClassWithoutPK, _
                 DesignerCatalog.NodeTypes.DAQueryRecordClassWithPK, DesignerCatalog.NodeTypes.DAQueryRecordClassWithoutPK
               strFileName = DesignerContext.GetTemplateDirectory() & "\" & (nodeNameModified.Replace(" ", "_")).Replace(".", "_") & "Record" & strFileSuffix
            Case DesignerCatalog.NodeTypes.DAViewTableClassWithPK, DesignerCatalog.NodeTypes.DAViewTableClassWithoutPK
               strFileName = DesignerContext.GetTemplateDirectory() & "\" & (nodeNameModified.Replace(" ", "_")).Replace(".", "_") & "View" & strFileSuffix
            Case DesignerCatalog.NodeTypes.DAQueryTableClassWithPK, DesignerCatalog.NodeTypes.DAQueryTableClassWithoutPK
               strFileName = DesignerContext.GetTemplateDirectory() & "\" & (nodeNameModified.Replace(" ", "_")).Replace(".", "_") & "Query" & strFileSuffix
         End Select

         ' For a node type not listed above, strFileName stays empty, and File.Exists returns
         ' False for an empty path, so the result is False.
         If File.Exists(strFileName) Then
            Return True
         End If
         Return False

      End Function

      ''' <summary>
      ''' Combines a folder name, a base node type and a key flag into a data-access class node
      ''' type. The folder name is compared case-insensitively with "TABLES" and "VIEWS", and any
      ''' other name is treated as queries. For example, "views" with Record and pk True gives
      ''' DAViewRecordClassWithPK. A base type not handled in the chosen branch gives Invalid, and a
      ''' Nothing nodeName throws on ToUpper.
      ''' </summary>
      Private Function ccftype(ByVal nodeName As String, ByVal nodeType As DesignerCatalog.NodeTypes, ByVal pk As Boolean) As DesignerCatalog.NodeTypes

         If nodeName.ToUpper(System.Globalization.CultureInfo.InvariantCulture).Equals("TABLES") Then
            If nodeType = DesignerCatalog.NodeTypes.Table Then
               If pk Then
                  Return DesignerCatalog.NodeTypes.DATableClassWithPK
               Else
                  Return DesignerCatalog.NodeTypes.DATableClassWithoutPK
               End If
            ElseIf nodeType = DesignerCatalog.NodeTypes.Record Then
               If pk Then
                  Return DesignerCatalog.NodeTypes.DARecordClassWithPK
               Else
                  Return DesignerCatalog.NodeTypes.DARecordClassWithoutPK
               End If
            ElseIf nodeType = DesignerCatalog.NodeTypes.SqlTable Then
               If pk Then
                  Return DesignerCatalog.NodeTypes.DASqlTableClassWithPK
               Else
                  Return DesignerCatalog.NodeTypes.DASqlTableClassWithoutPK
               End If
            Else
               Return DesignerCatalog.NodeTypes.Invalid
            End If
         ElseIf nodeName.ToUpper(System.Globalization.CultureInfo.InvariantCulture).Equals("VIEWS") Then
            If nodeType = DesignerCatalog.NodeTypes.View Then
               If pk Then
                  Return DesignerCatalog.NodeTypes.DAViewTableClassWithPK
               Else
                  Return DesignerCatalog.NodeTypes.DAViewTableClassWithoutPK
               End If
            ElseIf nodeType = DesignerCatalog.NodeTypes.Record Then
               If pk Then
                  Return DesignerCatalog.NodeTypes.DAViewRecordClassWithPK
               Else
                  Return DesignerCatalog.NodeTypes.DAViewRecordClassWithoutPK
               End If
            ElseIf nodeType = DesignerCatalog.NodeTypes.SqlView Then
               If pk Then
                  Return DesignerCatalog.NodeTypes.DAViewSqlTableClassWithPK
               Else
                  Return DesignerCatalog.NodeTypes.DAViewSqlTableClassWithoutPK
               End If
            Else
               Return DesignerCatalog.NodeTypes.Invalid
            End If
         Else
            ' Queries
            If nodeType = DesignerCatalog.NodeTypes.Query Then
               If pk Then
                  Return DesignerCatalog.NodeTypes.DAQueryTableClassWithPK
               Else
                  Return DesignerCatalog.NodeTypes.DAQueryTableClassWithoutPK
               End If
            ElseIf nodeType = DesignerCatalog.NodeTypes.Record Then
               If pk Then
                  Return DesignerCatalog.NodeTypes.DAQueryRecordClassWithPK
               Else
                  Return DesignerCatalog.NodeTypes.DAQueryRecordClassWithoutPK
               End If
            ElseIf nodeType = DesignerCatalog.NodeTypes.SqlQuery Then
               If pk Then
                  Return DesignerCatalog.NodeTypes.DAQuerySqlTableClassWithPK
               Else
                  Return DesignerCatalog.NodeTypes.DAQuerySqlTableClassWithoutPK
               End If
            Else
               Return DesignerCatalog.NodeTypes.Invalid
            End If
         End If

      End Function

#End Region


#Region "Overridden Methods"


      ''' <summary>
      ''' Uses the node's text, with dots turned into underscores, to build two file names: a class
      ''' file from GetClassFileName and a base class file from GetBaseClassFileName. Both are
      ''' located in the template directory. The method returns False only when neither file exists;
      ''' otherwise both paths are handed to setupCommonlyCustomizedFunctionsNode, class file first.
      ''' </summary>
      Friend Function ExpandNodeFiles(ByVal nodeName As DesignerCatalog.DesignerTreeNode, ByVal nodeType As DesignerCatalog.NodeTypes, ByVal pk As Boolean, Optional ByVal nodeTextToPreselect As String = Nothing, Optional ByVal nodeTypeToSelect As DesignerCatalog.NodeTypes = DesignerCatalog.NodeTypes.Invalid) As Boolean

         Dim nodeTextUnderscored As String = nodeName.Text.Replace(".", "_")
         Dim strJavaFileName As String = ""
         Dim strDotNetFileName As String = ""
         Dim iTIOpenIndex As Integer = IconIndices.tablesIcon
         Dim strFolderName As String = ""

         ' DATable gives "Tables" and Views gives "Views"; every other node type is treated as a
         ' query folder.
         If nodeType = DesignerCatalog.NodeTypes.DATable Then
            strFolderName = "Tables"
            iTIOpenIndex = IconIndices.tablesIcon
         ElseIf nodeType = DesignerCatalog.NodeTypes.Views Then
            strFolderName = "Views"
            iTIOpenIndex = IconIndices.viewsIcon
         Else
            strFolderName = "Queries"
            iTIOpenIndex = IconIndices.customQueriesIcon
         End If

         ' When the configured language is neither C# nor VB, both file names stay empty and the
         ' paths end in a bare backslash.
         Select Case AppInfoSettings.Current.GetCodeLanguageFromString()
            Case System.Management.CodeLanguage.CSharp
               strJavaFileName = NameFormatter.GetClassFileName(nodeTextUnderscored, System.Management.CodeLanguage.CSharp)
               strDotNetFileName = NameFormatter.GetBaseClassFileName(nodeTextUnderscored, System.Management.CodeLanguage.CSharp)
            Case System.Management.CodeLanguage.VB
               strJavaFileName = NameFormatter.GetClassFileName(nodeTextUnderscored, System.Management.CodeLanguage.VB)
               strDotNetFileName = NameFormatter.GetBaseClassFileName(nodeTextUnderscored, System.Management.CodeLanguage.VB)
         End Select

         Dim designerDataAccess As String = DesignerContext.GetTemplateDirectory()
         Dim strFullPathJavaFileName As String = designerDataAccess & "\" & strJavaFileName
         Dim strFullPathDotNetFileName As String = designerDataAccess & "\" & strDotNetFileName

         ' One existing file is enough to continue, so the second call below may receive a path
         ' that does not exist.
         If Not File.Exists(strFullPathJavaFileName) AndAlso Not File.Exists(strFullPathDotNetFileName) Then
            Return False
         End If

         Me.setupCommonlyCustomizedFunctionsNode(nodeName, strFullPathJavaFileName, strFolderName, pk, nodeTextToPreselect, nodeTypeToSelect)
         Me.setupCommonlyCustomizedFunctionsNode(nodeName, strFullPathDotNetFileName, strFolderName, pk, nodeTextToPreselect, nodeTypeToSelect)

         Return True


      End Function

      ''' <summary>
      ''' Thin wrapper that passes its optional preselection arguments straight to FillTreeAndSelect
      ''' and returns its result.
      ''' </summary>
      Private Function BuildTree(ByVal tree As System.Windows.Forms.TreeView, Optional ByVal nodeTextToPreselect As String = Nothing, Optional ByVal nodeTypeToSelect As DesignerCatalog.NodeTypes = DesignerCatalog.NodeTypes.Invalid) As Boolean

         Return Me.FillTreeAndSelect(tree, nodeTextToPreselect, nodeTypeToSelect)

      End Function

      ''' <summary>
      ''' Reads nodeName.Text for the search, so a Nothing nodeName throws before any root is
      ''' checked.
      ''' </summary>
      Private Function mySelectNode(ByVal tree As System.Windows.Forms.TreeView, ByVal nodeName As DesignerCatalog.DesignerTreeNode) As Boolean

         ' Every root node and its descendants are searched. On an empty tree nothing is found
         ' and the result is False.
         ' Nothing gets selected; this only tests whether the text is present.
         Dim n As DesignerCatalog.DesignerTreeNode = Nothing
         For Each root As DesignerCatalog.DesignerTreeNode In tree.Nodes
            n = NodeTreeBase.FindNodeByExactText(root, nodeName.Text)
            If Not IsNothing(n) Then Exit For
         Next
         If IsNothing(n) Then
            Return False
         End If
         Return True
      End Function

      ''' <summary>
      ''' Goes straight to NodeTreeBase.ShowPlaceholderPage through MyBase, giving the same page
      ''' that SharedLensTreeBase shows.
      ''' </summary>
      Friend Overrides Sub ShowPlaceholderPage2(ByVal browser As AxSHDocVw.AxWebBrowser)

         MyBase.ShowPlaceholderPage(browser)

      End Sub

#End Region


   End Class


End Namespace
