Imports System.IO
Imports TSWizards
Imports System.ComponentModel
Imports System.Management
Imports Microsoft.ApplicationBlocks.Cache
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI.Main
Imports BaseClasses.Utils
Namespace DesignerUI
Partial Public Class CustomizationWizard
    Inherits BaseWizard

    ''' <summary>
    ''' Step names are the keys given to AddStep and are also the values of the NextStep and
    ''' PreviousStep links set in OnLoadSteps, so renaming one must keep both uses equal.
    ''' </summary>
    Public Const IntroductionStepName As String = "CustomizationIntroductionStep"
    Public Const CustomizationSelectionStepName As String = "CustomizationSelectionStep"
    Public Const ParameterSubstitutionStepName As String = "CustomizationParameterSubstitutionStep"
    Public Const FinishStepName As String = "CustomizationFinishStep"

#Region "Step Variables"
    ''' <summary>
    ''' Step panels are created lazily in OnLoadSteps; its null checks mean a repeated LoadSteps
    ''' event reuses these instances instead of adding the steps twice.
    ''' </summary>
    Friend _introductionStep As OnlineHelpPanel
    Public _customizationSelectionStep As CustomizationSelectionStep
    Public _parameterSubsitutionStep As CustomizationParameterSubstitutionStep
    Friend _finishStep As FinishStep2
#End Region

    'Message Box Titles
    Public Const GenericFileBrowserTitle As String = "Select the file"
    ''' <summary>
    ''' Ends in a space, so any text appended to it reads as one phrase.
    ''' </summary>
    Public Const CustomFileBrowserTitle As String = "Select the "

#Region "Public Constants"
    ''' <summary>
    ''' Sentinels for locating class boundaries in VB text; the DAC variant has no leading line
    ''' break, so it also matches where "Public Class" does not begin a line.
    ''' </summary>
    Public Const DAC_CLASS_START_SENTINEL_VB As String = "Public Class"
    ''' <summary>
    ''' The leading CRLF makes this sentinel match only where "Public Class" starts a new line, so a
    ''' mention of the phrase inside a line is skipped.
    ''' </summary>
    Public Const CLASS_START_SENTINEL_VB As String = vbCrLf & "Public Class"
    Public Const CLASS_END_SENTINEL_VB As String = "End Class"
    Public Const CRC_CLASS_START_SENTINEL_VB As String = "Public Class CustomRecordControl"
    Public Const CTC_CLASS_START_SENTINEL_VB As String = "Public Class CustomTableControl"
    Public Const OPEN_CURLY_BRACKET As String = "{"
    Public Const CLOSE_CURLY_BRACKET As String = "}"

    'C# constants
    Public Const DAC_CLASS_START_SENTINEL_CS As String = "public class"
    Public Const CLASS_START_SENTINEL_CS As String = vbCrLf & "public class"
    ''' <summary>
    ''' Matches only if the generated C# class closes with exactly this brace-plus-comment text; a
    ''' bare closing brace will not match.
    ''' </summary>
    Public Const CLASS_END_SENTINEL_CS As String = "} // End class"
    Public Const CRC_CLASS_START_SENTINEL_CS As String = "public class CustomRecordControl"
    Public Const CTC_CLASS_START_SENTINEL_CS As String = "public class CustomTableControl"
    'Constants for inserting constructors (which are essentially inserted into separate methods).
    Public Const PUBLIC_CONST As String = "public" 'Note: no "class" in the definition
    ''' <summary>
    ''' The trailing space lets a page name and OPEN_CLOSE_PAREN be appended to form a constructor
    ''' header such as "public PageName()".
    ''' </summary>
    Public Const CONSTRUCTOR_PAGE_CLASS_START_SENTINEL_CS As String = "public " 'To get "public PageName()"
    Public Const OPEN_CLOSE_PAREN As String = "()"
    Public Const FOUR_SPACES As String = "    "
    ''' <summary>
    ''' These constructor sentinels include the opening brace indented by two FOUR_SPACES and a line
    ''' break, so they match only text laid out with exactly that indentation.
    ''' </summary>
    Public Const CONSTRUCTOR_CTC_CLASS_START_SENTINEL_CS As String = "public CustomTableControl()" & vbCrLf & FOUR_SPACES & FOUR_SPACES & "{" & vbCrLf
    Public Const CONSTRUCTOR_CRC_CLASS_START_SENTINEL_CS As String = "public CustomRecordControl()" & vbCrLf & FOUR_SPACES & FOUR_SPACES & "{" & vbCrLf

    'Data Layer
    Public Const SAFE_CONST As String = "safe"
    ''' <summary>
    ''' File-kind and tree-node texts; DAL_NODE_TEXT and BL_NODE_TEXT are node paths passed to
    ''' FindNodeByNodePath in OnFinishClicked, and DAL_NODE_TEXT again in
    ''' SetSourceFilePathAfterLinking.
    ''' </summary>
    Public Const ASCX_CONST As String = "ascx"
    Public Const ASPX_CONST As String = "aspx"
    Public Const PAGES_NODE_TEXT As String = "Pages"
    Public Const DAL_NODE_TEXT As String = "Data Access Layer"
    Public Const BL_NODE_TEXT As String = "Business Layer"

    ''' <summary>
    ''' Picks, in InsertCSharpConstructorCustomization, where the class name comes from and whether
    ''' the page-class insertion path is used.
    ''' </summary>
    Public Enum CSharpConstructorType
        Page
        TableControl
        RecordControl
    End Enum

    'Stuff for primary variable substitutions
    Public Const Primary_SubstitutionStartsWith As String = "P_"

    'Stuff for Sign in control
    Public Const SIGN_IN_CONTROL_CLASS_NAME As String = "SignIn_Control"
    ''' <summary>
    ''' Also serves as a ClassParam value in the Select Case of both GetFilePathToSourceCodeToUpdate
    ''' and SelectInsertCodeMethod, so changing it changes which customizations reach the sign-in
    ''' control branch.
    ''' </summary>
    Public Const SIGN_IN_CONTROL_CONTROL_CLASS_NAME As String = "SignInControl"
    ''' <summary>
    ''' Derived from the class name, so the file root follows any change to
    ''' SIGN_IN_CONTROL_CLASS_NAME.
    ''' </summary>
    Public Const SIGN_IN_CONTROL_FILENAME_ROOT As String = SIGN_IN_CONTROL_CLASS_NAME & ".ascx"
    '#End - sign in control

    'Base page
    Public Const BASE_PAGE_CLASS_NAME As String = "BaseApplicationPage"
    Public Const BASE_PAGE_FILENAME_ROOT As String = "BaseApplicationPage"
#End Region

    'Linked Table Listing
    Public Const NOT_YET_LINKED As String = "_Not_Yet_Linked_Table"

    '12271 - tells the wizard if we already have a starting customization row (either specified by the customization type, or set by the user in the "insert at cursor row" section of the wizard)
    Private _customizationStartRowSet As Boolean
    Private _customizationStartRow As Integer
    Private _tabPageToSelect As Crownwood.DotNetMagic.Controls.TabPage
    ''' <summary>
    ''' Path of the file that the last fully successful InsertCustomizationsIntoSafeCode run edited;
    ''' OnCancelClicked flushes it and OnFinishClicked closes the dialog only when it is set.
    ''' </summary>
    Private _customizedFileName As String

#Region " Constructor "

    ''' <summary>
    ''' Shared, so the value applies to every wizard instance at once.
    ''' </summary>
    Public Shared Property SkipFirstStep As Boolean = False


    ''' <summary>
    ''' Cursor saved by BeginEdit and restored by EndEdit around the Finish work.
    ''' </summary>
    Private _currentCursor As Cursor = Nothing

    ''' <summary>
    ''' Creates the wizard; the steps themselves are built later, when the base raises LoadSteps.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Subscribed after InitializeComponent so that the Next, Cancel and Help buttons used by
        ' OnLoadSteps already exist when the event fires.
        AddHandler LoadSteps, AddressOf Me.OnLoadSteps

        ' Adds the access-key ampersand only while the caption is still the plain default, leaving
        ' any other caption unchanged.
        If finish.Text = "Finish" Then
            finish.Text = "&Finish"
        End If
    End Sub

    ''' <summary>
    ''' Declared WithEvents so that help_Click, which Handles helpButton.Click, runs once
    ''' OnLoadSteps assigns the base help button to it.
    ''' </summary>
    Public WithEvents helpButton As System.Windows.Forms.Button

#End Region

    ''' <summary>
    ''' Exposes the base wizard's BreadCrumbs table to outside callers.
    ''' </summary>
    Public ReadOnly Property Crumbs() As Hashtable
        Get
            Return MyBase.BreadCrumbs
        End Get
    End Property

    ''' <summary>
    ''' Set by InsertCustomizationsIntoSafeCode and cleared to Nothing by Cancel and at the start of
    ''' each insertion run.
    ''' </summary>
    Public Property GetCustomizedFileName() As String
        Get
            Return _customizedFileName
        End Get
        Set(ByVal Value As String)
            _customizedFileName = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the four steps in display order, loads their normal and disabled images, and links
    ''' them Introduction, Select, Configure, Finish; it also wires the dialog's Enter and Esc keys.
    ''' </summary>
    Public Sub OnLoadSteps(ByVal sender As Object, ByVal e As EventArgs)
        ' Create all the steps
        Dim introStepImage As Image
        Dim introStepDisabledImage As Image
        Dim customizationSelectionStepImage As Image
        Dim customizationSelectionStepDisabledImage As Image

        Dim parameterSubsitutionStepImage As Image
        Dim parameterSubsitutionStepDisabledImage As Image

        Dim finishStepImage As Image
        Dim finishStepDisabledImage As Image

        ' Each step gets an enabled and a disabled image loaded through
        ' MainForm.LoadImageResource; the names must exist as resources or the step shows no
        ' image.
        introStepImage = MainForm.LoadImageResource("ThemeSelection.gif")
        introStepDisabledImage = MainForm.LoadImageResource("ThemeSelectionDisabled.gif")
        customizationSelectionStepImage = MainForm.LoadImageResource("text_ok.png")
        customizationSelectionStepDisabledImage = MainForm.LoadImageResource("text_okDisabled.jpg")

        parameterSubsitutionStepImage = MainForm.LoadImageResource("text_code_colored.png")
        parameterSubsitutionStepDisabledImage = MainForm.LoadImageResource("text_code_coloredDisabled.jpg")

        finishStepImage = MainForm.LoadImageResource("FinishStep.gif")
        finishStepDisabledImage = MainForm.LoadImageResource("FinishStepDisabled.gif")

        ' Enter on the dialog acts as Next and Esc acts as Cancel, so Esc goes through
        ' OnCancelClicked and its cleanup.
        CustomizationWizardDialog.Instance.AcceptButton = Me.next
        CustomizationWizardDialog.Instance.CancelButton = Me.cancel
        ' Routing the base help button into the WithEvents field is what activates help_Click.
        Me.helpButton = help

        'Introduction
        If _introductionStep Is Nothing Then
            _introductionStep = New OnlineHelpPanel
            AddStep(IntroductionStepName, _introductionStep, introStepImage, introStepDisabledImage, "Introduction", False)
        End If

        'Selection Step
        If _customizationSelectionStep Is Nothing Then
            _customizationSelectionStep = New CustomizationSelectionStep
            AddStep(CustomizationSelectionStepName, _customizationSelectionStep, customizationSelectionStepImage, customizationSelectionStepDisabledImage, "Select", False)
        End If

        'Parameter Substitution
        If _parameterSubsitutionStep Is Nothing Then
            _parameterSubsitutionStep = New CustomizationParameterSubstitutionStep
            AddStep(ParameterSubstitutionStepName, _parameterSubsitutionStep, parameterSubsitutionStepImage, parameterSubsitutionStepDisabledImage, "Configure", False)
        End If

        'Finish
        If _finishStep Is Nothing Then
            _finishStep = New FinishStep2
            AddStep(FinishStepName, _finishStep, finishStepImage, finishStepDisabledImage, "Finish", False)
        End If

        ' Next and Back follow the order the steps were added in; Finish is offered on the last.
        _introductionStep.NextStep = CustomizationSelectionStepName
        _customizationSelectionStep.PreviousStep = IntroductionStepName
        _customizationSelectionStep.NextStep = ParameterSubstitutionStepName
        _parameterSubsitutionStep.PreviousStep = CustomizationSelectionStepName
        _parameterSubsitutionStep.NextStep = FinishStepName
        _finishStep.PreviousStep = ParameterSubstitutionStepName
        ' Marks the last step as the one on which the wizard offers Finish.
        _finishStep.IsFinish = True
    End Sub

    ''' <summary>
    ''' Undoes the wizard's side effects before closing: the working code file is handed to
    ''' CodeManager.FlushOne and forgotten, and the selection step's description file is deleted if
    ''' present.
    ''' </summary>
    Protected Overrides Sub OnCancelClicked(ByVal e As EventArgs)
        'If we previously created a code file for editing purposes then delete this file if we hit cancel
        If Not IsNothing(Me.GetCustomizedFileName) AndAlso Me.GetCustomizedFileName <> "" Then
            ' Clearing the name afterwards makes a later Cancel skip this flush.
            CodeManager.FlushOne(Me.GetCustomizedFileName)
            Me.GetCustomizedFileName = Nothing
        End If
        ' The null check covers a cancel before OnLoadSteps has created the selection step.
        If Not _customizationSelectionStep Is Nothing AndAlso File.Exists(Me._customizationSelectionStep.DescriptionFilePath) Then
            'delete the file
            File.Delete(Me._customizationSelectionStep.DescriptionFilePath)
        End If
        'Save the location and size for the Wizard
        SaveSizeAndLocation()

        ' Window size and position are stored first, so the next opening of the wizard can restore
        ' them.
        CustomizationWizardDialog.Instance.Close()
    End Sub


    ''' <summary>
    ''' Shows the wait cursor during Finish processing and remembers the previous one for EndEdit.
    ''' </summary>
    Private Sub BeginEdit()
        _currentCursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor
    End Sub

    Private Sub EndEdit()
        Me.Cursor = _currentCursor
    End Sub

    ''' <summary>
    ''' Finish pipeline: validate the current step, link the selected table if the parameter step
    ''' asks for it, repoint SafeClassPath, substitute variables, then insert all fragments; the
    ''' dialog closes only after a complete insertion.
    ''' </summary>
    Protected Overrides Sub OnFinishClicked(ByVal e As EventArgs)
        Try
            BeginEdit()
            Dim step_ As BaseStep = GetCurrentStep()
            Dim ce As New CancelEventArgs
            ' A step that sets Cancel in validation stops Finish with the dialog still open; Exit
            ' Sub inside Try still runs the Finally block, so the cursor is restored.
            step_.OnValidateStep(ce)
            If ce.Cancel Then
                Exit Sub
            End If

            'Are they trying to insert into a linked table?
            If _parameterSubsitutionStep.CheckIfTableIsLinked Then
                If Not _parameterSubsitutionStep.DatabaseTableFieldGroup1.DatabaseGroupTableField.IsSelectedTableLinked Then
                    'Link the table quietly
                    Dim RichListItem As RichListItem
                    RichListItem = _parameterSubsitutionStep.DatabaseTableFieldGroup1.DatabaseGroupTableField.cmbTable.SelectedItem
                    ' LinkSelectedTable(True) returns whether the table became newly linked; False
                    ' ends Finish here with nothing substituted or inserted.
                    Dim newlyLinkedTable As Boolean = _parameterSubsitutionStep.DatabaseTableFieldGroup1.DatabaseGroupTableField.LinkSelectedTable(True)
                    If Not newlyLinkedTable Then
                        Exit Sub
                    Else
                        'try to link it quietly
                        With MainForm.Instance
                            ' After linking, the database node and then the data-access and
                            ' business-layer nodes are refreshed, so the newly generated class
                            ' files appear in the tree before SetSourceFilePathAfterLinking
                            ' searches it.
                            .objTreeView.RefreshDatabaseNode(False)

                            'refresh all the business and data access layers
                            Dim databaseNode As TypedTreeNode = MainForm.Instance.objTreeView.FindNodeByNodePath(DAL_NODE_TEXT)
                            If Not databaseNode Is Nothing Then
                                .objTreeView.RefreshNode(databaseNode)
                            End If

                            databaseNode = MainForm.Instance.objTreeView.FindNodeByNodePath(BL_NODE_TEXT)
                            If Not databaseNode Is Nothing Then
                                .objTreeView.RefreshNode(databaseNode)
                            End If

                        End With
                    End If
                End If
            End If

            ' Must follow the linking and refresh above, because it looks up the node of a file
            ' that may only exist after the table has been linked.
            SetSourceFilePathAfterLinking()

            Dim productionMode As Boolean = False

            Dim primarySubstitutionVarName As String = ""
            ' Substitution has to run before insertion: InsertCustomizationsIntoSafeCode reads
            ' each fragment's UpdatedCode, which only PerformVariableSubstitutions fills; the
            ' ByRef argument returns the value bound to the fragment's "P_" variable, if any.
            PerformVariableSubstitutions(_parameterSubsitutionStep.SubstitutionBindings, primarySubstitutionVarName)
            productionMode = InsertCustomizationsIntoSafeCode(primarySubstitutionVarName)

            ' A False result, or a run that recorded no file name, leaves the dialog open so the
            ' user can adjust the settings and retry.
            If productionMode AndAlso Not IsNothing(Me.GetCustomizedFileName) AndAlso Me.GetCustomizedFileName <> "" Then
                Dim obj As CodeParser = CodeManager.GetParsedFile(GetCustomizedFileName, True)

                If Not _customizationSelectionStep Is Nothing AndAlso File.Exists(Me._customizationSelectionStep.DescriptionFilePath) Then
                    'delete the file
                    File.Delete(Me._customizationSelectionStep.DescriptionFilePath)
                End If

                'Save the location and size for the Wizard
                SaveSizeAndLocation()

                CustomizationWizardDialog.Instance.Close()
            End If
        Catch ex As Exception
            ' Any exception, including the missing-substitution exceptions thrown by the Infer
            ' methods, is shown as a warning and the dialog stays open.
            MessageBox.Show(ex.Message, "Unable to Insert", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            EndEdit()
        End Try
    End Sub

    ''' <summary>
    ''' Inserts every fragment of the current customization into one parsed source file and returns
    ''' True only if all insertions succeed; on success GetCustomizedFileName holds that file's
    ''' path.
    ''' </summary>
    Private Function InsertCustomizationsIntoSafeCode(Optional ByVal primarySubstitutionVarName As String = "") As Boolean
        ' Refreshes the code customizations tab of the main form before any insertion begins.
        MainForm.Instance.objPagePropertiesTabControl.RefreshCodeCustomizationsTab()

        Dim currentCodeFragment As CodeFragment
        Dim safeCodeBehindFilePath As String = Nothing
        ' Cleared first, so a run that fails partway leaves no file name for OnFinishClicked or
        ' Cancel to act on.
        Me.GetCustomizedFileName = Nothing

        Dim parsedFile As CodeParser = Nothing
        Dim insertionSuccess As Boolean = False

        For Each currentCodeFragment In CustomizationWizardDialog.Instance.Customization.Customizations

            Dim updatedCode As String = currentCodeFragment.UpdatedCode

            Dim projectName As String = CustomizationWizardDialog.Instance.Customization.GroupName
            ' Each fragment is wrapped in a region named after the customization's GroupName
            ' before insertion, so the inserted code shows up as one labelled block in the target
            ' file.
            currentCodeFragment.UpdatedCode = EncloseRegionString(updatedCode, projectName)

            ' The target file is resolved and parsed only for the first fragment; every later
            ' fragment goes into that same parsed file, whatever its own ClassParam is.
            If IsNothing(parsedFile) Then
                safeCodeBehindFilePath = GetFilePathToSourceCodeToUpdate(currentCodeFragment.ClassParam, primarySubstitutionVarName)
                parsedFile = CodeManager.GetParsedFile(safeCodeBehindFilePath, True)
            End If

            If Not IsNothing(parsedFile) Then
                insertionSuccess = SelectInsertCodeMethod(parsedFile, currentCodeFragment, primarySubstitutionVarName)
            Else
                ' A message appears only when the file is missing; if the file exists but no
                ' parser comes back, the run fails without a message from this method.
                If Not File.Exists(safeCodeBehindFilePath) Then
                    MessageBox.Show(safeCodeBehindFilePath & " doesn't exist.", "Unable to Insert", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                insertionSuccess = False
            End If

            ' The loop stops at the first failing fragment and does not try later ones; the file
            ' is handed to FlushOne before returning False.
            If Not insertionSuccess Then
                CodeManager.FlushOne(safeCodeBehindFilePath)
                Return False
            End If
        Next
        ' With no fragments the loop never runs, so this stores Nothing and the method still
        ' returns True; OnFinishClicked then keeps the dialog open because no file name is set.
        Me.GetCustomizedFileName = safeCodeBehindFilePath

        Return True
    End Function

    Private Function BailOutCustomization()
    End Function


    ''' <summary>
    ''' Maps a fragment's ClassParam to the file it must be inserted into. Page-style kinds use
    ''' SafeClassPath as it is (True); control kinds map it through GetTargetControlsPath (False);
    ''' data-access, SQL, record and base-page kinds build a path from the selected table or the
    ''' application layout. Any other value falls back to the component's compositors when varName
    ''' is set, and otherwise returns SafeClassPath unchanged.
    ''' </summary>
    Public Function GetFilePathToSourceCodeToUpdate(ByVal customizationType As String, ByVal varName As String) As String
        Select Case customizationType
            Case "Page"
                'GetCodeBehindFilePath takes in what CustomizationWizardDialog.Instance.SafeClassPath is set to.
                'While opening a file to customize, CustomizationWizardDialog.Instance.SafeClassPath is set to point to a crc, ctc or page file.
                'IMP To understand the Boolean, see the first condition in the method.
                Return GetCodeBehindFilePath(CustomizationWizardDialog.Instance.SafeClassPath, True)


            Case "RecordControl"
                Return GetCodeBehindFilePath(CustomizationWizardDialog.Instance.SafeClassPath, False)

            Case "TableControl"
                Return GetCodeBehindFilePath(CustomizationWizardDialog.Instance.SafeClassPath, False)

            Case "CSharpPageConstructor"
                Return GetCodeBehindFilePath(CustomizationWizardDialog.Instance.SafeClassPath, True)
            Case "CSharpTableControlConstructor"
                Return GetCodeBehindFilePath(CustomizationWizardDialog.Instance.SafeClassPath, False)
            Case "CSharpRecordControlConstructor"
                Return GetCodeBehindFilePath(CustomizationWizardDialog.Instance.SafeClassPath, False)

            ' The table chosen in the wizard gives the access class name, and GetDataAccessFile
            ' places that class under the business-layer path, not under the data-access path.
            Case "DataAccessClass"
                Dim className As String
                Dim tableName As String
                tableName = Me.InferTableNameFromVariables()
                className = NamingPolicy.GetTableAccessClassName(tableName)
                Return GetDataAccessFile(className)

            Case "SQLAccessClass"
                Dim dbConnection As BaseClasses.Configuration.DatabaseConnection
                Dim className As String
                Dim tableName As String
                ' The ByRef connection is filled by InferTableNameFromVariables, so the SQL class
                ' name depends on which database the chosen table belongs to.
                tableName = Me.InferTableNameFromVariables(dbConnection)
                className = NamingPolicy.GetTableSqlAccessClassName(tableName, dbConnection, True)
                Return GetSQLDataAccessFile(className)

            ' The base application page path gets ".cs" or ".vb" from the project language; for
            ' any other language it is returned without an extension.
            Case "BasePage"
                Dim filePath As String = ApplicationProjectBuilder.GetBaseApplicationPagePath()
                Select Case DesignerSettings.Current.CodeLanguage
                    Case CodeLanguage.CSharp
                        filePath = filePath & ".cs"
                    Case CodeLanguage.VB
                        filePath = filePath & ".vb"
                End Select
                Return filePath

            'Sign in control file path
            Case SIGN_IN_CONTROL_CONTROL_CLASS_NAME
                Return GetCodeBehindFilePath(CustomizationWizardDialog.Instance.SafeClassPath, False)

            Case "SignInControlPageClass"
                Return GetCodeBehindFilePath(CustomizationWizardDialog.Instance.SafeClassPath, True)
            Case "RecordClass"
                Dim className As String
                Dim tableName As String
                tableName = Me.InferTableNameFromVariables()
                className = NamingPolicy.GetRecordClassName(tableName)
                Return GetRecordClassFile(className)
            Case "CSharpRecordClassConstructor"
                Dim className As String
                Dim tableName As String
                tableName = Me.InferTableNameFromVariables()
                className = NamingPolicy.GetRecordClassName(tableName)
                Return GetRecordClassFile(className)

            Case "CSharpSignInControlConstructor"
                Return GetCodeBehindFilePath(CustomizationWizardDialog.Instance.SafeClassPath, False)

            Case "CSharpSignInControlPageClassConstructor"
                Return GetCodeBehindFilePath(CustomizationWizardDialog.Instance.SafeClassPath, True)
        End Select

        ' Fallback for unrecognised ClassParam values, using the primary substitution value as a
        ' compositor name; this repeats the decision logic of the Case Else in
        ' SelectInsertCodeMethod, so the two must be changed together.
        If varName <> "" Then

            Dim componentDefinition As ComponentDefinitions.ComponentDefinition = CustomizationWizardDialog.Instance.ComponentDefinition
            Dim compositorName As String = ""
            Dim isGrid As Boolean = False
            ' A compositor's "InsideControl" attribute names the container it lives in, and
            ' "InsideItemTemplate" equal to "True" in any letter case marks it as a per-row,
            ' in-grid variable.
            If componentDefinition.IsCompositorExisting(varName) Then
                Dim currentCompositor As ComponentDefinitions.ComponentAttributeGroup = componentDefinition.GetCompositor(varName)
                If currentCompositor.IsAttributePresent("InsideControl") Then
                    compositorName = currentCompositor.GetAttribute("InsideControl")
                End If

                If currentCompositor.IsAttributePresent("InsideItemTemplate") AndAlso BaseClasses.Utils.StringUtils.InvariantUCase(currentCompositor.GetAttribute("InsideItemTemplate")).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(Boolean.TrueString)) Then
                    isGrid = True
                End If
            End If

            If componentDefinition.IsCompositorExisting(compositorName) Then
                If isGrid Then
                    ' this is in-grid variable, so we need to find the respective label/field
                    ' for this, we simply go into Row
                    compositorName = compositorName & "Row"
                    ' In-grid variables belong to the row record control, so the control's
                    ' code-behind path (False) is returned.
                    Return GetCodeBehindFilePath(CustomizationWizardDialog.Instance.SafeClassPath, False)
                End If

                Dim compositor As ComponentDefinitions.ComponentAttributeGroup = componentDefinition.GetCompositor(compositorName)
                If compositor.IsAttributePresent("Type") Then
                    Dim type As String = compositor.GetAttribute("Type")
                    If BaseClasses.Utils.StringUtils.InvariantUCase(type).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("Table")) Then
                        ' Table and Record containers both live in the control code-behind; a
                        ' container of any other Type falls through to the page path below.
                        Return GetCodeBehindFilePath(CustomizationWizardDialog.Instance.SafeClassPath, False)
                    ElseIf BaseClasses.Utils.StringUtils.InvariantUCase(type).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("Record")) Then
                        Return GetCodeBehindFilePath(CustomizationWizardDialog.Instance.SafeClassPath, False)
                    End If
                End If
            Else
                ' A variable that is not inside a known container is treated as page-level code.
                Return GetCodeBehindFilePath(CustomizationWizardDialog.Instance.SafeClassPath, True)
            End If

            Return GetCodeBehindFilePath(CustomizationWizardDialog.Instance.SafeClassPath, True)
        End If

        ' Reached only for an unrecognised ClassParam with no primary variable: SafeClassPath is
        ' returned as is.
        Return CustomizationWizardDialog.Instance.SafeClassPath
    End Function

    ''' <summary>
    ''' Dispatches one fragment to the inserter for its ClassParam and returns that inserter's
    ''' result; on success the parsed file is refreshed before the next fragment is inserted into
    ''' it.
    ''' </summary>
    Friend Function SelectInsertCodeMethod(ByVal parsedFile As CodeParser, ByVal cf As CodeFragment, ByVal varName As String) As Boolean
        Dim res As Boolean = False
        Dim code As String = cf.UpdatedCode
        Select Case cf.ClassParam
            Case "Page"
                ' Page customizations receive the whole fragment because InsertPageCustomization
                ' also needs its TypeParam; the other inserters take only the substituted code
                ' text.
                res = InsertPageCustomization(parsedFile, cf)
            Case "RecordControl"
                res = InsertCRCCustomization(parsedFile, code)
            Case "TableControl"
                res = InsertCTCCustomization(parsedFile, code)
            Case "CSharpPageConstructor"
                res = InsertCSharpConstructorCustomization(parsedFile, code, CSharpConstructorType.Page)
            Case "CSharpTableControlConstructor"
                res = InsertCSharpConstructorCustomization(parsedFile, code, CSharpConstructorType.TableControl)
            Case "CSharpRecordControlConstructor"
                res = InsertCSharpConstructorCustomization(parsedFile, code, CSharpConstructorType.RecordControl)
            Case "DataAccessClass"
                res = InsertDACCustomization(parsedFile, code)
            Case "SQLAccessClass"
                res = InsertSQLCustomization(parsedFile, code)
            Case "BasePage"
                res = InsertBasePageCustomization(parsedFile, code)

                'FOR SIGN IN CONTROL
            Case SIGN_IN_CONTROL_CONTROL_CLASS_NAME
                res = InsertSignInControlCustomization(parsedFile, code, False)
            Case "SignInControlPageClass"
                res = InsertSignInControlCustomization(parsedFile, code, True)
            Case "RecordClass"
                res = InsertRecordClassCustomization(parsedFile, code)
            Case "CSharpRecordClassConstructor"
                res = InsertCSharpRecordClassConstructorCustomization(parsedFile, code)
            Case "CSharpSignInControlConstructor"
                res = InsertSignInControlConstructorCustomization(parsedFile, code, False)
            Case "CSharpSignInControlPageClassConstructor"
                res = InsertSignInControlConstructorCustomization(parsedFile, code, True)

            ' For unknown kinds, varName names the compositor holding the variable. Its container
            ' decides the target class, and cf.ClassParam is rewritten to the resolved kind.
            ' Example: InsideControl "OrdersTable" with InsideItemTemplate "True" gives class
            ' "OrdersTableRow" handled as a RecordControl. With no varName, or a container whose
            ' Type is neither Table nor Record, res stays False.
            Case Else
                If varName <> "" Then

                    Dim componentDefinition As ComponentDefinitions.ComponentDefinition = CustomizationWizardDialog.Instance.ComponentDefinition
                    Dim compositorName As String = ""
                    Dim isGrid As Boolean = False
                    If componentDefinition.IsCompositorExisting(varName) Then
                        Dim currentCompositor As ComponentDefinitions.ComponentAttributeGroup = componentDefinition.GetCompositor(varName)
                        If currentCompositor.IsAttributePresent("InsideControl") Then
                            compositorName = currentCompositor.GetAttribute("InsideControl")
                        End If

                        If currentCompositor.IsAttributePresent("InsideItemTemplate") AndAlso BaseClasses.Utils.StringUtils.InvariantUCase(currentCompositor.GetAttribute("InsideItemTemplate")).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(Boolean.TrueString)) Then
                            isGrid = True
                        End If
                    End If

                    If componentDefinition.IsCompositorExisting(compositorName) Then
                        If isGrid Then
                            ' this is in-grid variable, so we need to find the respective label/field
                            ' for this, we simply go into Row
                            compositorName = compositorName & "Row"
                            cf.ClassParam = "RecordControl"
                            res = InsertCRCCustomization(parsedFile, code, compositorName)
                        Else
                            Dim compositor As ComponentDefinitions.ComponentAttributeGroup = componentDefinition.GetCompositor(compositorName)
                            If compositor.IsAttributePresent("Type") Then
                                Dim type As String = compositor.GetAttribute("Type")
                                If BaseClasses.Utils.StringUtils.InvariantUCase(type).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("Table")) Then
                                    cf.ClassParam = "TableControl"
                                    res = InsertCTCCustomization(parsedFile, code, compositorName)
                                ElseIf BaseClasses.Utils.StringUtils.InvariantUCase(type).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("Record")) Then
                                    cf.ClassParam = "RecordControl"
                                    res = InsertCRCCustomization(parsedFile, code, compositorName)
                                End If
                            End If
                        End If
                    Else
                        ' A variable without a known container is inserted as page code, the same
                        ' choice GetFilePathToSourceCodeToUpdate makes for its file.
                        cf.ClassParam = "Page"
                        res = InsertPageCustomization(parsedFile, cf)
                    End If
                End If
        End Select

        If res Then
            ' Refreshing after each success keeps the parser in step with the file text it just
            ' changed, since the next fragment in InsertCustomizationsIntoSafeCode uses the same
            ' parser.
            parsedFile.Refresh(False)
        End If

        Return res
    End Function

    ''' <summary>
    ''' Wraps code in a named region for the project language. Example for VB with code "x" and name
    ''' "Grp": CRLF, #Region "Grp", CRLF, x, CRLF, #End Region, CRLF. For any other language the
    ''' markers stay empty and only the quoted name line is added.
    ''' </summary>
    Private Function EncloseRegionString(ByVal code As String, ByVal regionName As String) As String

        Dim regionStart As String = ""
        Dim regionEnd As String = ""
        Select Case DesignerSettings.Current.CodeLanguage
            Case CodeLanguage.CSharp
                regionStart = "#region"
                regionEnd = "#endregion"
            Case CodeLanguage.VB
                regionStart = "#Region"
                regionEnd = "#End Region"
        End Select
        ' The trailing CRLF is what lets GetConstructorCode append "End Sub" or a closing brace
        ' directly after the wrapped code and still land on a new line.
        Return vbCrLf & regionStart & " """ & regionName & """" & vbCrLf & code & vbCrLf & regionEnd & vbCrLf

    End Function

    ''' <summary>
    ''' Inserts page code into the page's code-behind class, whose name comes from the component
    ''' definition's "Name" attribute through NamingPolicy. Only TypeParam "Sub" is handled; any
    ''' other type returns False, and InsertCustomizationsIntoSafeCode then stops.
    ''' </summary>
    Private Function InsertPageCustomization(ByVal parsedFile As CodeParser, ByVal customization As CodeFragment) As Boolean

        Dim filePath As String = parsedFile.FilePath 'For debugging
        Dim className As String = NamingPolicy.GetSafeCodeBehindClassName(CustomizationWizardDialog.Instance.ComponentDefinition.GetSelfAttribute("Name"))

        Dim inserted As Boolean = False
        Dim code As String = customization.UpdatedCode

        Select Case customization.TypeParam
            Case "Sub"
                ' The fragment text is parsed on its own, and only the first method found in it
                ' decides the strategy: if the page class already has a method of that name, that
                ' method's code from the fragment is appended inside the existing method;
                ' otherwise the whole fragment is appended at the class end.
                Dim obj As CodeParser = CodeManager.GetParsedString(code)
                Dim method As CodeParser.MethodInfo = Nothing
                If obj.FindClass("").Methods.Count > 0 Then
                    method = CType(obj.FindClass("").Methods.Item(0), CodeParser.MethodInfo)
                End If

                If Not IsNothing(method) AndAlso parsedFile.IsMethodDefined(className, method.Name) Then
                    inserted = CustomizationWizard.InsertCodeAtMethodEnd(parsedFile, className, method.Name, obj.GetMethodCode("", method.Name, True), True)
                Else
                    ' With True, InsertCodeAtClassEnd places code at the end of the "Section 1"
                    ' region and does not use className for locating.
                    inserted = CustomizationWizard.InsertCodeAtClassEnd(parsedFile, className, code, True)
                End If
        End Select

        Return inserted
    End Function

    ''' <summary>
    ''' True means safeClassPath is already the file to edit and is returned unchanged. False maps a
    ''' control file to its class file through GetTargetControlsPath.
    ''' </summary>
    Public Shared Function GetCodeBehindFilePath(ByVal safeClassPath As String, ByVal pageClassCustomization As Boolean) As String

        'Boolean variable PageClassCustomization, set to True.
        'PageClassCustomization is to tell this function that the safeClassPath it passed in is actually a page file path and not its code-behind file. This info is then used to get the code behind.
        'SafeClassPath is set to NOT ENDING with .cs/.vb (NOT PAGE FILE).
        'hence if called from here, SafeClassPath will be in the full extension

        'Boolean variable PageClassCustomization, set to False.
        'This tells the function that the safeClassPath it passed in is actually a db control file and hence needs to use its code-behind.
        'SafeClassPath will be ASCX in this case.
        Dim filePath As String = ""

        If pageClassCustomization Then
            filePath = safeClassPath
        Else
            filePath = DesignerContext.GetTargetControlsPath(safeClassPath)
        End If

        Return filePath

    End Function

    Private Function IsFramework20() As Boolean
        Return ApplicationFunctions.IsFrameWork20()
    End Function


    ''' <summary>
    ''' Adds code to a constructor: the class name comes from the page definition or from the chosen
    ''' table or record control substitution. If the class already has a constructor (the class name
    ''' in C#, "New" in VB) the code is appended to its end; otherwise a new constructor wrapping
    ''' the code is inserted at the class start.
    ''' </summary>
    Private Function InsertCSharpConstructorCustomization(ByVal parsedFile As CodeParser, ByVal customization As String, _
                                                            ByVal constructorType As CSharpConstructorType) As Boolean
        Dim inserted As Boolean

        Dim isPageClassCustomization As Boolean
        Dim className As String
        Dim methodName As String
        ' A Page constructor goes through the page-class path (True), which locates "Section 1"
        ' rather than the class by name.
        Select Case constructorType
            Case CSharpConstructorType.Page
                className = NamingPolicy.GetSafeCodeBehindClassName(CustomizationWizardDialog.Instance.ComponentDefinition.GetSelfAttribute("Name"))
                isPageClassCustomization = True
            Case CSharpConstructorType.TableControl
                className = Me.InferTableControlClassName()
                isPageClassCustomization = False
            Case CSharpConstructorType.RecordControl
                className = Me.InferRecordControlClassName()
                isPageClassCustomization = False
        End Select

        Dim filePath As String = parsedFile.FilePath 'For debugging
        Dim obj As CodeParser = CodeManager.GetParsedString(customization)

        ' For any language other than C# or VB methodName stays Nothing, so the
        ' existing-constructor check cannot match and a new constructor is built.
        Select Case DesignerSettings.Current.CodeLanguage
            Case CodeLanguage.CSharp
                methodName = className
            Case CodeLanguage.VB
                methodName = "New"
        End Select

        If parsedFile.IsMethodDefined(className, methodName) Then
            inserted = CustomizationWizard.InsertCodeAtMethodEnd(parsedFile, className, methodName, customization, isPageClassCustomization)
        Else
            inserted = CustomizationWizard.InsertCodeAtClassBeginning(parsedFile, className, GetConstructorCode(className, customization), isPageClassCustomization)
        End If

        Return inserted
    End Function

    ''' <summary>
    ''' Builds a parameterless constructor around the code. Example for C# with class
    ''' "OrdersTableControl": CRLF, public OrdersTableControl(), CRLF, { code }. The VB form is
    ''' CRLF, Public Sub New(), CRLF, code, End Sub, and it relies on the code ending in a line
    ''' break, which EncloseRegionString supplies. Any other language gives an empty string.
    ''' </summary>
    Private Function GetConstructorCode(ByVal className As String, ByVal customization As String) As String
        Dim code As New System.Text.StringBuilder
        Select Case DesignerSettings.Current.CodeLanguage
            Case CodeLanguage.CSharp
                code.Append(vbCrLf & PUBLIC_CONST & " " & className & OPEN_CLOSE_PAREN)
                code.Append(vbCrLf & OPEN_CURLY_BRACKET & customization & CLOSE_CURLY_BRACKET)
            Case CodeLanguage.VB
                code.Append(vbCrLf & "Public Sub New" & OPEN_CLOSE_PAREN)
                code.Append(vbCrLf & customization & "End Sub")
        End Select
        Return code.ToString()
    End Function

    ''' <summary>
    ''' Sign-in control code goes to SignIn_Control for the page class or SignInControl for the
    ''' control class; it is merged into an existing method of the same name as the fragment's first
    ''' method, or else appended at the class end. The flag also selects the page-class "Section 1"
    ''' path in the shared helpers.
    ''' </summary>
    Private Function InsertSignInControlCustomization(ByVal parsedFile As CodeParser, ByVal customization As String, ByVal isPageClassCustomization As Boolean) As Boolean

        Dim inserted As Boolean
        Dim className As String
        If isPageClassCustomization Then
            className = SIGN_IN_CONTROL_CLASS_NAME
        Else
            className = SIGN_IN_CONTROL_CONTROL_CLASS_NAME
        End If
        Dim filePath As String = parsedFile.FilePath 'For debugging
        Dim obj As CodeParser = CodeManager.GetParsedString(customization)
        Dim method As CodeParser.MethodInfo = Nothing
        inserted = False
        If obj.FindClass("").Methods.Count > 0 Then
            method = CType(obj.FindClass("").Methods.Item(0), CodeParser.MethodInfo)
        End If

        If Not IsNothing(method) AndAlso parsedFile.IsMethodDefined(className, method.Name) Then
            inserted = CustomizationWizard.InsertCodeAtMethodEnd(parsedFile, className, method.Name, obj.GetMethodCode("", method.Name, True), isPageClassCustomization)
        Else
            inserted = CustomizationWizard.InsertCodeAtClassEnd(parsedFile, className, customization, isPageClassCustomization)
        End If


        Return inserted

    End Function

    ''' <summary>
    ''' Constructor variant for the sign-in control: it appends to the existing constructor (class
    ''' name in C#, "New" in VB) or inserts a generated one at the class start, using the same class
    ''' choice as InsertSignInControlCustomization.
    ''' </summary>
    Private Function InsertSignInControlConstructorCustomization(ByVal parsedFile As CodeParser, ByVal customization As String, ByVal isPageClassCustomization As Boolean) As Boolean
        Dim inserted As Boolean
        Dim className As String
        If isPageClassCustomization Then
            className = SIGN_IN_CONTROL_CLASS_NAME
        Else
            className = SIGN_IN_CONTROL_CONTROL_CLASS_NAME
        End If

        Dim filePath As String = parsedFile.FilePath 'For debugging
        Dim obj As CodeParser = CodeManager.GetParsedString(customization)
        Dim methodName As String

        inserted = False
        Select Case DesignerSettings.Current.CodeLanguage
            Case CodeLanguage.CSharp
                methodName = className
            Case CodeLanguage.VB
                methodName = "New"
        End Select

        If parsedFile.IsMethodDefined(className, methodName) Then
            inserted = CustomizationWizard.InsertCodeAtMethodEnd(parsedFile, className, methodName, customization, isPageClassCustomization)
        Else
            inserted = CustomizationWizard.InsertCodeAtClassBeginning(parsedFile, className, GetConstructorCode(className, customization), isPageClassCustomization)
        End If

        Return inserted

    End Function

    ''' <summary>
    ''' Targets the fixed class BaseApplicationPage and calls the parser's own insertion methods
    ''' directly, so no "Section 1" lookup happens and no "not found" message is shown from here;
    ''' the parser's result is returned as is.
    ''' </summary>
    Private Function InsertBasePageCustomization(ByVal parsedFile As CodeParser, ByVal customization As String) As Boolean
        Dim inserted As Boolean

        Dim className As String
        className = "BaseApplicationPage"

        Dim filePath As String = parsedFile.FilePath 'For debugging
        Dim obj As CodeParser = CodeManager.GetParsedString(customization)
        Dim method As CodeParser.MethodInfo = Nothing

        inserted = False
        If obj.FindClass("").Methods.Count > 0 Then
            method = CType(obj.FindClass("").Methods.Item(0), CodeParser.MethodInfo)
        End If

        If Not IsNothing(method) AndAlso parsedFile.IsMethodDefined(className, method.Name) Then
            inserted = parsedFile.InsertCodeAtMethodEnd(className, method.Name, obj.GetMethodCode("", method.Name, True), True, False, True, True)
        Else
            inserted = parsedFile.InsertCodeAtClassEnd(className, customization, True, False, True, True)
        End If

        Return inserted
    End Function

    ''' <summary>
    ''' Builds the data-access-layer path for a SQL access class: data access folder, a backslash,
    ''' the class name, then ".cs" or ".vb". Example: folder "C:\App\Data", class "OrdersSqlTable",
    ''' C# → "C:\App\Data\OrdersSqlTable.cs". An empty class name returns "" at once, and another
    ''' language leaves no extension.
    ''' </summary>
    Private Function GetSQLDataAccessFile(ByVal className As String) As String
        If className = "" Then Return ""

        Dim dataAccessPath As String = ApplicationFunctions.GetDataAccessPath()
        Dim fileExtension As String = ""
        Select Case DesignerSettings.Current.CodeLanguage
            Case CodeLanguage.CSharp
                fileExtension = fileExtension & ".cs"
            Case CodeLanguage.VB
                fileExtension = fileExtension & ".vb"
        End Select
        Return dataAccessPath & "\" & className & fileExtension
    End Function

    ''' <summary>
    ''' Same shape as GetSQLDataAccessFile, but rooted at the business-layer path, which is where
    ''' the table access class files are looked for.
    ''' </summary>
    Private Function GetDataAccessFile(ByVal className As String) As String
        If className = "" Then Return ""

        Dim dataAccessPath As String = ApplicationFunctions.GetBussinessLayerPath()
        Dim fileExtension As String = ""
        Select Case DesignerSettings.Current.CodeLanguage
            Case CodeLanguage.CSharp
                fileExtension = fileExtension & ".cs"
            Case CodeLanguage.VB
                fileExtension = fileExtension & ".vb"
        End Select
        Return dataAccessPath & "\" & className & fileExtension
    End Function

    ''' <summary>
    ''' Table access class customization: it merges into an existing method named like the
    ''' fragment's first method, otherwise inserts the whole fragment at the beginning of the class;
    ''' the SQL and record-class variants append at the end instead.
    ''' </summary>
    Private Function InsertDACCustomization(ByVal parsedFile As CodeParser, ByVal customization As String) As Boolean
        Dim inserted As Boolean

        Dim className As String
        Dim tableName As String
        tableName = Me.InferTableNameFromVariables()
        className = NamingPolicy.GetTableAccessClassName(tableName)

        Dim filePath As String = parsedFile.FilePath 'For debugging
        Dim obj As CodeParser = CodeManager.GetParsedString(customization)
        Dim method As CodeParser.MethodInfo = Nothing

        inserted = False
        If obj.FindClass("").Methods.Count > 0 Then
            method = CType(obj.FindClass("").Methods.Item(0), CodeParser.MethodInfo)
        End If

        If Not IsNothing(method) AndAlso parsedFile.IsMethodDefined(className, method.Name) Then
            inserted = parsedFile.InsertCodeAtMethodEnd(className, method.Name, obj.GetMethodCode("", method.Name, True), True, False, True, True)
        Else
            inserted = parsedFile.InsertCodeAtClassBeginning(className, customization, True, False, True, True)
        End If

        Return inserted

    End Function

    ''' <summary>
    ''' SQL access class customization: the class name depends on both the chosen table and its
    ''' connection, returned ByRef from InferTableNameFromVariables; new code is appended at the
    ''' class end.
    ''' </summary>
    Private Function InsertSQLCustomization(ByVal parsedFile As CodeParser, ByVal customization As String) As Boolean
        Dim inserted As Boolean

        Dim className As String
        Dim tableName As String

        Dim dbConnection As BaseClasses.Configuration.DatabaseConnection
        tableName = Me.InferTableNameFromVariables(dbConnection)
        className = NamingPolicy.GetTableSqlAccessClassName(tableName, dbConnection, True)

        Dim filePath As String = parsedFile.FilePath 'For debugging
        Dim obj As CodeParser = CodeManager.GetParsedString(customization)
        Dim method As CodeParser.MethodInfo = Nothing

        inserted = False
        If obj.FindClass("").Methods.Count > 0 Then
            method = CType(obj.FindClass("").Methods.Item(0), CodeParser.MethodInfo)
        End If

        If Not IsNothing(method) AndAlso parsedFile.IsMethodDefined(className, method.Name) Then
            inserted = parsedFile.InsertCodeAtMethodEnd(className, method.Name, obj.GetMethodCode("", method.Name, True), True, False, True, True)
        Else
            inserted = parsedFile.InsertCodeAtClassEnd(className, customization, True, False, True, True)
        End If

        Return inserted

    End Function

    ''' <summary>
    ''' Record class files live under the business-layer path, built exactly like GetDataAccessFile:
    ''' empty class name gives "", otherwise folder, backslash, class name and the language
    ''' extension.
    ''' </summary>
    Private Function GetRecordClassFile(ByVal className As String) As String
        If className = "" Then Return ""

        Dim dataAccessPath As String = ApplicationFunctions.GetBussinessLayerPath()
        Dim fileExtension As String = ""
        Select Case DesignerSettings.Current.CodeLanguage
            Case CodeLanguage.CSharp
                fileExtension = fileExtension & ".cs"
            Case CodeLanguage.VB
                fileExtension = fileExtension & ".vb"
        End Select
        Return dataAccessPath & "\" & className & fileExtension
    End Function

    ''' <summary>
    ''' Record class customization: it goes through the shared helpers with False, which hand the
    ''' work to the parser's own methods when the file path lies in the data-access or
    ''' business-layer folder, and otherwise search "Section 1" classes.
    ''' </summary>
    Private Function InsertRecordClassCustomization(ByVal parsedFile As CodeParser, ByVal customization As String) As Boolean
        Dim inserted As Boolean

        Dim className As String
        Dim tableName As String
        tableName = Me.InferTableNameFromVariables()
        className = NamingPolicy.GetRecordClassName(tableName)

        Dim filePath As String = parsedFile.FilePath 'For debugging
        Dim obj As CodeParser = CodeManager.GetParsedString(customization)
        Dim method As CodeParser.MethodInfo = Nothing

        inserted = False
        If obj.FindClass("").Methods.Count > 0 Then
            method = CType(obj.FindClass("").Methods.Item(0), CodeParser.MethodInfo)
        End If

        If Not IsNothing(method) AndAlso parsedFile.IsMethodDefined(className, method.Name) Then
            inserted = CustomizationWizard.InsertCodeAtMethodEnd(parsedFile, className, method.Name, obj.GetMethodCode("", method.Name, True), False)
        Else
            inserted = CustomizationWizard.InsertCodeAtClassEnd(parsedFile, className, customization, False)
        End If

        Return inserted

    End Function

    ''' <summary>
    ''' Constructor for the record class of the chosen table: it appends to an existing constructor,
    ''' else inserts a generated one at the class start.
    ''' </summary>
    Private Function InsertCSharpRecordClassConstructorCustomization(ByVal parsedFile As CodeParser, ByVal customization As String) As Boolean
        Dim inserted As Boolean

        Dim className As String
        Dim tableName As String
        tableName = Me.InferTableNameFromVariables()
        className = NamingPolicy.GetRecordClassName(tableName)

        Dim filePath As String = parsedFile.FilePath 'For debugging
        Dim obj As CodeParser = CodeManager.GetParsedString(customization)
        Dim methodName As String

        Select Case DesignerSettings.Current.CodeLanguage
            Case CodeLanguage.CSharp
                methodName = className
            Case CodeLanguage.VB
                methodName = "New"
        End Select

        inserted = False
        If parsedFile.IsMethodDefined(className, methodName) Then
            inserted = CustomizationWizard.InsertCodeAtMethodEnd(parsedFile, className, methodName, customization, False)
        Else
            inserted = CustomizationWizard.InsertCodeAtClassBeginning(parsedFile, className, GetConstructorCode(className, customization), False)
        End If

        Return inserted

    End Function

    ''' <summary>
    ''' Record control code goes to recordClassName when SelectInsertCodeMethod resolved a row or
    ''' record container; otherwise the class comes from the RecordControlClass substitution, and a
    ''' missing one throws.
    ''' </summary>
    Private Function InsertCRCCustomization(ByVal parsedFile As CodeParser, ByVal customization As String, Optional ByVal recordClassName As String = "") As Boolean

        Dim filePath As String = parsedFile.FilePath 'For debugging

        Dim className As String

        If recordClassName <> "" Then
            className = recordClassName
        Else
            className = Me.InferRecordControlClassName()
        End If

        Dim obj As CodeParser = CodeManager.GetParsedString(customization)
        Dim method As CodeParser.MethodInfo = Nothing

        Dim inserted As Boolean = False
        If obj.FindClass("").Methods.Count > 0 Then
            method = CType(obj.FindClass("").Methods.Item(0), CodeParser.MethodInfo)
        End If

        If Not IsNothing(method) AndAlso parsedFile.IsMethodDefined(className, method.Name) Then
            inserted = CustomizationWizard.InsertCodeAtMethodEnd(parsedFile, className, method.Name, obj.GetMethodCode("", method.Name, True), False)
        Else
            inserted = CustomizationWizard.InsertCodeAtClassEnd(parsedFile, className, customization, False)
        End If

        Return inserted
    End Function

    ''' <summary>
    ''' Table control counterpart of InsertCRCCustomization: an explicit tableClassName wins,
    ''' otherwise the TableControlClass substitution is used and a missing one throws.
    ''' </summary>
    Private Function InsertCTCCustomization(ByVal parsedFile As CodeParser, ByVal customization As String, Optional ByVal tableClassName As String = "") As Boolean

        Dim filePath As String = parsedFile.FilePath 'For debugging
        Dim className As String
        If tableClassName <> "" Then
            className = tableClassName
        Else
            className = Me.InferTableControlClassName()
        End If

        Dim obj As CodeParser = CodeManager.GetParsedString(customization)
        Dim method As CodeParser.MethodInfo = Nothing

        Dim inserted As Boolean = False
        If obj.FindClass("").Methods.Count > 0 Then
            method = CType(obj.FindClass("").Methods.Item(0), CodeParser.MethodInfo)
        End If

        If Not IsNothing(method) AndAlso parsedFile.IsMethodDefined(className, method.Name) Then
            inserted = CustomizationWizard.InsertCodeAtMethodEnd(parsedFile, className, method.Name, obj.GetMethodCode("", method.Name, True), False)
        Else
            inserted = CustomizationWizard.InsertCodeAtClassEnd(parsedFile, className, customization, False)
        End If

        Return inserted
    End Function

    ''' <summary>
    ''' Inserts code at the start of a method body and returns the parser's result. The page path
    ''' searches methods inside the "Section 1" region and ignores className. The control path finds
    ''' the class among "Section 1" classes and then the method. Files under the data-access or
    ''' business-layer folders use the parser's own method lookup. Names compare case-insensitively;
    ''' the first match wins; no match shows a message and returns False.
    ''' </summary>
    Public Shared Function InsertCodeAtMethodBegining(ByVal parser As CodeParser, ByVal className As String, ByVal methodName As String, ByVal code As String, _
                                                   ByVal isPageClassCustomization As Boolean) As Boolean
        Dim insertionPosition As Integer = 0
        If isPageClassCustomization Then
            Dim methodName2 As String = ""
            Dim sectionMethods As SortedList = parser.GetSectionMethods("Section 1", False, True)
            For Each methodName2 In sectionMethods.Keys
                Dim method As CodeParser.MethodInfo = CType(sectionMethods.Item(methodName2), CodeParser.MethodInfo)
                If BaseClasses.Utils.StringUtils.InvariantUCase(method.Name).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(methodName)) Then
                    ' The inner block's start position puts the code just inside the method body,
                    ' ahead of its existing statements.
                    insertionPosition = method.innerBlock.StartPosition
                    Return parser.InsertCodeAtCursor(insertionPosition, code, True, False, True, True)
                End If
            Next

        Else
            If Not isBusinessOrDAcustomization(parser.FilePath) Then


                Dim className2 As String = ""
                Dim sectionClasses As SortedList = parser.GetSectionClasses("Section 1", False, True)
                For Each className2 In sectionClasses.Keys
                    Dim classInfo As CodeParser.ClassInfo = CType(sectionClasses.Item(className2), CodeParser.ClassInfo)

                    If BaseClasses.Utils.StringUtils.InvariantUCase(classInfo.Name).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(className)) Then
                        Dim method As CodeParser.MethodInfo
                        For Each method In classInfo.Methods
                            If BaseClasses.Utils.StringUtils.InvariantUCase(method.Name).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(methodName)) Then
                                insertionPosition = method.innerBlock.StartPosition
                                Return parser.InsertCodeAtCursor(insertionPosition, code, True, False, True, True)
                            End If
                        Next
                    End If
                Next

            Else
                ' The parser's result is returned directly, so the "not found" message below is
                ' never shown on this path.
                Return parser.InsertCodeAtMethodBeginning(className, methodName, code, True, False, True, True)
            End If
        End If
        MessageBox.Show(methodName & " method is not found in section 1 region in " & parser.FilePath, "Unable to Insert", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return False
    End Function


    ''' <summary>
    ''' Same three-way search as InsertCodeAtMethodBegining, but it inserts at the inner block's end
    ''' position so the code runs after the method's existing statements. supressErrorReporting only
    ''' hides the "not found" message; the result is still False.
    ''' </summary>
    Public Shared Function InsertCodeAtMethodEnd(ByVal parser As CodeParser, ByVal className As String, ByVal methodName As String, ByVal code As String, _
                                                  ByVal isPageClassCustomization As Boolean, Optional ByVal supressErrorReporting As Boolean = False) As Boolean
        Dim insertionPosition As Integer = 0
        If isPageClassCustomization Then
            Dim methodName2 As String = ""
            Dim sectionMethods As SortedList = parser.GetSectionMethods("Section 1", False, True)

            For Each methodName2 In sectionMethods.Keys
                Dim method As CodeParser.MethodInfo = CType(sectionMethods.Item(methodName2), CodeParser.MethodInfo)
                If BaseClasses.Utils.StringUtils.InvariantUCase(method.Name).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(methodName)) Then
                    insertionPosition = method.innerBlock.EndPosition
                    Return parser.InsertCodeAtCursor(insertionPosition, code, True, False, True, True)
                End If
            Next
        Else
            If Not isBusinessOrDAcustomization(parser.FilePath) Then


                Dim classNamee As String = ""
                Dim sectionClasses As SortedList = parser.GetSectionClasses("Section 1", False, True)
                For Each classNamee In sectionClasses.Keys
                    Dim classInfo As CodeParser.ClassInfo = CType(sectionClasses.Item(classNamee), CodeParser.ClassInfo)
                    If BaseClasses.Utils.StringUtils.InvariantUCase(classInfo.Name).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(className)) Then
                        Dim method As CodeParser.MethodInfo
                        For Each method In classInfo.Methods
                            If BaseClasses.Utils.StringUtils.InvariantUCase(method.Name).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(methodName)) Then
                                insertionPosition = method.innerBlock.EndPosition
                                Return parser.InsertCodeAtCursor(insertionPosition, code, True, False, True, True)
                            End If
                        Next
                    End If
                Next

            Else

                ' On the data-access and business-layer path a failed insertion returns the
                ' parser's False without the message, even when supressErrorReporting is False.
                Return parser.InsertCodeAtMethodEnd(className, methodName, code, True, False, True, True)
            End If

        End If
        If Not supressErrorReporting Then
            MessageBox.Show(methodName & " method is not found in section 1 region in " & parser.FilePath, "Unable to Insert", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Inserts code at the start of a class. For page classes it uses the first region whose name
    ''' begins with "Section 1", compared case-sensitively, and inserts at the start of that
    ''' region's body, so className is not used there. Control classes are located by name among
    ''' "Section 1" classes; data-access and business-layer files use the parser's own class lookup.
    ''' </summary>
    Public Shared Function InsertCodeAtClassBeginning(ByVal parser As CodeParser, ByVal className As String, ByVal code As String, ByVal isPageClassCustomization As Boolean) As Boolean
        Dim insertionPosition As Integer = 0
        If isPageClassCustomization Then
            Dim region As CodeParser.RegionInfo
            For Each region In parser.Regions()
                If region.Name.StartsWith("Section 1") Then
                    insertionPosition = region.innerBlock.StartPosition
                    Return parser.InsertCodeAtCursor(insertionPosition, code, True, False, True, True)
                End If
            Next
        Else
            If Not isBusinessOrDAcustomization(parser.FilePath) Then

                Dim classNamee As String = ""
                Dim sectionClasses As SortedList = parser.GetSectionClasses("Section 1", False, True)
                For Each classNamee In sectionClasses.Keys
                    Dim classInfo As CodeParser.ClassInfo = CType(sectionClasses.Item(classNamee), CodeParser.ClassInfo)
                    If BaseClasses.Utils.StringUtils.InvariantUCase(classInfo.Name).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(className)) Then
                        insertionPosition = classInfo.innerBlock.StartPosition
                        Return parser.InsertCodeAtCursor(insertionPosition, code, True, False, True, True)
                    End If
                Next
            Else
                Return parser.InsertCodeAtClassBeginning(className, code, True, False, True, True)
            End If
        End If
        MessageBox.Show(className & " class is not found in Section 1 region in " & parser.FilePath, "Unable to Insert", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return False
    End Function

    ''' <summary>
    ''' Treats a file as business or data-access code when its path contains the data access folder
    ''' path or the business-layer folder path, compared case-insensitively as substrings. Example:
    ''' data access path "C:\App\Data" and file "c:\app\data\Orders.vb" gives True.
    ''' </summary>
    Private Shared Function isBusinessOrDAcustomization(ByVal parserFilePath As String) As Boolean
        Dim isTabled As Boolean
        Dim dataAccessPath As String = ""
        Dim BLPath As String = ""
        dataAccessPath = ApplicationFunctions.GetDataAccessPath()
        BLPath = ApplicationFunctions.GetBussinessLayerPath()
        isTabled = False
        If BaseClasses.Utils.StringUtils.InvariantUCase(parserFilePath).IndexOf(BaseClasses.Utils.StringUtils.InvariantUCase(dataAccessPath)) >= 0 _
        OrElse BaseClasses.Utils.StringUtils.InvariantUCase(parserFilePath).IndexOf(BaseClasses.Utils.StringUtils.InvariantUCase(BLPath)) >= 0 Then
            isTabled = True
        End If

        Return isTabled

    End Function

    ''' <summary>
    ''' Class-end counterpart of InsertCodeAtClassBeginning: page code goes to the end of the first
    ''' "Section 1" region body, control code to the end of the named class found in "Section 1",
    ''' and business or data-access code through the parser's InsertCodeAtClassEnd.
    ''' </summary>
    Public Shared Function InsertCodeAtClassEnd(ByVal parser As CodeParser, ByVal className As String, ByVal code As String, ByVal isPageClassCustomization As Boolean) As Boolean
        Dim insertionPosition As Integer = 0
        If isPageClassCustomization Then
            Dim region As CodeParser.RegionInfo
            For Each region In parser.Regions()
                If region.Name.StartsWith("Section 1") Then
                    insertionPosition = region.innerBlock.EndPosition
                    Return parser.InsertCodeAtCursor(insertionPosition, code, True, False, True, True)
                End If
            Next
        Else
            If Not isBusinessOrDAcustomization(parser.FilePath) Then


                Dim classNamee As String = ""
                Dim sectionClasses As SortedList = parser.GetSectionClasses("Section 1", False, True)
                For Each classNamee In sectionClasses.Keys
                    Dim classInfo As CodeParser.ClassInfo = CType(sectionClasses.Item(classNamee), CodeParser.ClassInfo)
                    If BaseClasses.Utils.StringUtils.InvariantUCase(classInfo.Name).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(className)) Then
                        insertionPosition = classInfo.innerBlock.EndPosition
                        Return parser.InsertCodeAtCursor(insertionPosition, code, True, False, True, True)
                    End If
                Next
            Else
                Return parser.InsertCodeAtClassEnd(className, code, True, False, True, True)
            End If
        End If
        MessageBox.Show(className & " class is not found in Section 1 region in " & parser.FilePath, "Unable to Insert", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return False
    End Function

    ''' <summary>
    ''' Do the Variable Substitution in the entire code
    ''' </summary>
    ''' <param name="substitutions">Hastable contains substitution variable name and the substitution value</param>
    ''' <remarks></remarks>
    Public Shared Sub PerformVariableSubstitutions(ByVal substitutions As Hashtable, Optional ByRef primarySubstitutionVarName As String = Nothing)

        ' Each fragment is rebuilt from its original ContentParam, so running substitutions again
        ' recomputes UpdatedCode from the template instead of from earlier results.
        Dim substitutionKeyArray As New ArrayList
        Dim key As String
        Dim substitutionKey As String
        Dim variableName As String
        Dim subsituteInfo As SubstitutionVariableInformation
        Dim ReplaceText As String
        Dim newCode As String
        Dim codeFragment As CodeFragment

        Dim tableclassName As String = ""
        Dim tableNameForAccessClassName As String
        Dim tableNameForCustomRecordClassName As String
        Dim tableAccessInfoObj As New TableAccessInfo

        Dim tableName As String
        ' The cache of table definitions is local to one call, so several field variables of the
        ' same table load that table's definition only once per run.
        Dim cachedTableDefinitions As Hashtable = New Hashtable
        Dim tableDefinition As BaseClasses.Data.TableDefinition

        For Each codeFragment In CustomizationWizardDialog.Instance.Customization.Customizations
            newCode = codeFragment.ContentParam
            'Now have to find out the primary variables and find their values
            If StringUtils.InvariantUCase(codeFragment.ClassParam).StartsWith( _
                StringUtils.InvariantUCase(Primary_SubstitutionStartsWith)) Then
                ' ClassParam == the key to the primaryReplacementTextHash returned from GetSafeCodeBehindClassContents
                variableName = ""
                ' A ClassParam such as "P_Grid1" (the prefix matches in any letter case) gives the
                ' variable "Grid1"; if it is bound, its value becomes the ByRef primary name. When
                ' several fragments carry the prefix, the last one that matches wins.
                variableName = codeFragment.ClassParam.Remove(0, StringUtils.InvariantUCase(Primary_SubstitutionStartsWith).Length)
                If substitutions.ContainsKey(variableName) AndAlso Not IsNothing(substitutions(variableName)) Then
                    primarySubstitutionVarName = CStr(CType(substitutions.Item(variableName), SubstitutionVariableInformation).SubstitutionValue)
                End If
            End If

            If Not substitutions Is Nothing Then
                For Each key In substitutions.Keys
                    ' Placeholders have the form ${name}; each bound key is replaced in every
                    ' fragment.
                    substitutionKey = "${" & key & "}"
                    subsituteInfo = CType(substitutions.Item(key), SubstitutionVariableInformation)
                    ' A binding whose value is Nothing leaves its placeholder untouched in the
                    ' code.
                    If Not IsNothing(subsituteInfo.SubstitutionValue) Then
                        ' For a TableName variable the plain ${key} becomes the table access class
                        ' name. The nested forms ${${key}ClassName} and ${${key}RecordClassName}
                        ' are replaced first: they contain ${key} themselves, so replacing ${key}
                        ' first would break them. Example for key "T1": "${${T1}ClassName}" is
                        ' replaced before "${T1}".
                        If Not IsNothing(subsituteInfo) AndAlso subsituteInfo.SubstitutionType = "TableName" Then
                            tableName = subsituteInfo.SubstitutionValue
                            tableclassName = NamingPolicy.GetTableAccessClassName(subsituteInfo.SubstitutionValue, subsituteInfo.Connection, True)
                            ReplaceText = tableclassName

                            tableNameForAccessClassName = "${" & "${" & key & "}" & "ClassName" & "}"
                            tableNameForCustomRecordClassName = "${" & "${" & key & "}" & "RecordClassName" & "}"

                            If StringUtils.InvariantUCase(newCode).IndexOf(StringUtils.InvariantUCase(tableNameForAccessClassName)) >= 0 Then
                                newCode = newCode.Replace(tableNameForAccessClassName, tableAccessInfoObj.GetTableAccessClassName(tableName, subsituteInfo.Connection))
                            End If

                            If StringUtils.InvariantUCase(newCode).IndexOf(StringUtils.InvariantUCase(tableNameForCustomRecordClassName)) >= 0 Then
                                newCode = newCode.Replace(tableNameForCustomRecordClassName, tableAccessInfoObj.GetRecordClassName(tableName))
                            End If
                        ElseIf subsituteInfo.SubstitutionType = "FieldName" Then
                            tableDefinition = Nothing
                            If cachedTableDefinitions.ContainsKey(subsituteInfo.TableName) Then
                                tableDefinition = cachedTableDefinitions(subsituteInfo.TableName)
                            Else
                                tableDefinition = GetTableDefinition(subsituteInfo.TableName)
                                cachedTableDefinitions.Add(subsituteInfo.TableName, tableDefinition)
                            End If
                            ReplaceText = DesignerContext.GetColumnFormatForTable(tableDefinition, subsituteInfo.SubstitutionValue)

                            'Note - variables can be a "TABLE" or a "FIELD"
                        ElseIf StringUtils.InvariantUCase(key).IndexOf(StringUtils.InvariantUCase("TABLE")) >= 0 Then
                            ReplaceText = BaseClasses.Data.TableDefinition.GetVbName(subsituteInfo.SubstitutionValue)
                        ElseIf StringUtils.InvariantUCase(key).IndexOf(StringUtils.InvariantUCase("FIELD")) >= 0 Then
                            ReplaceText = BaseClasses.Data.BaseColumn.GetVbName(subsituteInfo.SubstitutionValue)
                        Else
                            ' Any remaining variable is inserted literally as the user's value.
                            ReplaceText = subsituteInfo.SubstitutionValue
                        End If
                        newCode = newCode.Replace(substitutionKey, ReplaceText)
                    End If
                Next
            End If


            ' UpdatedCode is what EncloseRegionString and the inserters read next.
            codeFragment.UpdatedCode = newCode
        Next

    End Sub

    ''' <summary>
    ''' Find the table name selected by the user In the wizard
    ''' </summary>
    ''' <returns>Selected table name</returns>
    ''' <remarks></remarks>
    Public Function InferTableNameFromVariables(Optional ByRef connection As BaseClasses.Configuration.DatabaseConnection = Nothing) As String
        Dim customizationSubstitution As CodeSubstitution
        ' Returns the value of the first substitution whose TypeParam is "TableName" in any letter
        ' case and whose binding exists, and sets the ByRef connection from that binding. With no
        ' match it returns "" and leaves connection unchanged.
        For Each customizationSubstitution In CustomizationWizardDialog.Instance.Customization.Substitutions
            If StringUtils.InvariantLCase(customizationSubstitution.TypeParam) = StringUtils.InvariantLCase("TableName") Then
                Dim substitutionVariable As SubstitutionVariableInformation
                substitutionVariable = CType(_parameterSubsitutionStep.SubstitutionBindings(customizationSubstitution.NameParam), SubstitutionVariableInformation)

                If Not IsNothing(substitutionVariable) Then
                    connection = substitutionVariable.Connection
                    Return CType(substitutionVariable.SubstitutionValue, String)
                End If
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Find out the Value of the substitution variable selected by the user 
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks>This method will be called only for the record controls</remarks>
    Public Function InferRecordControlClassName() As String
        Dim customizationSubstitution As CodeSubstitution
        ' Uses the first substitution typed "RecordControlClass" (case-insensitive) and returns
        ' its bound value; without such a substitution it throws, and OnFinishClicked shows the
        ' message.
        For Each customizationSubstitution In CustomizationWizardDialog.Instance.Customization.Substitutions
            If StringUtils.InvariantLCase(customizationSubstitution.TypeParam) = StringUtils.InvariantLCase("RecordControlClass") Then
                Dim substitutionVariable As SubstitutionVariableInformation
                substitutionVariable = CType(_parameterSubsitutionStep.SubstitutionBindings(customizationSubstitution.NameParam), SubstitutionVariableInformation)
                Return CType(substitutionVariable.SubstitutionValue, String)
            End If
        Next

        Throw New Exception("Substitution for RecordControlClass is missing")

    End Function

    ''' <summary>
    ''' Find out the Value of the substitution variable selected by the user 
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks>This method will be called only for the table controls</remarks>
    Public Function InferTableControlClassName() As String
        Dim customizationSubstitution As CodeSubstitution
        ' Same lookup for "TableControlClass"; a missing substitution throws, which aborts the
        ' insertion with a warning from OnFinishClicked.
        For Each customizationSubstitution In CustomizationWizardDialog.Instance.Customization.Substitutions
            If StringUtils.InvariantLCase(customizationSubstitution.TypeParam) = StringUtils.InvariantLCase("TableControlClass") Then
                Dim substitutionVariable As SubstitutionVariableInformation
                substitutionVariable = CType(_parameterSubsitutionStep.SubstitutionBindings(customizationSubstitution.NameParam), SubstitutionVariableInformation)
                Return CType(substitutionVariable.SubstitutionValue, String)
            End If
        Next
        Throw New Exception("Substitution for TableControlClass is missing")
    End Function


    ''' <summary>
    ''' Used when the customization was started before its table was linked. SafeClassPath then
    ''' holds the NOT_YET_LINKED marker and is replaced by the path stored on the generated file's
    ''' tree node. The file name depends on whether the type is DataAccessClass or SQLAccessClass;
    ''' for any other type sourceFileText stays Nothing. If no node is found, SafeClassPath becomes
    ''' "".
    ''' </summary>
    Public Sub SetSourceFilePathAfterLinking()
        'Set the correct filepath for table definition or sql access layer class
        Dim sourceFileText As String
        If CustomizationWizardDialog.Instance.SafeClassPath = NOT_YET_LINKED Then
            If CustomizationWizardDialog.Instance.Customization.CustomizationType = "DataAccessClass" Then
                sourceFileText = NamingPolicy.GetTableAccessClassFileName(CustomizationWizardDialog.Instance.TableName, DesignerSettings.Current.CodeLanguage)
            ElseIf CustomizationWizardDialog.Instance.Customization.CustomizationType = "SQLAccessClass" Then
                sourceFileText = NamingPolicy.GetTableSqlAccessClassFileName(CustomizationWizardDialog.Instance.TableName, DesignerSettings.Current.CodeLanguage)
            End If
            ' Both file kinds are searched under the data-access node of the tree.
            CustomizationWizardDialog.Instance.SafeClassPath = FindPagePropertiesSourcePageText(DAL_NODE_TEXT, sourceFileText)
        End If
    End Sub

    Public Shared Function GetTableDefinition(ByVal tableName As String) As BaseClasses.Data.TableDefinition
        ' Table definitions come from the cached loader registered under the key "primary".
        Dim loader As GalvaVik.Designer.TableDefinitionLoader = CacheUtils.GetTableDefinitionLoader("primary")
        Return loader.GetTableDefinition(tableName)
    End Function

    ''' <summary>
    ''' Finds a file node below the given tree path and returns its Tag as a path string, or "" when
    ''' either node is missing. As a side effect it stores the found node as the dialog's
    ''' TreeNodeToSelect.
    ''' </summary>
    Public Shared Function FindPagePropertiesSourcePageText(ByVal treeNodeText As String, ByVal subNodeText As String) As String
        Dim dalNode As TypedTreeNode
        Dim subNode As TypedTreeNode
        Dim sourceFileText As String

        dalNode = MainForm.Instance.objTreeView.FindNodeByNodePath(treeNodeText)
        ' An application whose explorer tree has no such node has no such file either.
        subNode = If(dalNode Is Nothing, Nothing, CType((dalNode.FindNodeByKey(subNodeText, True)), TypedTreeNode))
        If Not subNode Is Nothing Then
            CustomizationWizardDialog.Instance.TreeNodeToSelect = subNode
            sourceFileText = subNode.Tag.ToString()
            Return sourceFileText
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' Warning shown when a sentinel cannot be found in the text being searched.
    ''' </summary>
    Private Sub ShowSentinelNotFoundError(ByVal sentinelText As String)
        MessageBox.Show("Unable to find insertion point sentinel text:" & vbCrLf & sentinelText, "Customization Not Inserted", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    ''' <summary>
    ''' Selects the dialog's TreeNodeToSelect in the main tree, then returns the source editor
    ''' control only if the source tab's first child is a PagePropertiesSourcePage; otherwise it
    ''' returns Nothing.
    ''' </summary>
    Private Function FindSyntaxBox(ByVal treeNodeText As String, ByVal className As String) As Compona.Windows.Forms.SyntaxBoxControl

        Dim selectedItem As TypedTreeNode
        selectedItem = CustomizationWizardDialog.Instance.TreeNodeToSelect
        MainForm.Instance.objTreeView.SelectedNode = selectedItem
        Dim sourceCodePage As PagePropertiesSourcePage
        If MainForm.Instance.objPagePropertiesTabControl.tabpageSource.Controls.Count > 0 AndAlso TypeOf MainForm.Instance.objPagePropertiesTabControl.tabpageSource.Controls(0) Is PagePropertiesSourcePage Then
            sourceCodePage = CType(MainForm.Instance.objPagePropertiesTabControl.tabpageSource.Controls(0), PagePropertiesSourcePage)
        Else
            sourceCodePage = Nothing
        End If

        If Not sourceCodePage Is Nothing Then
            Return sourceCodePage.tbxSourceCode
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the index of sentinel at or after startPos, or -1 after showing the sentinel
    ''' warning, so callers only need to test for -1.
    ''' </summary>
    Private Function FindSentinelPostionInText(ByVal fileContents As String, ByVal sentinel As String, ByVal startPos As Integer) As Integer

        Dim pos As Integer = fileContents.IndexOf(sentinel, startPos)
        If pos = -1 Then
            ShowSentinelNotFoundError(sentinel)
            Return -1
        Else
            Return pos
        End If

    End Function

    ''' <summary>
    ''' Called on Cancel and on a successful Finish, so the main form keeps the wizard's last size
    ''' and position for its next opening.
    ''' </summary>
    Private Sub SaveSizeAndLocation()
        MainForm.Instance.CustomizationWizardSize = CustomizationWizardDialog.Instance.Size
        MainForm.Instance.CustomizationWizardLocation = CustomizationWizardDialog.Instance.Location
    End Sub

    ''' <summary>
    ''' Opens help for the current step, using the step's name in upper case as the topic key.
    ''' </summary>
    Private Sub help_Click(ByVal sender As Object, ByVal e As EventArgs) Handles helpButton.Click
        HelpLauncher.ShowHelpTopic(CurrentStep, StringUtils.InvariantUCase(CurrentStep.Name))
    End Sub

    ''' <summary>
    ''' The video button opens the video list for the code customization topic.
    ''' </summary>
    Protected Overrides Sub OnVideoClicked(ByVal e As System.EventArgs)
        HelpLauncher.OpenVideos("Video:CodeCustomization")
    End Sub
End Class
End Namespace
