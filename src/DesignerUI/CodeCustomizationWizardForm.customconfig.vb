Option Strict On

Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI.Main

Namespace DesignerUI

Partial Friend Class CodeCustomizationWizardForm

    ''' <summary>Whether ToggleTree last expanded the whole tree.</summary>
    Friend IsTreeExpanded As Boolean = False

    ''' <summary>
    ''' Fills the tree's image list: the folder of the code language first, then one image per
    ''' customization type, whose indexes GetTypeImageIndex hands out.
    ''' </summary>
    Private Sub SetupTemplateProperties()
        TreeImages.Images.Clear()
        If DesignerSettings.Current.CodeLanguage = System.Management.CodeLanguage.CSharp Then
            TreeImages.Images.Add(MainForm.LoadImageResource("folder_cs.gif"))
        Else
            TreeImages.Images.Add(MainForm.LoadImageResource("folder_vb.gif"))
        End If
        PageType = AddTreeImage("aspx.gif")
        TableControlType = AddTreeImage("CCWtable.gif")
        RecordControlType = AddTreeImage("CCWrow.gif")
        DataAccessClassType = AddTreeImage("database.gif")
        SqlAccessClassType = AddTreeImage("sql.gif")
        InstructionsOnlyType = AddTreeImage("about.gif")
        BasePageType = AddTreeImage("CCWbasepage.gif")
        SignInControlType = AddTreeImage("toolbar_security.gif")
        ConstructorType = AddTreeImage("cs.gif")
        RecordClassType = AddTreeImage("CCWRecordClass.gif")
        CustomizationTreeControl.ImageList = TreeImages
        InsertType = WizardTitle
    End Sub

    Private Function AddTreeImage(ByVal imageName As String) As Integer
        TreeImages.Images.Add(MainForm.LoadImageResource(imageName))
        Return TreeImages.Images.Count - 1
    End Function

    ''' <summary>
    ''' Fills the tree from the code customizations folder of the application's code language:
    ''' one node per folder, under it one node per customization file (.xml) that reads, with the
    ''' customization as its Tag. A file that does not read is left out.
    ''' </summary>
    Private Sub LoadTree()
        IsTreeLoading = True
        CustomizationTreeControl.BeginUpdate()
        Try
            CustomizationTreeControl.Nodes.Clear()
            ItemCount = 0
            Dim subfolder As String = "vb"
            If DesignerSettings.Current.CodeLanguage = System.Management.CodeLanguage.CSharp Then subfolder = "cs"
            Dim root As New System.IO.DirectoryInfo(DesignerUtilities.GetCodeCustomizationsPath("", "") & "\" & subfolder)
            If root.Exists Then
                For Each folder As System.IO.DirectoryInfo In root.GetDirectories()
                    Dim folderNode As New TreeNode(folder.Name)
                    For Each file As System.IO.FileInfo In folder.GetFiles("*.xml")
                        Dim customization As CodeCustomization
                        Try
                            customization = New CodeCustomization(file)
                        Catch ex As Exception
                            Continue For
                        End Try
                        Dim node As New TreeNode(System.IO.Path.GetFileNameWithoutExtension(file.Name))
                        node.Tag = customization
                        node.ImageIndex = GetTypeImageIndex(customization)
                        node.SelectedImageIndex = node.ImageIndex
                        folderNode.Nodes.Add(node)
                        ItemCount += 1
                    Next
                    If folderNode.Nodes.Count > 0 Then CustomizationTreeControl.Nodes.Add(folderNode)
                Next
            End If
            If ItemCount = 0 Then
                StatusLabel.Text = "No " & System.Enum.GetName(GetType(System.Management.CodeLanguage), DesignerSettings.Current.CodeLanguage) & " customizations are currently available."
            Else
                StatusLabel.Text = ""
            End If
            If IsTreeExpanded Then
                CustomizationTreeControl.ExpandAll()
            Else
                CustomizationTreeControl.CollapseAll()
            End If
        Finally
            CustomizationTreeControl.EndUpdate()
            IsTreeLoading = False
        End Try
    End Sub

    ''' <summary>The code preview shows a customization's code; the user reads it, not edits it.</summary>
    Private Sub SetupSyntaxEditor()
        SelectionStepEditorControl.ReadOnly = True
        SelectionStepEditorControl.Text = ""
    End Sub

    ''' <summary>
    ''' Shows the description of the customization in the Description tab: the .html file beside
    ''' its .xml file when there is one, else its description text; with no customization, an
    ''' empty page.
    ''' </summary>
    Private Sub LoadInfoBrowser(ByVal customization As CodeCustomization)
        If BrowserControl Is Nothing Then
            BrowserControl = New AxSHDocVw.AxWebBrowser()
            BrowserControl.Dock = DockStyle.Fill
            DescriptionTabControl.Controls.Add(BrowserControl)
        End If
        If customization Is Nothing Then
            BrowserControl.Navigate("about:blank")
            Return
        End If
        Dim htmlFile As String = System.IO.Path.ChangeExtension(customization.FilePath, ".html")
        If System.IO.File.Exists(htmlFile) Then
            BrowserControl.Navigate("file:///" & htmlFile.Replace("\", "/"))
        Else
            BrowserControl.DocumentText = customization.Description
        End If
    End Sub

    ''' <summary>Expands the whole tree, or collapses it when it was expanded.</summary>
    Private Sub ToggleTree()
        IsTreeExpanded = Not IsTreeExpanded
        If IsTreeExpanded Then
            CustomizationTreeControl.ExpandAll()
            ToggleTreeButtonControl.Text = "Collapse Tree"
        Else
            CustomizationTreeControl.CollapseAll()
            ToggleTreeButtonControl.Text = "Expand Tree"
        End If
    End Sub

End Class

End Namespace
