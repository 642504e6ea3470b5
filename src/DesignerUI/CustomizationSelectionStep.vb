' Implements the wizard step where the user picks a code customization. Customizations are XML
' files grouped in folders and shown as a tree, filtered by default to those that apply to the
' control the wizard was opened for. Selecting a node shows the description in an embedded browser
' and the code in a syntax editor. It also stores the chosen customization on the shared
' CustomizationWizardDialog instance and sets which later wizard steps are allowed. OnShowStep and
' OnValidateStep read that stored customization, so the tree's AfterSelect handler must run before
' the user can move on.
Imports System.Management
Imports GalvaVik.Designer

Namespace DesignerUI
Partial Public Class CustomizationSelectionStep
    Inherits CustomizationWizardBaseStep


    ''' <summary>
    ''' Joined with the selected file's base name to form the dialog title, e.g. "Code Customization
    ''' Wizard: AddFilter" for AddFilter.xml.
    ''' </summary>
    Public Const DIALOGTEXT_PREFIX As String = "Code Customization Wizard"

    ''' <summary>
    ''' Set to the generated temporary HTML path only when a customization has no matching .html
    ''' file; otherwise it keeps its last value.
    ''' </summary>
    Private _descriptionFilePath As String

    Public Property DescriptionFilePath() As String
        Get
            Return _descriptionFilePath
        End Get
        Set(ByVal Value As String)
            _descriptionFilePath = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Created at run time in SetUpWebBrowser rather than by the designer; AfterSelect and
    ''' btnPrint_Click both assume it exists.
    ''' </summary>
    Private WithEvents _webBrowser As AxSHDocVw.AxWebBrowser

    Private _imageList As ImageList

    ''' <summary>
    ''' Positions in _imageList; CreateImageList assigns each one to match the order of its Add
    ''' calls, so changing that order means changing these values too.
    ''' </summary>
    Private _folderImageIndex As Integer
    Private _pageImageIndex As Integer
    Private _recordControlImageIndex As Integer
    Private _tableControlImageIndex As Integer
    Private _dataAccessImageIndex As Integer
    Private _sqlAccessImageIndex As Integer
    Private _informationOnlyImageIndex As Integer
    Private _customBasePageImageIndex As Integer
    Private _signInControlImageIndex As Integer
    Private _invalidCustomizationImageIndex As Integer
    Private _cSharpConstructorImageIndex As Integer
    Private _recordClassImageIndex As Integer

    ''' <summary>
    ''' Filled by GetControlProperties on every repopulate and read by CheckIfAddToTree; an empty
    ''' list means no filtering.
    ''' </summary>
    Private _controlList As ArrayList
    ''' <summary>
    ''' Set as soon as any folder exists under the source root, even if filtering hides all of it;
    ''' it is never reset, and it chooses between the two "no customizations" messages.
    ''' </summary>
    Private _customizationsExist As Boolean = False
    ''' <summary>
    ''' Once the show-all button sets this, filtering stays off for the rest of this step's life.
    ''' </summary>
    Private _showAllFlag As Boolean = False
    ''' <summary>
    ''' Shared by PopulateCustomizationTree and Toggle, so a repopulate keeps the current expanded
    ''' or collapsed state.
    ''' </summary>
    Private _showAllTree As Boolean = True
    ''' <summary>
    ''' Created lazily the first time a customization has no code, then reused and hidden or shown.
    ''' </summary>
    Private _noCodeLabel As Label

    ''' <summary>
    ''' The browser and editor must be set up before the tree is filled, because filling the tree
    ''' can select a node and fire AfterSelect, which uses both.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        SetUpWebBrowser()
        SetUpSyntaxBox()
        PopulateCustomizationTree(Nothing)
    End Sub

    Private Sub SetUpWebBrowser()
        _webBrowser = New AxSHDocVw.AxWebBrowser
        _webBrowser.Enabled = True
        ' The fixed size has no lasting effect, because Dock Fill resizes the browser to the tab
        ' page.
        _webBrowser.Size = New System.Drawing.Size(150, 150)
        _webBrowser.Dock = DockStyle.Fill
        tabpageDescription.Controls.Add(_webBrowser)
    End Sub

    Private Sub SetUpSyntaxBox()
        ' After this assignment, SyntaxBoxControl and SyntaxBoxControl1 refer to the same editor,
        ' and AfterSelect uses both names.
        SyntaxBoxControl = SyntaxBoxControl1
        EnableSyntaxBoxFind()
    End Sub

    Private Sub ResetSubstitutionStepProperties()
        ' To reset the the DataAccessLinkageStep step when the Back Button is clicked on the SubstitutionStep.
        CType(Wizard, CustomizationWizard)._parameterSubsitutionStep.CheckIfTableIsLinked = False
    End Sub

    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        MyBase.OnShowStep(e)

        CType(Wizard, CustomizationWizard).SkipFirstStep = True

        ResetSubstitutionStepProperties()
        ' Next is allowed only if a customization is already stored on the dialog, for example
        ' when the user comes back to this step.
        If Not CustomizationWizardDialog.Instance.Customization Is Nothing Then
            Wizard.NextEnabled = True
        Else
            Wizard.NextEnabled = False
        End If

        ' Finish is disabled when nothing is selected, or when the customization needs
        ' substitutions that are not all bound yet. For example, 3 substitutions with 2 bindings
        ' keeps Finish off; 3 with 3 turns it on.
        If (CustomizationWizardDialog.Instance.Customization Is Nothing) OrElse ((CustomizationWizardDialog.Instance.Customization.Substitutions.Count > 0) AndAlso _
        (CustomizationWizardDialog.Instance.CurrentWizard._parameterSubsitutionStep.SubstitutionBindings Is Nothing OrElse _
        CustomizationWizardDialog.Instance.CurrentWizard._parameterSubsitutionStep.SubstitutionBindings.Count < CustomizationWizardDialog.Instance.Customization.Substitutions.Count)) Then
            'running first time after new substitution came in.
            Wizard.FinishEnabled = False
        Else
            Wizard.FinishEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from disk and re-selects the node whose text equals selNodeText. In VB a
    ''' Nothing string compares equal to "", so Nothing skips the restore.
    ''' </summary>
    Private Sub PopulateCustomizationTree(ByVal selNodeText As String)
        Dim sourceCodeRoot As System.IO.DirectoryInfo
        Dim filterCodeCustomization As Boolean
        Dim selNodeSet As Boolean = False
        tvCustomizationTree.Nodes.Clear()
        SetSyntaxFile(sourceCodeRoot, SyntaxDocument1)

        ' The field is replaced here before the loop, so CheckIfAddToTree sees the list for the
        ' current control.
        _controlList = GetControlProperties()

        ' Filtering applies only when the control gave at least one property and show-all has not
        ' been pressed.
        If (_controlList.Count > 0) And _showAllFlag = False Then
            filterCodeCustomization = True
        Else
            filterCodeCustomization = False
        End If


        ' Rebuilt on every repopulate, so the folder icon follows the current code language.
        CreateImageList()

        If Not sourceCodeRoot.Exists Then
            ' Uses the enum member name of the current language, e.g. "No CSharp customizations
            ' are currently available.", then hides the editor and blocks Next.
            tvCustomizationTree.Nodes.Add("No " + System.Enum.GetName(GetType(Management.CodeLanguage), GalvaVik.Designer.DesignerSettings.Current.CodeLanguage) + " customizations are currently available.")
            SyntaxDocument1.Text = ""
            SyntaxBoxControl1.Visible() = False
            CustomizationWizardDialog.Instance.CurrentWizard.NextEnabled() = False
            Exit Sub
        End If

        ' Loop through the incoming tree looking for components (child directories)
        ' to display in our hierarchy.
        For Each componentDir As System.IO.DirectoryInfo In sourceCodeRoot.GetDirectories()
            Me._customizationsExist = True
            Dim componentTreeNode As TreeNode = New TreeNode(componentDir.Name)
            ' Folder nodes get image index 0, the index AfterSelect checks to recognise a folder.
            componentTreeNode.ImageIndex = Me._folderImageIndex

            Dim cusList As System.IO.FileInfo() = componentDir.GetFiles()
            Dim addedComponentNode As Boolean = False
            For Each cus As System.IO.FileInfo In cusList
                ' The extension is compared case-insensitively, so Foo.XML is also loaded; files
                ' of any other type are ignored.
                If BaseClasses.Utils.StringUtils.InvariantLCase(cus.Extension) = BaseClasses.Utils.StringUtils.InvariantLCase(".xml") Then
                    Try
                        ' Removes the extension from the first place it appears, e.g.
                        ' "ShowTotal.xml" becomes "ShowTotal".
                        Dim name As String = cus.Name.Substring(0, cus.Name.IndexOf(cus.Extension))
                        Dim cusTreeNode As New TreeNode(name)
                        Dim cc As New CodeCustomization(cus)
                        cusTreeNode.Tag = cc
                        cusTreeNode.ImageIndex = Me.InferImageIndex(cc)
                        cusTreeNode.SelectedImageIndex = cusTreeNode.ImageIndex
                        ' In both branches the folder node is added to the tree only when its
                        ' first child is added, so folders with no matching customizations never
                        ' appear.
                        If filterCodeCustomization = True Then
                            ' Customizations that fail the control filter are skipped before any
                            ' node is added.
                            If Not CheckIfAddToTree(cc) Then
                                Continue For
                            End If
                            If addedComponentNode = False Then
                                tvCustomizationTree.Nodes.Add(componentTreeNode)
                                addedComponentNode = True
                            End If
                            componentTreeNode.Nodes.Add(cusTreeNode)
                            If selNodeText <> "" Then
                                ' The match is by text only; if two folders contain the same name,
                                ' the later match becomes the selection.
                                If cusTreeNode.Text = selNodeText Then
                                    tvCustomizationTree.SelectedNode = cusTreeNode
                                    selNodeSet = True
                                End If

                            End If

                        Else
                            If addedComponentNode = False Then
                                tvCustomizationTree.Nodes.Add(componentTreeNode)
                                addedComponentNode = True
                            End If

                            componentTreeNode.Nodes.Add(cusTreeNode)
                            If selNodeText <> "" Then
                                If cusTreeNode.Text = selNodeText Then
                                    tvCustomizationTree.SelectedNode = cusTreeNode
                                    selNodeSet = True
                                End If
                            End If
                        End If

                    Catch ex As Exception
                        ' The file parsed out[that is, it's not valid XML].
                        Dim err As String = ex.Message
                    End Try
                End If
            Next cus
        Next componentDir

        If Me._showAllTree Then
            tvCustomizationTree.ExpandAll()
        Else
            tvCustomizationTree.CollapseAll()
        End If

        Dim CountTreeNodeCount As Integer
        'To fix call from selectiontype to go to selectionstep from customization inactive

        If tvCustomizationTree.Nodes.Count = 0 OrElse tvCustomizationTree.Nodes(0) Is Nothing OrElse tvCustomizationTree.Nodes(0).GetNodeCount(True) <= 0 Then
            CountTreeNodeCount = 0
        Else
            CountTreeNodeCount = 1
        End If

        If CountTreeNodeCount <> 0 And Not selNodeSet Then
            ' Defaults the selection to the first customization in the first folder; setting
            ' SelectedNode fires AfterSelect, which fills the description and preview.
            tvCustomizationTree.SelectedNode = tvCustomizationTree.Nodes(0).Nodes(0)
            SyntaxBoxControl1.Visible() = True
            CustomizationWizardDialog.Instance.CurrentWizard.NextEnabled = True
        ElseIf selNodeSet Then
            ' The restored selection has already filled the description and preview through AfterSelect.
        Else
            ' Messages are added only to an empty tree; they have no Tag, so selecting one takes
            ' AfterSelect's root-node branch.
            If tvCustomizationTree.Nodes.Count = 0 Then
                If Me._customizationsExist Then
                    ' Shown when folders exist but the filter removed every customization, which
                    ' points the user to show-all.
                    tvCustomizationTree.Nodes.Add("There are no customizations for " & CustomizationWizardDialog.Instance.ControlName & ". Please click the show all button to see all customizations")
                Else
                    tvCustomizationTree.Nodes.Add("No " + System.Enum.GetName(GetType(Management.CodeLanguage), GalvaVik.Designer.DesignerSettings.Current.CodeLanguage) + " customizations are currently available.")
                End If
            End If
            SyntaxDocument1.Text = ""
            SyntaxBoxControl1.Visible() = False
            CustomizationWizardDialog.Instance.CurrentWizard.NextEnabled = False
        End If
    End Sub

    ''' <summary>
    ''' Requires every entry in the control list to appear in AppliesTo, not just any one. For
    ''' example, the list ["FieldValue","X"] needs both "FIELDVALUE" and "X" present; an empty list
    ''' accepts everything.
    ''' </summary>
    Private Function CheckIfAddToTree(ByVal cc As CodeCustomization) As Boolean
        If _controlList.Count > 0 Then
            For index As Integer = 0 To _controlList.Count - 1
                ' Each entry is upper-cased before the lookup, so the match works only against
                ' upper-case text in AppliesTo.
                If Not cc.AppliesTo.Contains(BaseClasses.Utils.StringUtils.InvariantUCase(_controlList(index))) Then
                    Return False
                End If
            Next
            Return True
        Else
            Return True
        End If
    End Function

    Private Function GetControlProperties() As ArrayList
        ' A local list that shadows the field; the caller stores the result into the field.
        Dim _controlList As ArrayList = New ArrayList
        Dim exist As Boolean
        ' With no component definition, or no compositor for the control name, the empty list
        ' turns filtering off.
        If CustomizationWizardDialog.Instance.ComponentDefinition Is Nothing = False Then
            exist = CustomizationWizardDialog.Instance.ComponentDefinition.IsCompositorExisting(CustomizationWizardDialog.Instance.ControlName)
        Else
            Return _controlList
        End If
        If exist Then
            Dim compositor As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup = CustomizationWizardDialog.Instance.ComponentDefinition.GetCompositor(CustomizationWizardDialog.Instance.ControlName)
            Dim controlType As String = compositor.GetAttribute("Type")
            ' The type is matched case-insensitively. Field values and field filters add their
            ' display style as a second required entry, e.g. ["FieldFilter", style]. Any other
            ' type, e.g. "Button", gives just ["Button"].
            Select Case BaseClasses.Utils.StringUtils.InvariantLCase(controlType)
                Case BaseClasses.Utils.StringUtils.InvariantLCase("FieldValue")
                    _controlList.Add("FieldValue")
                    _controlList.Add(compositor.GetAttribute("FieldDisplayStyle"))
                Case BaseClasses.Utils.StringUtils.InvariantLCase("FieldFilter")
                    _controlList.Add("FieldFilter")
                    _controlList.Add(compositor.GetAttribute("FieldDisplayStyle"))
                Case Else
                    _controlList.Add(controlType)
            End Select
        End If
        Return _controlList
    End Function

    ' Figure out which image to use for a given CodeCustomization object.
    Private Function InferImageIndex(ByVal cc As Designer.CodeCustomization) As Integer
        ' The four C# constructor types share one icon. Types not listed raise an assertion in
        ' debug builds and get the page icon otherwise.
        Select Case cc.CustomizationType
            Case "Page"
                Return Me._pageImageIndex
            Case "RecordControl"
                Return Me._recordControlImageIndex
            Case "TableControl"
                Return Me._tableControlImageIndex
            Case "DataAccessClass"
                Return Me._dataAccessImageIndex
            Case "SQLAccessClass"
                Return Me._sqlAccessImageIndex
            Case "BasePage"
                Return Me._customBasePageImageIndex
            Case "SignInControl"
                Return Me._signInControlImageIndex
            Case "InstructionsOnly"
                Return Me._informationOnlyImageIndex
            Case "CSharpPageConstructor"
                Return Me._cSharpConstructorImageIndex
            Case "CSharpTableControlConstructor"
                Return Me._cSharpConstructorImageIndex
            Case "CSharpRecordControlConstructor"
                Return Me._cSharpConstructorImageIndex
            Case "RecordClass"
                Return _recordClassImageIndex
            Case "CSharpRecordClassConstructor"
                Return _cSharpConstructorImageIndex
            Case Else
                Debug.Assert(False)
                Return Me._pageImageIndex
        End Select
    End Function

    Private Sub CreateImageList()
        ' The list is recreated on each repopulate, so the previous one is disposed first.
        If Not Me._imageList Is Nothing Then Me._imageList.Dispose()
        Me._imageList = New ImageList
        If (GalvaVik.Designer.DesignerSettings.Current.CodeLanguage = CodeLanguage.CSharp) Then
            _imageList.Images.Add(GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("folder_cs.gif"))
        Else
            _imageList.Images.Add(GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("folder_vb.gif"))
        End If
        _folderImageIndex = 0
        _imageList.Images.Add(GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("aspx.gif"))
        _pageImageIndex = 1
        _imageList.Images.Add(GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("CCWtable.gif"))
        _tableControlImageIndex = 2
        _imageList.Images.Add(GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("CCWrow.gif"))
        _recordControlImageIndex = 3
        _imageList.Images.Add(GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("database.gif"))
        _dataAccessImageIndex = 4
        _imageList.Images.Add(GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("sql.gif"))
        _sqlAccessImageIndex = 5
        _imageList.Images.Add(GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("about.gif"))
        _informationOnlyImageIndex = 6
        _imageList.Images.Add(GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("CCWinvalid.gif"))
        _invalidCustomizationImageIndex = 7
        _imageList.Images.Add(GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("CCWbasepage.gif"))
        _customBasePageImageIndex = 8
        _imageList.Images.Add(GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("toolbar_security.gif"))
        _signInControlImageIndex = 9

        _imageList.Images.Add(GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("cs.gif"))
        _cSharpConstructorImageIndex = 10

        _imageList.Images.Add(GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("CCWRecordClass.gif"))
        _recordClassImageIndex = 11
        tvCustomizationTree.ImageList = _imageList
    End Sub

    ' Clear up the selection step. We have the description in the browser, the source code in the editor, 
    ' and we know the path to the code in the static member of the dialog.
    Private Sub tvCustomizationTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvCustomizationTree.AfterSelect
        ' Any earlier substitution bindings and listed substitutions are cleared on every
        ' selection, so switching customizations never carries old values into the substitution
        ' step.
        If Not IsNothing(CustomizationWizardDialog.Instance.CurrentWizard._parameterSubsitutionStep) Then
            If Not IsNothing(CustomizationWizardDialog.Instance.CurrentWizard._parameterSubsitutionStep.SubstitutionBindings) Then
                CustomizationWizardDialog.Instance.CurrentWizard._parameterSubsitutionStep.SubstitutionBindings.Clear()
                If Not IsNothing(CustomizationWizardDialog.Instance.CurrentWizard._parameterSubsitutionStep.lstSubstitutions) AndAlso Not IsNothing(CustomizationWizardDialog.Instance.CurrentWizard._parameterSubsitutionStep.lstSubstitutions.Items) AndAlso Not IsNothing(CustomizationWizardDialog.Instance.CurrentWizard._parameterSubsitutionStep.lstSubstitutions.Items.Count) Then
                    If CustomizationWizardDialog.Instance.CurrentWizard._parameterSubsitutionStep.lstSubstitutions.Items.Count > 0 Then
                        CustomizationWizardDialog.Instance.CurrentWizard._parameterSubsitutionStep.lstSubstitutions.Items.Clear()
                    End If
                End If
            End If
        End If

        ' Index 0 belongs only to folder nodes, because InferImageIndex never returns it, so this
        ' hides the panes for a folder click.
        If tvCustomizationTree.SelectedNode.ImageIndex = Me._folderImageIndex Then
            _webBrowser.Visible = False
            SyntaxBoxControl.Visible = False
            btnPrint.Visible = False
        End If

        ' Only customization nodes carry a Tag; folder and message nodes fall to the Else branch
        ' below.
        If Not tvCustomizationTree.SelectedNode Is Nothing AndAlso _
        Not tvCustomizationTree.SelectedNode.Tag Is Nothing Then
            _webBrowser.Visible = True
            SyntaxBoxControl.Visible = True
            btnPrint.Visible = True
            Dim docCustomization As CodeCustomization = CType(tvCustomizationTree.SelectedNode.Tag, CodeCustomization)
            ShowDescriptionTextInBrowser(docCustomization)
            SetSourceFilePathInDialog(docCustomization)


            ' The fragments are combined into one text for the preview; ScrollIntoView(0) puts the
            ' editor back at the top instead of keeping the previous scroll position.
            If docCustomization.Customizations.Count > 0 Then
                SyntaxDocument1.Text = CustomizationWizardDialog.CollectCodeFragments(docCustomization, False)
                SyntaxBoxControl1.Visible = True
                SyntaxBoxControl.ScrollIntoView(0)
                If Not Me._noCodeLabel Is Nothing Then
                    _noCodeLabel.Visible = False
                End If

            Else
                SyntaxDocument1.Text = ""
                SyntaxBoxControl1.Visible = False
                ' The label is positioned and given its text again on each use, then shown in
                ' place of the hidden editor.
                If _noCodeLabel Is Nothing Then _noCodeLabel = New System.Windows.Forms.Label
                _noCodeLabel.Size = New System.Drawing.Size(500, 200)
                _noCodeLabel.Text = "(This customization contains a description of how to " & _
                                    ControlChars.Cr & ControlChars.Lf & _
                                    "effect the desired behavior, but no actual code.)"
                _noCodeLabel.Location = New Point(40, 40)
                tabpagePreview.Controls.Add(_noCodeLabel)
                _noCodeLabel.Visible = True

            End If
            ' Stored on the shared dialog instance, where OnShowStep, OnValidateStep and later
            ' steps read it.
            CustomizationWizardDialog.Instance.Customization = docCustomization

            If docCustomization.Substitutions.Count < 1 Then
                ' Instructions-only customizations with no substitutions have nothing to apply, so
                ' Next and both later steps are turned off.
                If docCustomization.CustomizationType = "InstructionsOnly" Then
                    Wizard.NextEnabled = False
                    EnableSubsitutionStep(False)
                    EnableFinishStep(False)
                Else
                    Wizard.NextEnabled = True
                    EnableSubsitutionStep(True)
                    EnableFinishStep(True)
                End If
            Else
                Wizard.NextEnabled = True
                If (docCustomization.Substitutions.Count > 0) Then
                    ' The bindings were cleared at the top of this handler, so a customization
                    ' with substitutions normally arrives here with zero bindings and Finish stays
                    ' off until the substitution step fills them.
                    If CustomizationWizardDialog.Instance.CurrentWizard._parameterSubsitutionStep.SubstitutionBindings Is Nothing OrElse _
                CustomizationWizardDialog.Instance.CurrentWizard._parameterSubsitutionStep.SubstitutionBindings.Count < docCustomization.Substitutions.Count Then
                        EnableSubsitutionStep(True)
                        EnableFinishStep(False)

                    Else
                        Wizard.NextEnabled = True
                        EnableSubsitutionStep(True)
                        EnableFinishStep(True)
                    End If
                End If
            End If
            ' Replace removes every copy of the extension text, leaving the base name for the
            ' title.
            Dim fileInfo As System.IO.FileInfo = New System.IO.FileInfo(docCustomization.FilePath)
            CustomizationWizardDialog.Instance.Text = DIALOGTEXT_PREFIX & ": " + fileInfo.Name.Replace(fileInfo.Extension, "")
        Else
            ' We clicked on the root node. Clear out any intermediate state.
            SyntaxDocument1.Text = ""
            SyntaxBoxControl1.Visible = False
            If Not Me._noCodeLabel Is Nothing Then
                _noCodeLabel.Visible = False
            End If
            ' Clearing the stored customization makes OnValidateStep refuse Next until a real
            ' customization is picked.
            CustomizationWizardDialog.Instance.Customization = Nothing
            Wizard.NextEnabled = False
            EnableSubsitutionStep(False)
            EnableFinishStep(False)
        End If
    End Sub

    ''' <summary>
    ''' A .html file beside the XML file takes priority. Otherwise the XML description is written to
    ''' a shared temporary file, which each selection without its own HTML file overwrites.
    ''' </summary>
    Private Sub ShowDescriptionTextInBrowser(ByVal cc As CodeCustomization)
        ' First look for a corresponding custom HTML file and use that, otherwise
        ' auto-generate something based on the XML description.
        Dim customHTMLFilePath As String = cc.FilePath.Replace(".xml", ".html")
        If System.IO.File.Exists(customHTMLFilePath) Then
            _webBrowser.Navigate("file:///" + customHTMLFilePath.Replace("\", "/"))
        Else
            DescriptionFilePath = DesignerUtilities.GetCodeCustomizationsPath("", "") & "\tempDescription.html"
            Dim baseString As String
            Dim styleSheet As String = "<link rel=""stylesheet"" rev=""stylesheet"" type=""text/css"" href=""customization.css"">"
            Dim originalFileInfo As System.IO.FileInfo = New System.IO.FileInfo(cc.FilePath)
            ' The base element points relative links, including customization.css, at the
            ' customization's own folder; only the folder matters, not the document name.
            baseString = "file://" + System.Web.HttpUtility.HtmlEncode(originalFileInfo.DirectoryName.Replace("\", "/")) + "/dummy.html"

            Dim sr As System.IO.StreamWriter = New System.IO.StreamWriter(DescriptionFilePath)
            ' The base tag and stylesheet link are written before the description text, so
            ' relative links in the description resolve against the customization's folder.
            sr.Write("<base HREF=""" + baseString & """>" & ControlChars.Cr + ControlChars.Lf)
            sr.Write(styleSheet & ControlChars.Cr + ControlChars.Lf)
            sr.Write(cc.Description)
            sr.Close()
            _webBrowser.Navigate("file:///" & DescriptionFilePath.Replace("\", "/"))
        End If
    End Sub

    ' When the user applies a page-centric customization, they must also key it
    ' off of a safe method on that page. This helper function checks to make sure
    ' the safe class files that such a customization relies on exist.
    Private Function RequiredSafeClassFilesExist(ByVal cc As CodeCustomization) As Boolean
        Dim cf As CodeFragment
        For Each cf In cc.Customizations
            Select Case (cf.TypeParam)
                Case "Page", "RecordControl", "TableControl"
                    ' page-level customization requires both the user page and the base
                    ' page safe class files
                    Return False

                Case Else
                    ' apparently not a page-level customization
                    Return False
            End Select
        Next cf
    End Function

    ''' <summary>
    ''' Blocks leaving the step when nothing is selected. When the main tree view is visible, it
    ''' also blocks page-dependent customizations that were started without a page.
    ''' </summary>
    Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
        If CustomizationWizardDialog.Instance.Customization Is Nothing Then
            MessageBox.Show("There are no customizations for the selected item. Please click the show all button to see all customizations.", "Selected Item Has No Customization", MessageBoxButtons.OK)
            e.Cancel = True
            Exit Sub
        End If
        ' When the main tree view is hidden, the page-context check below is skipped.
        If GalvaVik.DesignerUI.Main.MainForm.Instance.objTreeView.Visible = False Then
            Exit Sub
        End If

        ' Before allowing the user to apply a page-level customization directly to the
        ' Base Page rather than applying it in the context of a current user page,
        ' we must first make sure there exists at least one user page they can relate
        ' this customization to.
        If CustomizationWizardDialog.Instance.CurrentNodeAtInvocation Is Nothing OrElse _
           CustomizationWizardDialog.Instance.CurrentNodeAtInvocation.LayoutFile Is Nothing OrElse _
           CustomizationWizardDialog.Instance.CurrentNodeAtInvocation.LayoutFile = "" Then

            ' first check if this customization is independent of a current page
            ' e.g Data Access, SQL Access, BasePage or Instructions Only customization.
            If CustomizationWizardDialog.Instance.Customization.CustomizationType = "DataAccessClass" _
                OrElse CustomizationWizardDialog.Instance.Customization.CustomizationType = "SQLAccessClass" _
                OrElse CustomizationWizardDialog.Instance.Customization.CustomizationType = "BasePage" _
                OrElse CustomizationWizardDialog.Instance.Customization.CustomizationType = "RecordClass" _
                OrElse CustomizationWizardDialog.Instance.Customization.CustomizationType = "InstructionsOnly" Then

            Else
                ' Only DataAccessClass, SQLAccessClass, BasePage, RecordClass and InstructionsOnly
                ' pass without a page. Every other type, including the C# constructor and sign-in
                ' types, is cancelled here.
                MessageBox.Show("Code customizations that apply to Pages, Record Controls, or Table Controls must " & _
                    "be applied in the context of a selected page. To apply this customization, please cancel out " & _
                    "of the Code Customization Wizard and re-invoke it by right-clicking on a Page node in the Application Explorer tree" & _
                    " or in the Design panel of an existing page.", "Selected Customization Requires A Selected Page", MessageBoxButtons.OK)
                e.Cancel = True

            End If

        End If


    End Sub

    ''' <summary>
    ''' Picks the source file that later steps edit, based on the customization type. The suffix
    ''' follows the code language, e.g. "SignIn_Control.ascx.cs" or "BaseApplicationPage.vb".
    ''' </summary>
    Private Sub SetSourceFilePathInDialog(ByVal cc As Designer.CodeCustomization)
        Dim languageSuffix As String
        If GalvaVik.Designer.DesignerSettings.Current.CodeLanguage = CodeLanguage.CSharp Then
            languageSuffix = ".cs"
        Else
            languageSuffix = ".vb"
        End If


        Select Case cc.CustomizationType
            Case "Page", "RecordControl", "TableControl", "DataAccessClass", "SQLAccessClass", _
                 "CSharpPageConstructor", "CSharpTableControlConstructor", "CSharpRecordControlConstructor", _
                 "RecordClass", "CSharpRecordClassConstructor"
                ' Restores the path captured when the dialog opened, because selecting a sign-in
                ' or base-page customization overwrites SafeClassPath.
                CustomizationWizardDialog.Instance.SafeClassPath = CustomizationWizardDialog.Instance.OriginalSafeClassPath
            Case "InstructionsOnly"
                CustomizationWizardDialog.Instance.SafeClassPath = ""
            Case "SignInControl", "SignInControlPageClass", "CSharpSignInControlConstructor", "CSharpSignInControlPageClassConstructor"
                CustomizationWizardDialog.Instance.SafeClassPath = CustomizationWizard.FindPagePropertiesSourcePageText("Pages", "SignIn_Control.ascx" + languageSuffix)
            Case "BasePage"
                CustomizationWizardDialog.Instance.SafeClassPath = CustomizationWizard.FindPagePropertiesSourcePageText("Pages", _
                                                                                                                       "BaseApplicationPage" + languageSuffix)
            ' An unknown type leaves SafeClassPath as the last selection set it.
            Case Else
                Debug.Assert(False)
                ' don't set the safe class path
        End Select
    End Sub

    ''' <summary>
    ''' Flips the expand state and moves the selection so that it stays on a visible node. Expanding
    ''' selects the first child of the selected node; collapsing selects the parent of the selected
    ''' node, which AfterSelect then handles as a folder.
    ''' </summary>
    Private Sub Toggle()
        ' Layout is suspended during the expand or collapse and resumed at the end.
        Me.SuspendLayout()
        Me._showAllTree = Not Me._showAllTree

        If Me._showAllTree Then
            Dim selections As System.Windows.Forms.TreeNode = tvCustomizationTree.SelectedNode
            tvCustomizationTree.ExpandAll()
            Me.toggleTree.Text = "Collapse Tree"
            If Not IsNothing(selections) AndAlso Not IsNothing(selections.FirstNode) Then
                tvCustomizationTree.SelectedNode = selections.FirstNode
            End If

        Else
            Dim selections As System.Windows.Forms.TreeNode = tvCustomizationTree.SelectedNode
            tvCustomizationTree.CollapseAll()
            Me.toggleTree.Text = "Expand Tree"
            If Not IsNothing(selections) AndAlso Not IsNothing(selections.Parent) Then
                tvCustomizationTree.SelectedNode = Nothing
                tvCustomizationTree.SelectedNode = selections.Parent
            End If

        End If

        Me.ResumeLayout()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Prints the page shown in the browser and asks the user with the print dialog first.
        Me._webBrowser.ExecWB(SHDocVw.OLECMDID.OLECMDID_PRINT, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_PROMPTUSER)
    End Sub

    Private Sub tabCutomizationInfo_SelectionChanged(ByVal sender As Crownwood.DotNetMagic.Controls.TabControl, ByVal oldPage As Crownwood.DotNetMagic.Controls.TabPage, ByVal newPage As Crownwood.DotNetMagic.Controls.TabPage) Handles tabCutomizationInfo.SelectionChanged
        ' Printing is allowed only on the description tab; the tab captions are compared
        ' case-insensitively.
        btnPrint.Enabled = (BaseClasses.Utils.StringUtils.InvariantLCase(Me.tabCutomizationInfo.SelectedTab.Text) = BaseClasses.Utils.StringUtils.InvariantLCase(Me.tabpageDescription.Text))
    End Sub


    Private Sub showAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles showAll.Click
        ' Turns filtering off for good and rebuilds the tree, keeping the current selection by its
        ' node text.
        _showAllFlag = True
        Dim selNode As TreeNode = tvCustomizationTree.SelectedNode
        If Not (selNode Is Nothing) Then
            PopulateCustomizationTree(selNode.Text)
        Else
            PopulateCustomizationTree(Nothing)
        End If
    End Sub


    Private Sub toggleTree_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toggleTree.Click
        Toggle()
    End Sub

End Class
End Namespace
