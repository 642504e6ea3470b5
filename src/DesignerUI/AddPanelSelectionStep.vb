Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Windows.Forms
Imports GalvaVik.DesignerUI.Main
Imports GalvaVik.Designer
Imports BaseClasses.Utils
Imports System.IO

Namespace DesignerUI
Partial Friend Class AddPanelSelectionStep
    Inherits GalvaVik.DesignerUI.AddPanelBaseStep

    '      ---------------------------  STEP MEMBERS  ------------------------
    Friend PageImageIndex As Integer
    Friend UseFolderImages As Boolean
    'IMAGE LISTS
    Friend TreeImages As System.Windows.Forms.ImageList
    Friend FolderImageIndex As Integer

    Friend Const ShowTableCaption As String = "Show Table"

    Friend SelectedPageNode As System.Windows.Forms.TreeNode

    Friend Const PageDefinitionsCaption As String = "Page Definitions"

    Friend SelectedPageName As String

    ''' <summary>
    ''' Walks a page-definitions XML node. PageDefinition children go into the same tree node, each
    ''' Group becomes a folder node, and each XMLPath names a file that is loaded as a page node.
    ''' Any other element name is ignored.
    ''' </summary>
    Private Overloads Sub AddPanelDefinitionsToTree(ByVal XmlND As XmlNode, ByVal TvND As TreeNode)
        'Run through PageDefinition node and append all children
        If XmlND.Name = "PageDefinition" Then
            Dim XChildND As XmlNode
            For Each XChildND In XmlND.ChildNodes
                AddPanelDefinitionsToTree(XChildND, TvND)
            Next XChildND
            'Add a folder node and copy the current Group node as a child
        ElseIf XmlND.Name = "Group" Then
            Dim TChildND As New TreeNode
            ' Each Group element must carry a Name attribute, or reading its Value throws.
            TChildND.Text = XmlND.Attributes("Name").Value
            TvND.Nodes.Add(TChildND)
            Dim XChildND As XmlNode
            For Each XChildND In XmlND.ChildNodes
                AddPanelDefinitionsToTree(XChildND, TChildND)
            Next XChildND
        ElseIf XmlND.Name = "XMLPath" Then
            ' The file name is the node text plus ".xml", resolved through
            ' DesignerUtilities.GetPageDefinitionsPath.
            Dim xmlFile As New FileInfo(DesignerUtilities.GetPageDefinitionsPath("", XmlND.InnerText & ".xml"))
            Dim pageNode As TreeNode = AddPanelDefinitionToTree(xmlFile)
            'The node may be nothing if the file name is bad.
            If Not pageNode Is Nothing Then
                pageNode.Text = XmlND.InnerText
                If pageNode.Text.Equals("Blank Page", StringComparison.InvariantCultureIgnoreCase) Then
                    ' Blank page is defined in 2 files: Blank Page.xml and Blank Panel.xml. We want to display 
                    ' it under name "Blank Panel" here. We translate it later in the wizard.
                    pageNode.Text = "Blank Panel"
                End If
                TvND.Nodes.Add(pageNode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one folder node per directory, adding subdirectories first and then files. A
    ''' directory with no usable files still gets a node.
    ''' </summary>
    Private Overloads Function AddPanelDefinitionToTree(ByVal currentDirInfo As DirectoryInfo) As TreeNode

        Dim currentDirNode As New TreeNode(currentDirInfo.Name)
        currentDirNode.ImageIndex = Me.FolderImageIndex
        'The TreeNode.Tag object is used to store a reference to the DirectoryInfo object.
        currentDirNode.Tag = currentDirInfo
        Dim files As FileInfo()
        Dim fileItem As FileInfo
        Dim subDirs As DirectoryInfo() = currentDirInfo.GetDirectories()
        Dim subDirInfo As DirectoryInfo
        Dim subDirNode As TreeNode
        'Add the directories subnodes recursively.
        For Each subDirInfo In subDirs
            subDirNode = AddPanelDefinitionToTree(subDirInfo)
            If Not IsNothing(subDirNode) Then
                currentDirNode.Nodes.Add(subDirNode)
            End If
        Next

        'Add Files for the current Directory.
        files = currentDirInfo.GetFiles()
        For Each fileItem In files
            subDirNode = AddPanelDefinitionToTree(fileItem)
            If Not IsNothing(subDirNode) Then
                currentDirNode.Nodes.Add(subDirNode)
            End If
        Next
        Return currentDirNode

    End Function

    ''' <summary>
    ''' Returns Nothing for a file whose extension is not .xml (compared case-insensitively) and for
    ''' "Page with Header and Menu.xml". Pages the edition does not allow stay in the tree but are
    ''' drawn grey.
    ''' </summary>
    Private Overloads Function AddPanelDefinitionToTree(ByVal currentFile As FileInfo) As TreeNode

        'Create a new TreeNode object and set the text to the file name.
        Dim fileNode As TreeNode = Nothing
        'Set tag to the FileInfo object.

        If StringUtils.InvariantLCase(currentFile.Extension) = StringUtils.InvariantLCase(".xml") Then

            If Not currentFile.Name.Equals("Page with Header and Menu.xml") Then

                Try
                    ' This strips the extension, so "Blank Page.xml" gives "Blank Page".
                    Dim fileName As String = currentFile.Name.Substring(0, currentFile.Name.IndexOf(currentFile.Extension))
                    fileNode = New TreeNode(fileName)

                    If Not EditionManager.IsPageAllowed(fileName) Then
                        fileNode.ForeColor = System.Drawing.Color.Gray
                    End If

                    fileNode.Tag = currentFile
                    fileNode.ImageIndex = Me.PageImageIndex

                    fileNode.SelectedImageIndex = fileNode.ImageIndex
                    ' If several files share SelectedPageName, the last one read is the node kept.
                    If fileNode.Text = SelectedPageName Then
                        SelectedPageNode = fileNode
                    End If

                Catch ex As Exception
                    Dim exMessage As String = ex.Message
                End Try
            End If
        End If
        Return fileNode
    End Function

    Private Sub toggleTree_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleTreeControl.Click
        ToggleTreePanel()
    End Sub

End Class

End Namespace
