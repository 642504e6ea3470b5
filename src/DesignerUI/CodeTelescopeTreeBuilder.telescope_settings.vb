Imports BaseClasses.Utils
Imports System.IO
Imports System.Xml
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions

Namespace DesignerUI

    Partial Friend Class CodeTelescopeTreeBuilder

        ''' <summary>The component definition of the control (page or user control) named strControl; Nothing when it has none.</summary>
        Private Function LoadControlDefinition(ByVal strControl As String) As ComponentDefinition
            If String.IsNullOrEmpty(strControl) Then Return Nothing
            Return PreviewHelpers.LoadComponentDefinition(GetActualControlName(strControl))
        End Function

        ''' <summary>
        ''' The buttons of the control's definition that run the operation: those whose command name
        ''' (CommandName, or Button-CommandName for a button built with its label) is the
        ''' operation's name, ignoring case.
        ''' </summary>
        Private Function GetComponentDefinition(ByVal operation As DesignerCatalog.ButtonOperations, ByVal nodeType As DesignerCatalog.NodeTypes, ByVal strControl As String) As ArrayList
            Dim buttons As New ArrayList()
            Dim definition As ComponentDefinition = LoadControlDefinition(strControl)
            If definition Is Nothing Then Return buttons
            For Each compositor As ComponentAttributeGroup In definition.GetCompositors()
                Dim commandName As String = compositor.GetPassthroughAttribute(CompositorHelper.CommandNameKey, True)
                If commandName = "" Then commandName = compositor.GetPassthroughAttribute(CompositorHelper.ButtonCommandNameKey, True)
                If String.Equals(commandName, operation.ToString(), StringComparison.OrdinalIgnoreCase) Then
                    buttons.Add(compositor)
                End If
            Next
            Return buttons
        End Function

        ''' <summary>The compositors of the control's definition of that type (Type attribute, ignoring case).</summary>
        Private Function GetEvents(ByVal controlType As String, ByVal strControl As String) As ArrayList
            Dim controls As New ArrayList()
            Dim definition As ComponentDefinition = LoadControlDefinition(strControl)
            If definition Is Nothing Then Return controls
            For Each compositor As ComponentAttributeGroup In definition.GetCompositors()
                If String.Equals(compositor.GetAttribute("Type"), controlType, StringComparison.OrdinalIgnoreCase) Then
                    controls.Add(compositor)
                End If
            Next
            Return controls
        End Function

        ''' <summary>
        ''' The parent of each folder that config.xml lists (/codeTelescope/Folders), in order: the
        ''' text of its parent child, "" for a folder at the top.
        ''' </summary>
        Private Function GetParentNames(ByVal configFilePath As String) As ArrayList
            Dim names As New ArrayList()
            Dim folders As XmlNodeList = GetGridStoredProcedure(configFilePath)
            If IsNothing(folders) Then Return names
            For Each folder As XmlNode In folders
                Dim parentName As String = ""
                For Each child As XmlNode In folder.ChildNodes
                    If StringUtils.InvariantUCase(child.Name).Equals("PARENT") Then
                        parentName = child.InnerText
                        Exit For
                    End If
                Next
                names.Add(parentName)
            Next
            Return names
        End Function

        ''' <summary>
        ''' Adds the node of one folder of members (named after the folder, of the type config.xml
        ''' gives it) under the node named parentName, or under parentNode when there is none, with
        ''' a node for each member the folder's member files describe (see eventPostProcessing).
        ''' Event and override members show the event and override icons, in their "defined"
        ''' variant when the code already defines them.
        ''' </summary>
        Private Sub SetWidgetsTreeForCurrentPage(ByVal library As CodeDocument, ByVal rootNode As DesignerCatalog.DesignerTreeNode, ByVal folderPath As String, ByVal parentNode As DesignerCatalog.DesignerTreeNode, ByVal position As Integer, ByVal parentName As String, ByVal type As String, ByVal isCollapsed As Boolean, ByVal isSelected As Boolean)
            Dim nodeType As DesignerCatalog.NodeTypes = PageSettings.GetNodeTypeNumber(type)
            Dim folderName As String = Path.GetFileName(folderPath)
            Dim folderNode As New DesignerCatalog.DesignerTreeNode(folderName, nodeType, folderPath, position)
            folderNode.ImageIndex = IconIndices.folderIcon
            folderNode.SelectedImageIndex = IconIndices.folderIcon

            Dim owner As DesignerCatalog.DesignerTreeNode = Nothing
            If parentName <> "" Then owner = NodeTreeBase.FindNodeByExactText(rootNode, parentName)
            If IsNothing(owner) Then owner = parentNode
            owner.Nodes.Add(folderNode)

            Dim imageIndex As Integer = IconIndices.overridesIcon
            If nodeType.ToString().StartsWith("Events") Then imageIndex = IconIndices.eventsIcon
            Dim duplicateChk As New Hashtable()
            Dim files As String() = Directory.GetFiles(folderPath, "*.xml")
            Array.Sort(files, StringComparer.OrdinalIgnoreCase)
            For Each file As String In files
                If StringUtils.InvariantUCase(Path.GetFileName(file)).Equals("CONFIG.XML") Then Continue For
                eventPostProcessing(folderNode, file, nodeType, folderPath, duplicateChk, folderName, library, imageIndex)
            Next

            If isCollapsed Then
                folderNode.Collapse()
            Else
                folderNode.Expand()
            End If
            If isSelected AndAlso Not IsNothing(folderNode.TreeView) Then
                folderNode.TreeView.SelectedNode = folderNode
            End If
        End Sub

    End Class

End Namespace
