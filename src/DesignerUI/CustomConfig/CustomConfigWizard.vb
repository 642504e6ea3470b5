' Runs a two-step wizard that configures a custom component and, on Finish, writes it into the
' page being edited. The parameter-substitution step collects bindings in a hashtable keyed by
' TypeNameHashkey. On Finish, PerformVariableSubstitutions turns each code fragment's ContentParam
' into UpdatedCode. The HTMLDeclare fragments then go into the layout through the HTML editor, and
' the rest are parsed into the page or controls code-behind. DLL files are copied and styles
' appended. State is shared through the CustomConfigWizardDialog singleton and the HTMLEditor
' property, which Finish uses throughout, so HTMLEditor has to be assigned before Finish is
' clicked.
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Web.UI
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports System.Media
Imports Compona.Windows.Forms
Imports TSWizards
Imports Khendys.Controls
Imports System.Text
Imports BaseClasses.Utils

Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.DesignerUI.Main
Imports GalvaVik.DesignerUI.PageBuilder

Namespace DesignerUI.CustomConfig
    Partial Public Class CustomConfigWizard
        Inherits BaseWizard
        ''' <summary>
        ''' Step names serve as the keys passed to AddStep and as the values of each step's
        ''' PreviousStep/NextStep links, so a step's name and the links that point at it must stay
        ''' identical.
        ''' </summary>
        Public Const ParameterSubstitutionStepName As String = "CustomConfigParameterSubstitutionStep"
        Public Const FinishStepName As String = "CustomConfigFinishStep"

        ''' <summary>
        ''' Created once in OnLoadSteps; Finish reads its SubstitutionBindings and resource list, so
        ''' it must exist before any Finish processing runs.
        ''' </summary>
        Public _parameterSubstitutionStep As CustomConfigParameterSubstitutionStep
        Public _finishStep As CustomConfigFinishStep

#Region " Code Customization Strings "
        Public Const DAC_CLASS_START_SENTINEL_VB As String = "Public Class"
        ''' <summary>
        ''' The leading CRLF means a match has to start a new line, unlike
        ''' DAC_CLASS_START_SENTINEL_VB, which matches anywhere in the text.
        ''' </summary>
        Public Const CLASS_START_SENTINEL_VB As String = vbCrLf + "Public Class"
        Public Const CLASS_END_SENTINEL_VB As String = "End Class"
        Public Const CRC_CLASS_START_SENTINEL_VB As String = "Public Class CustomRecordControl"
        Public Const CTC_CLASS_START_SENTINEL_VB As String = "Public Class CustomTableControl"
        Public Const OPEN_CURLY_BRACKET As String = "{"
        Public Const CLOSE_CURLY_BRACKET As String = "}"

        Public Const DAC_CLASS_START_SENTINEL_CS As String = "public class"
        Public Const CLASS_START_SENTINEL_CS As String = vbCrLf + "public class"
        ''' <summary>
        ''' C# has no End Class keyword, so the closing brace together with its trailing comment
        ''' acts as the end marker.
        ''' </summary>
        Public Const CLASS_END_SENTINEL_CS As String = "} // End class"
        Public Const CRC_CLASS_START_SENTINEL_CS As String = "public class CustomRecordControl"
        Public Const CTC_CLASS_START_SENTINEL_CS As String = "public class CustomTableControl"

        Public Const PUBLIC_CONST As String = "public"
        Public Const CONSTRUCTOR_PAGE_CLASS_START_SENTINEL_CS As String = PUBLIC_CONST + " "
        Public Const OPEN_CLOSE_PAREN As String = "()"

        Public Const FOUR_SPACES As String = "    "
        ''' <summary>
        ''' Evaluates to "public CustomTableControl()", a CRLF, eight spaces, "{" and another CRLF,
        ''' so a match requires that exact constructor header layout, indentation included.
        ''' </summary>
        Public Const CONSTRUCTOR_CTC_CLASS_START_SENTINEL_CS As String = PUBLIC_CONST + " CustomTableControl()" + vbCrLf + _
                                                                        FOUR_SPACES + FOUR_SPACES + OPEN_CURLY_BRACKET + vbCrLf
        Public Const CONSTRUCTOR_CRC_CLASS_START_SENTINEL_CS As String = PUBLIC_CONST + " CustomRecordControl()" + vbCrLf + _
                                                                        FOUR_SPACES + FOUR_SPACES + OPEN_CURLY_BRACKET + vbCrLf

#End Region


        Private _CustomConfigStartRowSet As Boolean
        Private _CustomConfigStartRow As Integer

        ''' <summary>
        ''' Selected at the end of a successful Finish when it is not Nothing; while IsRefreshing is
        ''' raised, the tab control's refresh flag is set around the selection.
        ''' </summary>
        Private _tabPageToSelect As Crownwood.DotNetMagic.Controls.TabPage

        ''' <summary>
        ''' Holds the cursor that BeginEdit replaced, so EndEdit can put it back.
        ''' </summary>
        Private _currentCursor As Cursor = Nothing

        Public Const SAFE_CONST As String = "safe"
        Public Const ASCX_CONST As String = "ascx"
        Public Const ASPX_CONST As String = "aspx"

        Public Const PAGES_NODE_TEXT As String = "Pages"
        ''' <summary>
        ''' Used as a tree path after a table is linked, so the data access node is refreshed and
        ''' shows the new classes.
        ''' </summary>
        Public Const DAL_NODE_TEXT As String = "Data Access Layer"
        Public Const BL_NODE_TEXT As String = "Bussiness Layer"

        Public Const SIGN_IN_CONTROL_CLASS_NAME As String = "SignIn_Control"
        Public Const SIGN_IN_CONTROL_FILENAME_ROOT As String = SIGN_IN_CONTROL_CLASS_NAME + "." + ASCX_CONST

        Public Const BASE_PAGE_CLASS_NAME As String = "BaseApplicationPage"
        Public Const BASE_PAGE_FILENAME_ROOT As String = BASE_PAGE_CLASS_NAME

        Private _htmleditor As HTMLEditor
        Public Property HTMLEditor() As HTMLEditor
            Get
                Return _htmleditor
            End Get
            Set(ByVal Value As HTMLEditor)
                _htmleditor = Value
            End Set
        End Property

        ''' <summary>
        ''' Shared, so a value set here applies to every wizard instance in the process rather than
        ''' to one dialog.
        ''' </summary>
        Private Shared _skipFirstStep As Boolean = False
        Public Shared Property SkipFirstStep() As Boolean
            Get
                Return _skipFirstStep
            End Get
            Set(ByVal Value As Boolean)
                _skipFirstStep = Value
            End Set
        End Property

        Public Enum CSharpConstructorType
            Page
            TableControl
            RecordControl
        End Enum


        ''' <summary>
        ''' Declared WithEvents so that help_Click's Handles clause attaches as soon as OnLoadSteps
        ''' assigns the help button here; before that assignment, no click handler is connected.
        ''' </summary>
        Public WithEvents helpButton As Button

        Public ReadOnly Property Crumbs() As Hashtable
            Get
                Return BreadCrumbs
            End Get
        End Property

        ''' <summary>
        ''' Registers OnLoadSteps after InitializeComponent, because the handler reads buttons that
        ''' InitializeComponent creates.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
            AddHandler LoadSteps, AddressOf OnLoadSteps
            ' Adds the access-key ampersand only when the caption is still the plain "Finish", so
            ' a caption that was already customized is left alone.
            If finish.Text = "Finish" Then
                finish.Text = "&Finish"
            End If

            HideVideoButton()
        End Sub

        ''' <summary>
        ''' Hides the video button and shifts each remaining button one slot into its neighbour's
        ''' place, closing the gap. Help takes video's spot, cancel takes help's, finish takes
        ''' cancel's, next takes finish's and back takes next's. The original locations are read
        ''' first, because each assignment would otherwise overwrite a position that is still
        ''' needed.
        ''' </summary>
        Private Sub HideVideoButton()
            video.Visible = False
            Dim videoLocation As Point = video.Location
            Dim helpLocation As Point = help.Location
            Dim cancelLocation As Point = cancel.Location
            Dim finishLocation As Point = finish.Location
            Dim nextLocation As Point = [next].Location
            Dim backLocation As Point = back.Location

            help.Location = video.Location
            cancel.Location = helpLocation
            finish.Location = cancelLocation
            [next].Location = finishLocation
            back.Location = nextLocation
        End Sub

        ''' <summary>
        ''' Builds the wizard's steps. The dialog's accept and cancel buttons are mapped so Enter
        ''' advances and Esc cancels. Each step is created only when its field is still Nothing, so
        ''' a repeated LoadSteps event does not add duplicate steps.
        ''' </summary>
        Public Sub OnLoadSteps(ByVal sender As Object, ByVal e As EventArgs)
            Dim themeSelected, themeSelectedDisabled As Image
            themeSelected = MainForm.LoadImageResource("ThemeSelection.gif")
            themeSelectedDisabled = MainForm.LoadImageResource("ThemeSelectionDisabled.gif")

            Dim stepOkImage As Image = MainForm.LoadImageResource("text_ok.png")
            Dim stepOkImageDisabled As Image = MainForm.LoadImageResource("text_okDisabled.jpg")


            Dim codeColoredImage As Image = MainForm.LoadImageResource("text_code_colored.png")
            Dim codeColoredImageDisabled As Image = MainForm.LoadImageResource("text_code_coloredDisabled.jpg")

            Dim finishStep, finishStepDisabled As Image
            finishStep = MainForm.LoadImageResource("FinishStep.gif")
            finishStepDisabled = MainForm.LoadImageResource("FinishStepDisabled.gif")


            CustomConfigWizardDialog.Instance.AcceptButton = [next]
            CustomConfigWizardDialog.Instance.CancelButton = cancel

            Me.helpButton = help

            Me.FirstStepName = ParameterSubstitutionStepName

            If _parameterSubstitutionStep Is Nothing Then
                _parameterSubstitutionStep = New CustomConfigParameterSubstitutionStep
                ' An empty PreviousStep marks the first step and an empty NextStep marks the last
                ' one; the two steps link to each other by name.
                _parameterSubstitutionStep.PreviousStep = ""
                _parameterSubstitutionStep.NextStep = FinishStepName

                AddStep(ParameterSubstitutionStepName, _parameterSubstitutionStep, codeColoredImage, codeColoredImageDisabled, "Configure", True)
            End If

            If _finishStep Is Nothing Then
                _finishStep = New CustomConfigFinishStep
                _finishStep.PreviousStep = ParameterSubstitutionStepName
                _finishStep.NextStep = ""

                AddStep(FinishStepName, _finishStep, finishStep, finishStepDisabled, "Finish", False)
            End If
        End Sub

        ''' <summary>
        ''' Persists the dialog's size and position before closing, so the next opening can restore
        ''' them.
        ''' </summary>
        Protected Overrides Sub OnCancelClicked(ByVal e As EventArgs)
            SaveSizeAndLocation()
            CustomConfigWizardDialog.Instance.Close()
        End Sub

        ''' <summary>
        ''' Writes each resource of the customization to the application's resource file. A
        ''' user-entered value stored under the key ("ResourceValue", resource key) overrides the
        ''' resource's default. For example, with key "Title", default "Orders" and an entry of "My
        ''' Orders", the value "My Orders" is written. Results are combined with a non-short-circuit
        ''' And, so every resource is still written after one of them fails, and the result is False
        ''' if any write fails.
        ''' </summary>
        Private Function AddResourceStrings(ByVal ccInstance As CodeCustomization, ByVal subst As Hashtable) As Boolean
            Dim result As Boolean = True
            Dim resource As Resource
            Dim resourceKey, resourceValue As String
            Dim nameHashKey As TypeNameHashkey

            For Each resource In ccInstance.Resources
                resourceKey = resource.GetResourceKey()
                nameHashKey = New TypeNameHashkey("ResourceValue", resourceKey)

                resourceValue = resource.GetResourceValue()
                If subst.ContainsKey(nameHashKey) Then
                    resourceValue = CStr(subst.Item(nameHashKey))
                End If

                result = result And ApplicationFunctions.AddValueToResourceFile(resourceKey, resourceValue)
            Next

            Return result
        End Function

        ''' <summary>
        ''' Concatenates every style in the theme's text direction and appends the whole block to
        ''' the style sheet in one call. The direction check runs inside the loop for each style.
        ''' Once the string is non-empty, a CRLF follows every later style. Without any style text
        ''' nothing is written and True is returned.
        ''' </summary>
        Private Function AddStyles(ByVal ccInstance As CodeCustomization) As Boolean
            Dim result As Boolean = True
            Dim balancedStyleString As String = ""
            Dim style As Style

            For Each style In ccInstance.Styles
                If (AppWizardUtils.IsAppThemeRightToLeft(ApplicationFunctions.GetApplicationDirectory) = True) Then
                    balancedStyleString += style.GetRigthToLeftStyle()
                Else
                    balancedStyleString += style.GetLeftToRightStyle()
                End If
                If (balancedStyleString <> "") Then balancedStyleString += vbCrLf
            Next

            If (balancedStyleString <> "") Then
                result = ApplicationFunctions.AddStyleToStyleSheet(balancedStyleString)
            Else
                result = True
            End If

            Return result
        End Function

        ''' <summary>
        ''' Only values of SelectedFiles2 whose extension is DLL, compared case-insensitively, are
        ''' handled. For example, "Grid.dll" gives ".dll", then "dll", then "DLL". Each such file is
        ''' copied to bin. Unless IsFrameWork20 is set, the file is also added to the project file
        ''' and the rsp file. The And operator keeps every step running after a failure.
        ''' </summary>
        Private Function AddandCopySelectedFiles(ByVal ccInstance As CodeCustomization) As Boolean
            Dim dic As Hashtable
            Dim de As IDictionaryEnumerator
            Dim counter As Integer = 0
            dic = ccInstance.SelectedFiles2
            Dim result As Boolean = True
            de = dic.GetEnumerator()
            While (de.MoveNext())
                Dim file As FileInfo = CType(de.Value, FileInfo)
                Dim ext As String = file.Extension
                ' Extension includes the leading dot, which is stripped here. A file without an
                ' extension keeps an empty string and is skipped below.
                If ext.Length > 0 Then ext = ext.Substring(1)

                Dim extension As String = StringUtils.InvariantUCase(ext)
                If extension.Equals("DLL") Then
                    result = result And ccInstance.CopySelectedFileToBin(file.FullName)
                    If (Not ApplicationFunctions.IsFrameWork20) Then
                        result = result And ccInstance.AddToProjectFileAndSave(file.Name, ccInstance.GetBinDirectory + file.Name, False)
                        result = result And ccInstance.AddToRspFile(file.Name)
                    End If
                End If

            End While

            Return result

        End Function

        ''' <summary>
        ''' Replaces the editor's current selection with the component's panel template. The parent
        ''' and index of the selected item are captured before deletion, because deleting the tags
        ''' removes that item. The parent is then reselected and the template is dropped at the old
        ''' index, so the new markup takes the deleted item's place. Any exception is shown to the
        ''' user and reported as False.
        ''' </summary>
        Private Function AddHtmlForThirdPartyControl() As Boolean

            Try

                Dim componentName As String

                componentName = CustomConfigWizardDialog.Instance.CustomConfig.GroupName

                Dim controlFilePath As String
                controlFilePath = CustomConfigWizardDialog.Instance.CustomConfig.FilePath
                Dim selectedItem As HTMLEditor.BaseItem = HTMLEditor.MostRecentlySelectedItem
                Dim parentitem As HTMLEditor.BaseItem = selectedItem.ParentItem
                Dim selectedItemIndex As Integer = selectedItem.ItemIndex
                If (Not HTMLEditor.DeleteSelectedTags(True, True)) Then
                    Return False
                End If

                parentitem.Selected = True
                HTMLEditor.MostRecentlySelectedItem = parentitem

                Dim themeName As String = DesignerApplicationSettings.Current.Theme
                Dim panelTemplate As PanelTemplate = DesignTemplateHelper.LoadTemplate(themeName, controlFilePath, False)
                ' Passes the substitution bindings and the resource list so the dropped panel uses
                ' the values the user chose in the configure step.
                HTMLEditor.DoDropXMLPanel(panelTemplate, selectedItemIndex, False, _parameterSubstitutionStep.SubstitutionBindings, CustomConfigWizardDialog.Instance.CurrentWizard._parameterSubstitutionStep.GetResourceList)
                Return True

            Catch e As Exception
                MessageBox.Show(e.Message, "Configuration Wizard", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try


        End Function

        ''' <summary>
        ''' BeginEdit and EndEdit must be used in pairs, because EndEdit restores whatever cursor
        ''' the last BeginEdit saved.
        ''' </summary>
        Public Sub BeginEdit()
            _currentCursor = Me.Cursor
            Me.Cursor = Cursors.WaitCursor
        End Sub

        Public Sub EndEdit()
            Me.Cursor = _currentCursor
        End Sub

        ''' <summary>
        ''' Runs the whole commit, step by step: validate the current step, link its table if
        ''' needed, replace the selected markup, register the component binding, substitute the
        ''' variables, insert the fragments into the layout and code, copy DLLs, and, only if the
        ''' layout and code insertions succeeded, add styles and close. On any failure or early
        ''' Return the dialog stays open. The Finally block restores the cursor on every exit path.
        ''' </summary>
        Protected Overrides Sub OnFinishClicked(ByVal e As EventArgs)
            Try
                BeginEdit()
                Dim [step] As BaseStep = GetCurrentStep()
                Dim cancelArgs As New CancelEventArgs()
                [step].OnValidateStep(cancelArgs)
                If cancelArgs.Cancel Then
                    Return
                End If

                ' A table that the step requires but that is not yet linked is linked here. If
                ' linking fails, Finish stops before the page is modified.
                If (_parameterSubstitutionStep.CheckIfTableIsLinked() AndAlso Not _parameterSubstitutionStep.DatabaseTableFieldGroup1.tblDBGroup.IsSelectedTableLinked) Then
                    Dim rli As RichListItem = CType(_parameterSubstitutionStep.DatabaseTableFieldGroup1.tblDBGroup.cmbTable.SelectedItem, RichListItem)

                    If Not _parameterSubstitutionStep.DatabaseTableFieldGroup1.tblDBGroup.LinkSelectedTable(True) Then
                        Return
                    End If

                    Dim form As MainForm = MainForm.Instance
                    ' The database node is refreshed first, then the data access and business
                    ' layer nodes, so that classes generated for the newly linked table appear in
                    ' the tree.
                    form.objTreeView.RefreshDatabaseNode(True)

                    Dim treeNode As DesignerTreeNode = MainForm.Instance.objTreeView.FindNodeByNodePath(DAL_NODE_TEXT)
                    If Not treeNode Is Nothing Then
                        form.objTreeView.RefreshNode(treeNode)
                    End If

                    treeNode = MainForm.Instance.objTreeView.FindNodeByNodePath("Business Layer")
                    If Not treeNode Is Nothing Then
                        form.objTreeView.RefreshNode(treeNode)
                    End If
                End If

                Dim componentName As String
                Dim attrGroup As ComponentAttributeGroup
                componentName = CustomConfigWizardDialog.Instance.CustomConfig.GroupName
                If Not AddHtmlForThirdPartyControl() Then
                    Return
                End If

                ' A compositor is created only once per component name; the following line fetches
                ' it whether it is new or already existed.
                If Not HTMLEditor.ComponentBinding.IsCompositorExisting(componentName) Then
                    attrGroup = New ComponentAttributeGroup(componentName, "ParameterBinding")
                    HTMLEditor.ComponentBinding.AddCompositor(componentName, attrGroup)
                End If

                attrGroup = HTMLEditor.ComponentBinding.GetCompositor(componentName)
                attrGroup.SubstitutionVariables = attrGroup.CreateSubstitutionVariables(_parameterSubstitutionStep.SubstitutionBindings, CustomConfigWizardDialog.Instance.CustomConfig.SelectedFiles2)

                ' Has to run before the insertion calls below, because those read each fragment's
                ' UpdatedCode, which this call fills.
                PerformVariableSubstitutions(_parameterSubstitutionStep.SubstitutionBindings, CustomConfigWizardDialog.Instance.CustomConfig.Customizations, CustomConfigWizardDialog.Instance.CurrentWizard._parameterSubstitutionStep.GetResourceList)

                Dim result As Boolean = True

                result = InsertCustomConfigsIntoLayout()
                ' Non-short-circuit And, so code insertion still runs even when the layout
                ' insertion failed.
                result = result And InsertCustomConfigsIntoSafeCode()

                Dim customization As CodeCustomization = CustomConfigWizardDialog.Instance.CustomConfig
                Dim performedCopyOfExternalFile As Boolean
                ' Holds the copy outcome; whether the dialog closes depends only on the layout and
                ' code insertion results.
                performedCopyOfExternalFile = AddandCopySelectedFiles(customization)

                If (result) Then
                    AddStyles(customization)
                    MainForm.Instance.objPagePropertiesTabControl.IsRefreshing = True
                    If (Not _tabPageToSelect Is Nothing) Then
                        _tabPageToSelect.Selected = True
                    End If

                    MainForm.Instance.objPagePropertiesTabControl.IsRefreshing = False

                    SaveSizeAndLocation()
                    MainForm.Instance.objPagePropertiesTabControl.SelectTab(0)
                    CustomConfigWizardDialog.Instance.Close()
                End If

            Catch e1 As Exception
                MessageBox.Show(e1.Message, "Configuration Wizard", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                EndEdit()
            End Try

        End Sub

        ''' <summary>
        ''' Inserts only fragments whose ClassParam is exactly "Page", compared case-sensitively,
        ''' and whose TypeParam is HTMLDeclare, compared case-insensitively. Because of AndAlso, no
        ''' further declarations are inserted after the first one fails.
        ''' </summary>
        Private Function InsertCustomConfigsIntoLayout() As Boolean
            Dim result As Boolean = True
            Dim customization As CodeCustomization = CustomConfigWizardDialog.Instance.CustomConfig

            Dim updatedCode As String
            Dim groupName As String

            For Each codeFrag As CodeFragment In customization.Customizations
                updatedCode = codeFrag.UpdatedCode
                groupName = customization.GroupName

                If codeFrag.ClassParam = "Page" Then
                    Dim pageCode As String
                    pageCode = codeFrag.UpdatedCode
                    If StringUtils.InvariantUCase(codeFrag.TypeParam).Equals(StringUtils.InvariantUCase("HTMLDeclare")) Then
                        result = result AndAlso HTMLEditor.InsertHTMLDeclare(codeFrag, groupName, customization.FilePath, customization.IDmap, False)
                    End If
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Returns the bound value for the first key whose Type matches classType, ignoring case.
        ''' The value may be a SubstitutionVariableInformation, in which case its SubstitutionValue
        ''' is used, or a plain string. With no matching key the function ends without a Return and
        ''' yields Nothing. The enumeration order of Hashtable is not defined, so when several keys
        ''' match, which one wins is not fixed.
        ''' </summary>
        Public Function InferControlClassName(ByVal bindings As Hashtable, ByVal classType As String) As String
            For Each key As TypeNameHashkey In bindings.Keys
                If StringUtils.InvariantUCase(key.Type).Equals(StringUtils.InvariantUCase(classType)) Then
                    Dim obj As Object
                    obj = bindings.Item(key)
                    If TypeOf (obj) Is SubstitutionVariableInformation Then
                        Dim varInfo As SubstitutionVariableInformation

                        varInfo = CType(bindings.Item(key), SubstitutionVariableInformation)
                        Return CType(varInfo.SubstitutionValue, String)
                    Else
                        Return CType(obj, String)
                    End If

                End If
            Next
        End Function

        ''' <summary>
        ''' Parses the page source and the controls code once, applies every non-HTMLDeclare
        ''' fragment to the matching parser, and writes both back to the editor only if all
        ''' fragments succeeded. That way a partial failure leaves the editor unchanged. An unknown
        ''' class parameter returns immediately; an unknown fragment type marks failure but lets the
        ''' loop finish.
        ''' </summary>
        Private Function InsertCustomConfigsIntoSafeCode() As Boolean

            Dim htmlContents As String = HTMLEditor.SourceCode
            Dim controlsContents As String = HTMLEditor.ControlsCode

            Dim html As CodeParser = CodeManager.GetParsedString(htmlContents)
            Dim controls As CodeParser = CodeManager.GetParsedString(controlsContents)

            Dim groupName As String = CustomConfigWizardDialog.Instance.CustomConfig.GroupName

            Dim result As Boolean = True
            Dim codeFrag As CodeFragment
            For Each codeFrag In CustomConfigWizardDialog.Instance.CustomConfig.Customizations

                ' HTMLDeclare fragments are left to InsertCustomConfigsIntoLayout, so this branch
                ' is intentionally empty.
                If StringUtils.InvariantUCase(codeFrag.TypeParam) = StringUtils.InvariantUCase("HTMLDeclare") Then

                Else
                    Dim className As String = Nothing
                    Dim code As CodeParser = Nothing
                    Dim isHTML As Boolean = False

                    Dim classParam As String = StringUtils.InvariantUCase(codeFrag.ClassParam)
                    Select Case classParam
                        Case StringUtils.InvariantUCase("Page"), StringUtils.InvariantUCase("CSharpPageConstructor")

                            ' Page-level code goes into the code-behind class named after the
                            ' component definition's Name attribute and is edited in the HTML
                            ' source.
                            className = NamingPolicy.GetSafeCodeBehindClassName(CustomConfigWizardDialog.Instance.ComponentDefinition.GetSelfAttribute("Name"))
                            code = html
                            isHTML = True

                        ' TableControl and CSharpTableControlConstructor target the class bound as
                        ' TableControlClass. All other types here, RecordClass and
                        ' CSharpRecordClassConstructor included, target the class bound as
                        ' RecordControlClass.
                        Case StringUtils.InvariantUCase("RecordControl"), StringUtils.InvariantUCase("TableControl"), StringUtils.InvariantUCase("CSharpTableControlConstructor"), StringUtils.InvariantUCase("CSharpRecordControlConstructor"), StringUtils.InvariantUCase("RecordClass"), StringUtils.InvariantUCase("CSharpRecordClassConstructor")

                            code = controls
                            If Not StringUtils.InvariantUCase(codeFrag.ClassParam).Equals(StringUtils.InvariantUCase("TableControl")) AndAlso Not StringUtils.InvariantUCase(codeFrag.ClassParam).Equals(StringUtils.InvariantUCase("CSharpTableControlConstructor")) Then

                                className = InferControlClassName(_parameterSubstitutionStep.SubstitutionBindings, "RecordControlClass")
                            Else
                                className = InferControlClassName(_parameterSubstitutionStep.SubstitutionBindings, "TableControlClass")
                            End If
                        Case Else
                            Dim errorMessage As String

                            errorMessage = "The customization can only be applied to Page, or TableControl, or RecordControl classes only"
                            MsgBox(errorMessage, , "Unknown Class Type")
                            Return False
                    End Select

                    Dim code1 As String = codeFrag.UpdatedCode
                    Select Case StringUtils.InvariantUCase(codeFrag.TypeParam)
                        Case StringUtils.InvariantUCase("Sub")
                            ' The fragment is wrapped in a region named after the group, then
                            ' parsed on its own so that its first method, taken from the unnamed
                            ' class, can be read. When the target class already defines a method
                            ' with that name, only the parsed method's code is appended at the end
                            ' of the existing method. Otherwise the whole wrapped fragment is
                            ' added at the end of the class.
                            code1 = EncloseRegionString(code1, groupName)
                            Dim parsedCode As CodeParser
                            parsedCode = CodeManager.GetParsedString(code1)
                            Dim method As CodeParser.MethodInfo
                            method = CType(parsedCode.FindClass("").Methods(0), CodeParser.MethodInfo)

                            If code.IsMethodDefined(className, method.Name) Then
                                result = result AndAlso CustomizationWizard.InsertCodeAtMethodEnd(code, className, method.Name, parsedCode.GetMethodCode("", method.Name, True), isHTML, False)
                            Else
                                result = result AndAlso CustomizationWizard.InsertCodeAtClassEnd(code, className, code1, isHTML)
                            End If


                        Case StringUtils.InvariantUCase("Declare")
                            code1 = EncloseRegionString(code1, groupName)
                            result = result AndAlso CustomizationWizard.InsertCodeAtClassBeginning(code, className, code1, isHTML)
                        Case StringUtils.InvariantUCase("Import")
                            code1 = EncloseRegionString(code1, groupName)
                            ' File-level imports use a non-short-circuit And, so they are inserted
                            ' even after an earlier fragment failed.
                            result = result And code.InsertCodeAtFileBeginning(code1, False, False, True, True)

                        Case StringUtils.InvariantUCase("CSharpPageConstructor")
                            code1 = EncloseRegionString(code1, groupName)
                            ' Passing className as the method name targets the class's
                            ' constructor, whose name matches the class in C#.
                            result = result AndAlso CustomizationWizard.InsertCodeAtMethodEnd(code, className, className, code1, isHTML, False)

                        Case Else

                            Dim errorMessage As String
                            errorMessage = "The CodeCustomization Type: " + codeFrag.TypeParam
                            errorMessage += "; is unknown. The following code was ignored: " + codeFrag.UpdatedCode
                            MsgBox(errorMessage, , "Unknown CodeCustomization Type")
                            result = False
                    End Select
                    ' Stores the parser back on the side it came from, so later fragments work on
                    ' the updated text.
                    If isHTML Then
                        html = code
                    Else
                        controls = code
                    End If
                End If
                ' Both parsers are refreshed after each fragment so that the next fragment's
                ' lookups see the code just inserted.
                html.Refresh(False)
                controls.Refresh(False)
            Next

            If result Then
                HTMLEditor.SourceCode = html.Contents
                HTMLEditor.ControlsCode = controls.Contents
            End If

            Return result

        End Function

        ''' <summary>
        ''' Wraps code in a named region for the current language. For example, VB code "Dim x As
        ''' Integer" with the region name "Grid" becomes CRLF, #Region "Grid", CRLF, the code, CRLF,
        ''' #End Region and a final CRLF. The blank lines around it keep the region markers on lines
        ''' of their own.
        ''' </summary>
        Private Function EncloseRegionString(ByVal code As String, ByVal regionName As String) As String
            Dim regionBegin As String = ""
            Dim regionEnd As String = ""

            Select Case DesignerSettings.Current.CodeLanguage
                Case Management.CodeLanguage.CSharp
                    regionBegin = "#region"
                    regionEnd = "#endregion"

                Case Management.CodeLanguage.VB
                    regionBegin = "#Region"
                    regionEnd = "#End Region"
            End Select

            Return vbCrLf + regionBegin + " """ + regionName + """" + vbCrLf + code + vbCrLf + regionEnd + vbCrLf
        End Function

        ''' <summary>
        ''' Builds a parameterless constructor around a given body. In C#, "Grid" yields "public
        ''' Grid()", a new line, then "{" followed by the body and "}". In VB it yields "Public Sub
        ''' Grid()", a new line, then the body and "End Sub". The body is concatenated without added
        ''' line breaks, so it has to bring its own.
        ''' </summary>
        Private Function GetConstructorCode(ByVal className As String, ByVal CustomConfig As String) As String
            Dim result As New System.Text.StringBuilder

            Select Case DesignerSettings.Current.CodeLanguage

                Case Management.CodeLanguage.CSharp

                    result.Append(vbCrLf + PUBLIC_CONST + " " + className + OPEN_CLOSE_PAREN)
                    result.Append(vbCrLf + OPEN_CURLY_BRACKET + CustomConfig + CLOSE_CURLY_BRACKET)

                Case Management.CodeLanguage.VB

                    result.Append(vbCrLf + "Public Sub " + className + OPEN_CLOSE_PAREN)
                    result.Append(vbCrLf + CustomConfig + "End Sub")
            End Select

            Return result.ToString()
        End Function

        ''' <summary>
        ''' Rebuilds each fragment's UpdatedCode from its ContentParam, so running the method again
        ''' always starts from the unsubstituted text. Every binding replaces its ${Name} token, and
        ''' the branches decide the replacement text: table and field bindings become code names,
        ''' resource values become a resource lookup or a string literal, and anything else is
        ''' inserted as is. With isBindingsCodeFragments set, resource values stay raw text.
        ''' </summary>
        Public Shared Sub PerformVariableSubstitutions(ByVal substitutions As Hashtable, ByVal codeFragments As ArrayList, ByVal resourceList As SortedList, Optional ByVal isBindingsCodeFragments As Boolean = False)

            Dim codeFrag As CodeFragment
            Dim nameHashKey As TypeNameHashkey
            Dim resourceList1 As SortedList
            Dim cfList2 As New ArrayList
            Dim content, substitutedContent As String
            Dim substitutedText As String = ""
            Dim tblInfo As New TableAccessInfo
            Dim tableDef As BaseClasses.Data.TableDefinition
            Dim tableDefTable As New Hashtable
            resourceList1 = resourceList

            ' Table definitions loaded for field bindings are cached in tableDefTable for this
            ' call, so each table is fetched only once however many fields refer to it.
            For Each codeFrag In codeFragments
                content = codeFrag.ContentParam

                If Not substitutions Is Nothing Then
                    Dim tName, rName As String
                    For Each nameHashKey In substitutions.Keys

                        Dim variableName As String = "${" + nameHashKey.Name + "}"
                        Dim substitutionVarInfo As SubstitutionVariableInformation = Nothing

                        Dim obj As Object = substitutions.Item(nameHashKey)
                        If TypeOf obj Is SubstitutionVariableInformation Then
                            substitutionVarInfo = CType(obj, SubstitutionVariableInformation)
                        End If

                        If Not (IsNothing(substitutionVarInfo)) AndAlso substitutionVarInfo.SubstitutionType = "TableName" Then
                            Dim tableDisplayName As String
                            tableDisplayName = substitutionVarInfo.SubstitutionValue
                            substitutedContent = tableDisplayName
                            ' The nested tokens ${${Name}ClassName} and ${${Name}RecordClassName}
                            ' are replaced here, before the plain ${Name} replacement further
                            ' down. Replacing ${Name} first would destroy them.
                            tName = "${${" + nameHashKey.Name + "}" + "ClassName" + "}"
                            rName = "${${" + nameHashKey.Name + "}" + "RecordClassName" + "}"

                            If StringUtils.InvariantUCase(content).IndexOf(StringUtils.InvariantUCase(tName)) >= 0 Then
                                content = content.Replace(tName, tblInfo.GetTableAccessClassName(tableDisplayName, substitutionVarInfo.Connection))
                            End If
                            If StringUtils.InvariantUCase(content).IndexOf(StringUtils.InvariantUCase(rName)) >= 0 Then
                                content = content.Replace(rName, tblInfo.GetRecordClassName(tableDisplayName))
                            End If
                        ElseIf Not (IsNothing(substitutionVarInfo)) AndAlso substitutionVarInfo.SubstitutionType = "FieldName" Then

                            tableDef = Nothing
                            If tableDefTable.ContainsKey(substitutionVarInfo.TableName) Then
                                tableDef = CType(tableDefTable.Item(substitutionVarInfo.TableName), BaseClasses.Data.TableDefinition)
                            Else
                                tableDef = ApplicationFunctions.GetBaseClassTableDefinition(substitutionVarInfo.TableName, substitutionVarInfo.Connection)
                                tableDefTable.Add(substitutionVarInfo.TableName, tableDef)
                            End If
                            substitutedContent = ApplicationFunctions.GetColumnCodeName(tableDef, substitutionVarInfo.SubstitutionValue)
                        ElseIf StringUtils.InvariantUCase(nameHashKey.Name).IndexOf(StringUtils.InvariantUCase("TABLE")) >= 0 Then
                            substitutedContent = BaseClasses.Data.TableDefinition.GetVbName(CStr(obj))
                        ElseIf StringUtils.InvariantUCase(nameHashKey.Name).IndexOf(StringUtils.InvariantUCase("FIELD")) >= 0 Then
                            substitutedContent = BaseClasses.Data.BaseColumn.GetVbName(CStr(obj))
                        ElseIf nameHashKey.Type = "ResourceValue" Then
                            'More checking is being done here for ResourceValue type of NameHashKey

                            substitutedContent = CStr(substitutions.Item(nameHashKey))

                            ' A value that is itself a key in the resource list becomes a
                            ' GetResourceValue call on Me or this, depending on the designer
                            ' language, with the application name as the second argument.
                            If Not IsNothing(resourceList1) AndAlso resourceList1.Contains(substitutedContent) Then
                                'This substitution is a resource, add the code to fetch resource value, unless it is being used for bindings
                                If Not isBindingsCodeFragments Then
                                    Dim thisKw As String = "Me"
                                    If DesignerSettings.Current.CodeLanguage = Management.CodeLanguage.CSharp Then thisKw = "this"

                                    substitutedContent = thisKw + ".GetResourceValue(""" + substitutedContent + """, """ + ApplicationFunctions.GetApplicationName() + """)"
                                End If
                            ElseIf Not isBindingsCodeFragments Then
                                Dim concatenationString As String = ""
                                Dim returnString As String = ""
                                Dim quoteQuoteStr As String = ""
                                If ApplicationFunctions.GetApplicationCodeLanguage() = Management.CodeLanguage.VB Then
                                    concatenationString = " & "
                                    returnString = " vbCrLf "
                                    quoteQuoteStr = """"""
                                Else
                                    concatenationString = " + "
                                    returnString = "System.Environment.NewLine"
                                    quoteQuoteStr = "\"""
                                End If

                                Dim QT As String = """"
                                Dim replaceRtn As String = QT + concatenationString + returnString + concatenationString + QT
                                substitutedContent = substitutedContent.Replace(QT, quoteQuoteStr)
                                substitutedContent = substitutedContent.Replace(vbCrLf, replaceRtn)
                                substitutedContent = """" + substitutedContent + """"
                            End If

                        Else
                            substitutedContent = CStr(substitutions.Item(nameHashKey))
                        End If


                        content = content.Replace(variableName, substitutedContent)

                    Next
                End If
                ' Every fragment gets an UpdatedCode, even when substitutions is Nothing; in that
                ' case it is a copy of ContentParam.
                codeFrag.UpdatedCode = content
            Next

        End Sub
        ''' <summary>
        ''' Returns the bound value of the first substitution whose type is TableName, ignoring
        ''' case, looked up with a key built from that substitution's type and name. The DirectCast
        ''' requires the bound value to be a String. With no TableName substitution the function
        ''' yields Nothing.
        ''' </summary>
        Public Function InferTableNameFromVariables() As String

            Dim substitution As CodeSubstitution

            For Each substitution In CustomConfigWizardDialog.Instance.CustomConfig.Substitutions

                If StringUtils.InvariantLCase(substitution.TypeParam) = StringUtils.InvariantLCase("TableName") Then

                    Dim nameHashKey As New TypeNameHashkey(substitution.TypeParam, substitution.NameParam)
                    Dim tableName As String
                    tableName = DirectCast(_parameterSubstitutionStep.SubstitutionBindings.Item(nameHashKey), String)
                    Return tableName
                End If
            Next

        End Function

        ''' <summary>
        ''' Works the same way as InferTableNameFromVariables, but for the first RecordControlClass
        ''' substitution.
        ''' </summary>
        Public Function InferRecordControlClassName() As String

            Dim substitution As CodeSubstitution

            For Each substitution In CustomConfigWizardDialog.Instance.CustomConfig.Substitutions

                If StringUtils.InvariantLCase(substitution.TypeParam) = StringUtils.InvariantLCase("RecordControlClass") Then

                    Dim nameHashKey As New TypeNameHashkey(substitution.TypeParam, substitution.NameParam)
                    Dim recordControlClassName As String
                    recordControlClassName = DirectCast(_parameterSubstitutionStep.SubstitutionBindings.Item(nameHashKey), String)
                    Return recordControlClassName
                End If
            Next

        End Function

        ''' <summary>
        ''' Works the same way as InferTableNameFromVariables, but for the first TableControlClass
        ''' substitution.
        ''' </summary>
        Public Function InferTableControlClassName() As String

            Dim substitution As CodeSubstitution

            For Each substitution In CustomConfigWizardDialog.Instance.CustomConfig.Substitutions

                If StringUtils.InvariantLCase(substitution.TypeParam) = StringUtils.InvariantLCase("TableControlClass") Then

                    Dim nameHashKey As New TypeNameHashkey(substitution.TypeParam, substitution.NameParam)
                    Dim tableControlClassName As String
                    tableControlClassName = DirectCast(_parameterSubstitutionStep.SubstitutionBindings.Item(nameHashKey), String)
                    Return tableControlClassName
                End If
            Next

        End Function

#Region "Attach Code Methods"

        ''' <summary>
        ''' Finds the page node under the given tree path and records it in the dialog as the node
        ''' to select, so FindSyntaxBox can later select it. It returns the node's Tag as text, or
        ''' an empty string when the sub node is not found.
        ''' </summary>
        Public Shared Function FindPagePropertiesSourcePageText(ByVal treeNodeText As String, ByVal subNodeText As String) As String

            Dim searchNode As DesignerTreeNode = MainForm.Instance.objTreeView.FindNodeByNodePath(treeNodeText)
            Dim pageNode As DesignerTreeNode = CType(searchNode.FindNode(subNodeText, True), DesignerTreeNode)
            If Not pageNode Is Nothing Then
                CustomConfigWizardDialog.Instance.TreeNodeToSelect = pageNode
                Return pageNode.Tag.ToString
            End If
            Return ""
        End Function

        Private Sub ShowSentinelNotFoundError(ByVal sentinelText As String)
            MessageBox.Show("Unable to find insertion point sentinel text:" + vbCrLf + sentinelText, "CodeCustomization Not Inserted", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub


        ''' <summary>
        ''' Selects the recorded tree node so the page properties tab shows that page, then returns
        ''' the source editor of the first control on the source tab. When that control is missing
        ''' or of another type, the result is Nothing.
        ''' </summary>
        Private Function FindSyntaxBox(ByVal treeNodeText As String, ByVal className As String) As SyntaxBoxControl
            MainForm.Instance.objTreeView.SelectedNode = CType(CustomConfigWizardDialog.Instance.TreeNodeToSelect, TreeNode)

            Dim pagePropertiesSource As PagePropertiesSourcePage
            If MainForm.Instance.objPagePropertiesTabControl.tabpageSource.Controls.Count > 0 _
                   AndAlso TypeOf (MainForm.Instance.objPagePropertiesTabControl.tabpageSource.Controls(0)) Is PagePropertiesSourcePage Then
                pagePropertiesSource = CType(MainForm.Instance.objPagePropertiesTabControl.tabpageSource.Controls(0), PagePropertiesSourcePage)
            End If

            If Not pagePropertiesSource Is Nothing Then
                Return pagePropertiesSource.tbxSourceCode
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Returns the position of sentinel at or after startPos. When the sentinel is missing, the
        ''' user is warned and -1 is returned, so callers must check for -1 before using the
        ''' position.
        ''' </summary>
        Private Function FindSentinelPostionInText(ByVal fileContents As String, ByVal sentinel As String, ByVal startPos As Integer) As Integer
            Dim sentinelPos As Integer
            sentinelPos = fileContents.IndexOf(sentinel, startPos)
            If sentinelPos = -1 Then
                ShowSentinelNotFoundError(sentinel)
                Return (-1)
            End If
            Return sentinelPos
        End Function

#End Region

        ''' <summary>
        ''' Called from both Cancel and Finish, so the dialog's size and position are kept on
        ''' MainForm whichever way the wizard closes.
        ''' </summary>
        Private Sub SaveSizeAndLocation()
            MainForm.Instance.CustomizationWizardSize = CustomConfigWizardDialog.Instance.Size
            MainForm.Instance.CustomizationWizardLocation = CustomConfigWizardDialog.Instance.Location
        End Sub

        ''' <summary>
        ''' Opens the help topic for whichever step is current, keyed by its name in upper case.
        ''' </summary>
        Private Sub help_Click(ByVal sender As Object, ByVal e As EventArgs) Handles helpButton.Click
            HelpLauncher.ShowHelpTopic(CurrentStep, StringUtils.InvariantUCase(CurrentStep.Name))
        End Sub

        ''' <summary>
        ''' The video button is hidden in the constructor, so this override runs only when
        ''' OnVideoClicked is triggered by some other path.
        ''' </summary>
        Protected Overrides Sub OnVideoClicked(ByVal e As EventArgs)
            HelpLauncher.OpenVideos("Video:ConfigurationWizard")
        End Sub

    End Class

End Namespace
