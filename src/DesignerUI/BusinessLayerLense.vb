' Builds the "Business Layer" branch of a designer tree view. For each database connection found
' in the application directory, it lists the linked tables, views and custom queries whose
' generated business-layer source files exist on disk. PopulateTree is the entry point: at the
' tables-and-views depth it calls PopulateTablesViewsQueriesAndClasses. That method adds a folder
' per object, checks the expected class file with isBusinessLayerBuilt, and hands the folder to
' PopulateClassHierarchy, which finds the table-access and record files for
' PopulateClassHierarchyForFile to parse, mapping each class to a node type through GetNodeType.
' If an expected file is missing, population stops with False, PopulateTree warns once and falls
' back to the N-tier depth, then it restores or picks a selected leaf node.
Option Strict On
Option Explicit On

Imports System.IO
Imports GalvaVik.DesignerUI.TelescopeShared
Imports GalvaVik.DesignerUI.TelescopeShared.TelescopeTreeNode
Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Definition
Imports BaseClasses.Utils

Namespace DesignerUI
  ''' <summary>
  ''' Tree content comes from generated files in the business-layer folder, not only from schema
  ''' metadata, so linked objects show no classes here until their code files exist.
  ''' </summary>
  Public Class BusinessLayerLense
    Inherits LayerLense

    Public Sub New(ByVal settings As TelescopeSettings, ByVal sharedLenses As SharedLenseCollection)
      MyBase.New(settings, sharedLenses)
    End Sub

    ''' <summary>
    ''' Maps a raw table type string to one of three folder categories: "Tables", "Views" or "Custom
    ''' Queries". Literal strings are tested first, then the TABLETYPES enum names, so several
    ''' spellings land in the same bucket. A type matching no branch leaves the result unassigned,
    ''' so the function returns Nothing, which the caller's Select Case then skips.
    ''' </summary>
    Private Function StandardizeTableType(ByVal tableType As String) As String
      Dim TableTypeReturnString As String
      If tableType = "GENERIC" OrElse tableType = "TABLE" OrElse tableType = "USER" Then
        '"USER" is for tables created by Import wizard in environments before v3.0
        TableTypeReturnString = "Tables"
      ElseIf tableType = "VIEW" OrElse tableType = "USERVIEW" Then
        '"USERVIEW" tableType is for Views create for an Imported tables in environments before v3.0
        TableTypeReturnString = "Views"
      ElseIf tableType = "VIRTUAL" Then
        TableTypeReturnString = "Custom Queries"
      ElseIf tableType = TABLETYPES.GENERIC.ToString OrElse _
        tableType = TABLETYPES.USER.ToString _
        OrElse tableType = TABLETYPES.WORKFLOW.ToString OrElse _
         tableType = TABLETYPES.WORKFLOWJOURNAL.ToString OrElse _
         tableType = TABLETYPES.NAVMENU.ToString Then
        TableTypeReturnString = "Tables"
      ElseIf tableType = TABLETYPES.VIEW.ToString OrElse tableType = TABLETYPES.USERVIEW.ToString Then
        TableTypeReturnString = "Views"
      ElseIf tableType = TABLETYPES.VIRTUAL.ToString Then
        TableTypeReturnString = "Custom Queries"
      End If
      Return TableTypeReturnString
    End Function

    ''' <summary>
    ''' Decides whether a generated class file exists by building its expected path under the
    ''' business-layer folder. Spaces and dots in the name become underscores, a suffix is chosen by
    ''' node type and the extension follows the configured code language. Example: parentName "Order
    ''' Details.Archive", a table class with PK, VB gives the business-layer path plus
    ''' "\Order_Details_ArchiveTable.vb". Node types not listed, including
    ''' DAQueryRecordClassWithoutPK, leave the path empty, and File.Exists on an empty string
    ''' returns False.
    ''' </summary>
    Public Function isBusinessLayerBuilt(ByVal selectionType As TelescopeShared.NodeTypes, _
                                                ByVal parentName As String) As Boolean
      Dim Extension As String = ""
      ' Any language other than C# or VB leaves the extension empty, so the file name is checked
      ' without one.
      Select Case DesignerApplicationSettings.Current.CodeLanguage
        Case System.Management.CodeLanguage.CSharp : Extension = ".cs"
        Case System.Management.CodeLanguage.VB : Extension = ".vb"
      End Select

      Dim FullPathName As String = ""
      Select Case selectionType
        Case TelescopeShared.NodeTypes.DATableClassWithPK, TelescopeShared.NodeTypes.DATableClassWithoutPK
          FullPathName = ApplicationFunctions.GetBussinessLayerPath & "\" _
                                       & parentName.Replace(" ", "_").Replace(".", "_") & "Table" & Extension
        Case TelescopeShared.NodeTypes.DARecordClassWithPK, TelescopeShared.NodeTypes.DARecordClassWithoutPK
          FullPathName = ApplicationFunctions.GetBussinessLayerPath & "\" _
                                       & parentName.Replace(" ", "_").Replace(".", "_") & "Record" & Extension
        Case NodeTypes.DAViewTableClassWithPK, NodeTypes.DAViewTableClassWithoutPK
          FullPathName = ApplicationFunctions.GetBussinessLayerPath & "\" _
                                       & parentName.Replace(" ", "_").Replace(".", "_") & "View" & Extension
        ' View record classes use the same "Record" suffix as table and query record classes, so
        ' objects with the same name resolve to the same file path.
        Case NodeTypes.DAViewRecordClassWithPK, NodeTypes.DAViewRecordClassWithoutPK
          FullPathName = ApplicationFunctions.GetBussinessLayerPath & "\" _
                                       & parentName.Replace(" ", "_").Replace(".", "_") & "Record" & Extension
        Case NodeTypes.DAQueryTableClassWithPK, NodeTypes.DAQueryTableClassWithoutPK
          FullPathName = ApplicationFunctions.GetBussinessLayerPath & "\" _
                                       & parentName.Replace(" ", "_").Replace(".", "_") & "Query" & Extension
        Case NodeTypes.DAQueryRecordClassWithPK
          FullPathName = ApplicationFunctions.GetBussinessLayerPath & "\" _
                                       & parentName.Replace(" ", "_").Replace(".", "_") & "Record" & Extension

      End Select
      If File.Exists(FullPathName) Then
        Return True
      Else
        Return False
      End If
    End Function
    ''' <summary>
    ''' Adds a "Business Layer" root and, for each connection, a collapsed folder per linked table
    ''' or view and per virtual table, filling each folder's classes only while every checked class
    ''' file exists. Returns True when all were found. It returns False as soon as one file is
    ''' missing, leaving the partial tree in place. It also returns False on any exception, in which
    ''' case the tree is cleared.
    ''' </summary>
    Public Function PopulateTablesViewsQueriesAndClasses( _
        ByVal tree As System.Windows.Forms.TreeView, _
        Optional ByVal nodeTextToSelect As String = Nothing, _
        Optional ByVal nodeTypeToSelect As TelescopeShared.NodeTypes = NodeTypes.Invalid) _
          As Boolean
      ' Fetched once and reused for every connection; each connection pass filters these
      ' definitions by connection name.
      Dim LinkedTableDefs() As XmlTableDefinition = ApplicationFunctions.GetLinkedTables(True)
      Dim BusinessLayerNode As System.Windows.Forms.TreeNode = New TelescopeShared.TelescopeTreeNode("Business Layer", NodeTypes.BusinessLayer, Nothing, Nothing)
      BusinessLayerNode.ImageIndex = NodeTreeBase.IconIndices.businessLayerIcon
      BusinessLayerNode.SelectedImageIndex = NodeTreeBase.IconIndices.businessLayerIcon
      tree.Nodes.Add(BusinessLayerNode)
      Dim SchemaMgr As GalvaVik.Designer.SchemaManagement.SchemaManager
      Dim CurrentConnectionName, CurrentTableName As String
      Dim CurrentTableDefinition As XmlTableDefinition
      Dim Node, TypeNode As TelescopeShared.TelescopeTreeNode
      Dim VirtualTableList As XmlTableDefinition()
      Dim VirtualTableDefinition As XmlTableDefinition
      Dim VirtualTableName As String
      Dim CurrentObjectTableType As String
      Dim ObjectIsDeleted As Boolean

      Try
        CurrentTableName = "" : CurrentConnectionName = "" : VirtualTableName = "" : CurrentObjectTableType = ""
        SchemaMgr = Designer.SchemaManagement.Common.SchemaMgr

        '' Get the database connection (BaseClass and GalvaVik.Designer.DatabaseConnection)
        Dim dbList As New GalvaVik.Designer.DatabaseConnectionManager(ApplicationFunctions.GetApplicationDirectory(), _
                                         GalvaVik.Designer.DatabaseConnectionManager.RetrievalType.ByDirectory)
        ' Each connection from the application directory drives one pass over the linked tables
        ' and one over the virtual tables.
        Dim connectionArrayList As ArrayList = dbList.GetArrayList()
        Dim connectionEnumerator As IEnumerator = connectionArrayList.GetEnumerator()

        ' Shared across all connections and object kinds; because it is combined with AndAlso,
        ' once False it stays False and later isBusinessLayerBuilt calls are skipped.
        Dim allClassesFound As Boolean = True
        Do While (connectionEnumerator.MoveNext)
          Dim con As BaseClasses.Configuration.DatabaseConnection
          con = CType(connectionEnumerator.Current, BaseClasses.Configuration.DatabaseConnection)

          '********************************************
          ' We now have one database connection
          ' So lets iterate through the LinkedTableDefs 
          '    until we find the specific database node
          '    that we are currently iterating through.
          '********************************************
          TypeNode = Nothing

          For Each CurrentTableDefinition In LinkedTableDefs
            CurrentTableName = CurrentTableDefinition.TableName
            CurrentConnectionName = CurrentTableDefinition.ConnectionName
            ' The table type comes from the schema manager's currently linked definition for this
            ' name, while the connection name comes from the LinkedTableDefs entry.
            Dim CurrentCodeGenTableDefinition As XmlTableDefinition = SchemaMgr.GetCurrentlyLinkedTableDefinition(CurrentTableName)
            CurrentObjectTableType = StandardizeTableType(CurrentCodeGenTableDefinition.GetTableType().ToString)
            If CurrentConnectionName = con.ConnectionName Then
              ' Only "Tables" and "Views" get folders here; custom queries are added from the
              ' virtual table list below, and an unrecognized type (Nothing) adds no folder.
              Select Case CurrentObjectTableType
                Case "Tables"
                  Dim hasPrimaryKey As Boolean = ApplicationFunctions.HasPrimaryKey(CurrentTableName)
                  Node = New TelescopeShared.TelescopeTreeNode(CurrentTableName, NodeTypes.Folder, _
                                                               CurrentTableName, Nothing)
                  Node.ImageIndex = NodeTreeBase.IconIndices.folderIcon
                  Node.SelectedImageIndex = NodeTreeBase.IconIndices.folderIcon
                  ' The folder is attached before its class file is checked, so a folder whose
                  ' class is missing remains in the tree when the method returns False.
                  BusinessLayerNode.Nodes.Add(Node)
                  Node.Collapse()
                  '' We need to verify each DAClass exists or not. Look for 
                  'Modelling for all possible classes for each table
                  '------ DATableClass
                  If hasPrimaryKey Then
                    ' Only the table-access class file is checked here; the record file is handled
                    ' by PopulateClassHierarchy, which accepts either file being present.
                    allClassesFound = allClassesFound AndAlso isBusinessLayerBuilt(NodeTypes.DATableClassWithPK, CurrentTableName)
                  Else
                    allClassesFound = allClassesFound AndAlso isBusinessLayerBuilt(NodeTypes.DATableClassWithoutPK, CurrentTableName)
                  End If
                  If allClassesFound Then
                    PopulateClassHierarchy(Node, NodeTypes.DATable, hasPrimaryKey, nodeTextToSelect, nodeTypeToSelect)
                  End If
                Case "Views"
                  Dim hasPrimaryKey As Boolean = ApplicationFunctions.HasPrimaryKey(CurrentTableName)
                  Node = New TelescopeShared.TelescopeTreeNode(CurrentTableName, NodeTypes.Folder, _
                                                               CurrentTableName, Nothing)
                  Node.ImageIndex = NodeTreeBase.IconIndices.folderIcon
                  Node.SelectedImageIndex = NodeTreeBase.IconIndices.folderIcon
                  BusinessLayerNode.Nodes.Add(Node)
                  Node.Collapse()
                  '' We need to verify each DAClass exists or not. Look for 
                  'Modelling for all possible classes for each table
                  '------ DATableClass
                  If hasPrimaryKey Then
                    allClassesFound = allClassesFound AndAlso isBusinessLayerBuilt(NodeTypes.DAViewTableClassWithPK, CurrentTableName)
                  Else
                    allClassesFound = allClassesFound AndAlso isBusinessLayerBuilt(NodeTypes.DAViewTableClassWithoutPK, CurrentTableName)
                  End If
                  If allClassesFound Then
                    PopulateClassHierarchy(Node, NodeTypes.Views, hasPrimaryKey, nodeTextToSelect, nodeTypeToSelect)
                  End If
              End Select
            End If
            ' Runs for every linked definition, including those of other connections, but the flag
            ' only changes inside the matching-connection branch.
            If Not allClassesFound Then
              Return allClassesFound
            End If
          Next

          'Add virtual tables
          '********************************************
          'Code copied from the Previous versions
          '********************************************
          VirtualTableList = ApplicationFunctions.GetVirtualTableList(False)
          Dim i As Integer
          For i = 0 To VirtualTableList.Length - 1
            VirtualTableDefinition = VirtualTableList(i)
            ObjectIsDeleted = VirtualTableDefinition.Status = "TO_BE_UNLINKED"
            VirtualTableName = VirtualTableDefinition.TableName
            CurrentObjectTableType = StandardizeTableType(VirtualTableDefinition.Type.ToString)
            CurrentConnectionName = VirtualTableDefinition.ConnectionName
            ' Every virtual table on this connection gets a folder whatever its standardized type,
            ' and is always checked as a query class and populated under the "Queries" category.
            If CurrentConnectionName = con.ConnectionName Then
              Dim hasPrimaryKey As Boolean = ApplicationFunctions.HasPrimaryKey(VirtualTableName)
              Node = New TelescopeShared.TelescopeTreeNode(VirtualTableName, NodeTypes.Folder, _
                                                           VirtualTableName, Nothing)
              Node.ImageIndex = NodeTreeBase.IconIndices.folderIcon
              Node.SelectedImageIndex = NodeTreeBase.IconIndices.folderIcon
              BusinessLayerNode.Nodes.Add(Node)
              Node.Collapse()
              If hasPrimaryKey Then
                allClassesFound = allClassesFound AndAlso isBusinessLayerBuilt(NodeTypes.DAQueryTableClassWithPK, VirtualTableName)
              Else
                allClassesFound = allClassesFound AndAlso isBusinessLayerBuilt(NodeTypes.DAQueryTableClassWithoutPK, VirtualTableName)
              End If
              If allClassesFound Then
                PopulateClassHierarchy(Node, NodeTypes.Queries, hasPrimaryKey, nodeTextToSelect, nodeTypeToSelect)
              End If
            End If
            If Not allClassesFound Then
              Return allClassesFound
            End If
          Next
        Loop

        ' Reached only when every checked class file was found across all connections.
        Settings.AddPrefixToTopNode(tree)
        Return True
      Catch ex As Exception
        ' An exception clears everything added so far, including the root node, so the caller gets
        ' an empty tree along with False.
        If tree.GetNodeCount(True) > 0 Then
          tree.Nodes.Clear()
        End If
        Return False
      End Try
    End Function


    ''' <summary>
    ''' Converts a category string and a parsed class type into the specific data-access node type.
    ''' The category is compared case-insensitively to "TABLES" and "VIEWS"; any other value, such
    ''' as "Queries", takes the query branch. Example: ("Views", Record, False) gives
    ''' DAViewRecordClassWithoutPK. A class type that does not fit its category, such as View under
    ''' "Tables", yields Invalid so the caller drops it.
    ''' </summary>
    Private Function GetNodeType(ByVal baseType As String, ByVal classType As TelescopeShared.NodeTypes, ByVal hasPrimaryKey As Boolean) As TelescopeShared.NodeTypes
      If baseType.ToUpper(Globalization.CultureInfo.InvariantCulture).Equals("TABLES") Then
        If classType = NodeTypes.Table Then
          If hasPrimaryKey Then
            Return NodeTypes.DATableClassWithPK
          Else
            Return NodeTypes.DATableClassWithoutPK
          End If
        ElseIf classType = NodeTypes.Record Then
          If hasPrimaryKey Then
            Return NodeTypes.DARecordClassWithPK
          Else
            Return NodeTypes.DARecordClassWithoutPK
          End If
        ElseIf classType = NodeTypes.SqlTable Then
          If hasPrimaryKey Then
            Return NodeTypes.DASqlTableClassWithPK
          Else
            Return NodeTypes.DASqlTableClassWithoutPK
          End If
        Else
          Return NodeTypes.Invalid
        End If
      ElseIf baseType.ToUpper(Globalization.CultureInfo.InvariantCulture).Equals("VIEWS") Then
        If classType = NodeTypes.View Then
          If hasPrimaryKey Then
            Return NodeTypes.DAViewTableClassWithPK
          Else
            Return NodeTypes.DAViewTableClassWithoutPK
          End If
        ElseIf classType = NodeTypes.Record Then
          If hasPrimaryKey Then
            Return NodeTypes.DAViewRecordClassWithPK
          Else
            Return NodeTypes.DAViewRecordClassWithoutPK
          End If
        ElseIf classType = NodeTypes.SqlView Then
          If hasPrimaryKey Then
            Return NodeTypes.DAViewSqlTableClassWithPK
          Else
            Return NodeTypes.DAViewSqlTableClassWithoutPK
          End If
        Else
          Return NodeTypes.Invalid
        End If
      Else
        If classType = NodeTypes.Query Then
          If hasPrimaryKey Then
            Return NodeTypes.DAQueryTableClassWithPK
          Else
            Return NodeTypes.DAQueryTableClassWithoutPK
          End If
        ElseIf classType = NodeTypes.Record Then
          If hasPrimaryKey Then
            Return NodeTypes.DAQueryRecordClassWithPK
          Else
            Return NodeTypes.DAQueryRecordClassWithoutPK
          End If
        ElseIf classType = NodeTypes.SqlQuery Then
          If hasPrimaryKey Then
            Return NodeTypes.DAQuerySqlTableClassWithPK
          Else
            Return NodeTypes.DAQuerySqlTableClassWithoutPK
          End If
        Else
          Return NodeTypes.Invalid
        End If
      End If
    End Function

    ''' <summary>
    ''' Parses one source file and adds a class node under parentNode for each class whose type maps
    ''' to a valid node type, then fills that node's functions. parentNode must already belong to a
    ''' TreeView, because a matching node is selected through Node.TreeView.
    ''' </summary>
    Public Function PopulateClassHierarchyForFile(ByVal parentNode As TelescopeShared.TelescopeTreeNode, _
                                                  ByVal filePath As String, _
                                                  ByVal type As String, _
                                                  ByVal hasPrimaryKey As Boolean, _
                                                  Optional ByVal nodeTextToSelect As String = Nothing, _
                                                  Optional ByVal nodeTypeToSelect As TelescopeShared.NodeTypes = NodeTypes.Invalid) As Boolean
      Dim parsedFile As CodeParser = CodeManager.GetParsedFile(filePath, True)
      Dim classList As ArrayList = parsedFile.Classes("")
      Dim Node As TelescopeTreeNode = Nothing
      For Each classObj As CodeParser.ClassInfo In classList
        ' Classes of type SqlTableGen are hidden unless ShowAll is set.
        If TelescopeSettings.ShowAll OrElse Not classObj.Type = NodeTypes.SqlTableGen Then
          ' The category string (Tables, Views or Queries) decides which family of node types the
          ' class maps to.
          Dim actualType As NodeTypes = GetNodeType(type, classObj.Type, hasPrimaryKey)
          If Not actualType = NodeTypes.Invalid Then
            Node = New TelescopeTreeNode(classObj.Name, _
                                         actualType, _
                                         filePath, _
                                         Nothing)
            Node.ImageIndex = NodeTreeBase.IconIndices.classesIcon
            Node.SelectedImageIndex = Node.ImageIndex
            parentNode.Nodes.Add(Node)
            SharedLenses.Control.FillFunctions(Node)
            ' A node is selected when its class name equals nodeTextToSelect ignoring case, or
            ' when its type equals nodeTypeToSelect; nodes are only created for types other than
            ' Invalid. If several classes match, each later match replaces the earlier selection.
            If (Not IsNothing(nodeTextToSelect) AndAlso _
                StringUtils.InvariantUCase(nodeTextToSelect).Equals(StringUtils.InvariantUCase(classObj.Name))) Or _
                 (Not IsNothing(nodeTypeToSelect) AndAlso Node.Type = nodeTypeToSelect) Then
              Node.TreeView.SelectedNode = Node
              Settings.SetTreeSelection(Node)
              Node.Expand()
              parentNode.Expand()
            End If
          End If
        End If
      Next
    End Function


    ''' <summary>
    ''' Populates the BusinessLayer classes into the BusinessLayer folder.
    ''' </summary>
    ''' <param name="parentNode">Node on which we need to stick the schema classHierarchy</param>
    ''' <param name="parentType">Parent's type: Table or Query</param>
    ''' <param name="hasPrimaryKey">Denotes whether the grand parent table has a primary key or not</param>
    Public Function PopulateClassHierarchy(ByVal parentNode As TelescopeShared.TelescopeTreeNode, _
                                           ByVal parentType As TelescopeShared.NodeTypes, _
                                           ByVal hasPrimaryKey As Boolean, _
                                           Optional ByVal nodeTextToSelect As String = Nothing, _
                                           Optional ByVal nodeTypeToSelect As TelescopeShared.NodeTypes = NodeTypes.Invalid) As Boolean
      ' Only dots are replaced here; the rest of the file naming is left to NamingPolicy.
      Dim parentName As String = parentNode.Text.Replace(".", "_")
      Dim tableAccessClassPath As String = ""
      Dim recordAccessClassPath As String = ""
      Dim ImageIndex As Integer = NodeTreeBase.IconIndices.tablesIcon
      Dim FolderText As String = ""
      ' Picks the category string later passed to GetNodeType: DATable gives "Tables", Views gives
      ' "Views", and anything else, including Queries, gives "Queries".
      If parentType = NodeTypes.DATable Then
        FolderText = "Tables"
        ImageIndex = NodeTreeBase.IconIndices.tablesIcon
      ElseIf parentType = NodeTypes.Views Then
        FolderText = "Views"
        ImageIndex = NodeTreeBase.IconIndices.viewsIcon
      Else
        FolderText = "Queries"
        ImageIndex = NodeTreeBase.IconIndices.customQueriesIcon
      End If

      ' For a language other than C# or VB both names stay empty, so the combined paths name the
      ' business-layer folder itself, File.Exists returns False for both, and the method returns
      ' False.
      Select Case DesignerApplicationSettings.Current.CodeLanguage
        Case System.Management.CodeLanguage.CSharp
          tableAccessClassPath = NamingPolicy.GetTableAccessClassFileName(parentName, System.Management.CodeLanguage.CSharp)
          recordAccessClassPath = NamingPolicy.GetRecordClassFileName(parentName, System.Management.CodeLanguage.CSharp)
        Case System.Management.CodeLanguage.VB
          tableAccessClassPath = NamingPolicy.GetTableAccessClassFileName(parentName, System.Management.CodeLanguage.VB)
          recordAccessClassPath = NamingPolicy.GetRecordClassFileName(parentName, System.Management.CodeLanguage.VB)
      End Select
      Dim classLibFilePath As String = ApplicationFunctions.GetBussinessLayerPath()
      Dim dataAccessFilePath As String = classLibFilePath & "\" & tableAccessClassPath
      Dim recordAccessFilePath As String = classLibFilePath & "\" & recordAccessClassPath
      'At a bare minimum, either the dataAccess or the record file must exist.
      If Not File.Exists(dataAccessFilePath) _
         AndAlso Not File.Exists(recordAccessFilePath) Then
        Return False
      End If
      '-------------------------------------------------------------------------------------------
      ' Populating the Data and Record Access classes
      '-------------------------------------------------------------------------------------------
      PopulateClassHierarchyForFile(parentNode, dataAccessFilePath, FolderText, hasPrimaryKey, nodeTextToSelect, nodeTypeToSelect)
      PopulateClassHierarchyForFile(parentNode, recordAccessFilePath, FolderText, hasPrimaryKey, nodeTextToSelect, nodeTypeToSelect)
      Return True
    End Function
    ''' <summary>
    ''' Pass-through used by PopulateTree at the tables-and-views depth.
    ''' </summary>
    Private Function PopulateClasses(ByVal tree As System.Windows.Forms.TreeView, _
                                     Optional ByVal nodeTextToSelect As String = Nothing, _
    Optional ByVal nodeTypeToSelect As TelescopeShared.NodeTypes = NodeTypes.Invalid) As Boolean


      Return PopulateTablesViewsQueriesAndClasses(tree, nodeTextToSelect, nodeTypeToSelect)
    End Function
    ''' <summary>
    ''' Fills the tree for the current magnification depth. At the tables-and-views depth a failed
    ''' population shows the warning at most once per settings object, switches the depth to the
    ''' N-tier level and calls itself again. The recursion ends because the new depth takes the
    ''' first case. Any other depth leaves the tree unchanged and the result False.
    ''' </summary>
    Public Overrides Function PopulateTree( _
                            ByVal tree As System.Windows.Forms.TreeView, _
                            Optional ByVal nodeTextToSelect As String = Nothing, _
                            Optional ByVal nodeTypeToSelect As TelescopeShared.NodeTypes = NodeTypes.Invalid) As Boolean
      Dim result As Boolean = False
      Try
        Select Case Settings.MagnificationDepth

          Case MagnificationLevels.NTierNtimesN
            Settings.PopulateNTierLevel(tree)

          Case MagnificationLevels.TablesAndViews
            ' Cleared first so folders from an earlier pass do not accumulate under a new root.
            tree.Nodes.Clear()
            If PopulateClasses(tree, nodeTextToSelect, nodeTypeToSelect) Then
              result = True
            Else
              If Not Settings.BuildPromptDisplayed Then
                tree.Visible = True
                MessageBox.Show("This information is not available until the application is built.", _
                "Application Not Built", MessageBoxButtons.OK, _
                MessageBoxIcon.Warning, _
                MessageBoxDefaultButton.Button2)
                tree.Visible = False
                ' Set after the first display so later refreshes of the same unbuilt application
                ' skip the prompt.
                Settings.BuildPromptDisplayed = True
              End If
              Settings.MagnificationDepth = MagnificationLevels.NTierNtimesN
              ' The recursive call drops nodeTextToSelect and nodeTypeToSelect, so no explicit
              ' selection is applied at the fallback depth.
              result = PopulateTree(tree)
            End If

        End Select
      Finally
      End Try
      ' When population selected nothing, the previous selection at this depth is restored only if
      ' it is a leaf (no direct children) and a node with the same text exists; otherwise the
      ' first leaf is selected.
      If Not Settings.IsTreeSelected Then
        Dim node As TelescopeTreeNode = Settings.GetPreviouslySelectedNodeAtThisLevel(Settings.MagnificationDepth)
        If Not IsNothing(node) AndAlso node.GetNodeCount(False) <= 0 Then
          'If the leaf node exists, then select it
          If IsNodePresentInTree(tree, node) Then
            ' Selection is by text from the top node, so the node chosen may be a different node
            ' that shares that text.
            Lense.SelectThisNode(CType(tree.TopNode, TelescopeTreeNode), node.Text, "", NodeTypes.Invalid)
            Settings.SetTreeSelection(node)
          Else
            SelectFirstLeafNodeByVal(tree)
          End If
        Else
          SelectFirstLeafNodeByVal(tree)
        End If
      End If
      Return result
    End Function

    ''' <summary>
    ''' Presence is judged by text alone, searching from the tree's top node.
    ''' </summary>
    Private Function IsNodePresentInTree(ByVal tree As System.Windows.Forms.TreeView, ByVal node As TelescopeTreeNode) As Boolean
      Dim searchNode As TelescopeTreeNode = Lense.FindNodeByText(CType(tree.TopNode, TelescopeTreeNode), node.Text)
      If IsNothing(searchNode) Then Return False ' node doesn't exist in this tree
      Return True
    End Function
    ''' <summary>
    ''' Shows the base class's stub description for this lens.
    ''' </summary>
    Public Overrides Sub ShowDescription(ByVal browser As AxSHDocVw.AxWebBrowser)

      StubShowDescription(browser)

    End Sub 'ShowDescription

  End Class
End Namespace
