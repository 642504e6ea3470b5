' This wizard step scans and then migrates code customizations for the application named in
' session state, and shows the result in a syntax-highlighted viewer. When the step is first
' shown, it runs a scan pass (doMigrate False) through a modal status dialog and then loads
' MigrationCustomCode.txt from the application folder. Validating the step runs the real migration
' once and cancels the step on failure so the migration can be retried. The backup file list is
' collected on the first pass and reused by later passes, and two flags keep the scan and the
' migration from repeating.
Imports System.IO
Imports System.Management
Imports TSWizards
Imports Compona.SourceCode
Imports Compona.Windows.Forms

Namespace DesignerUI
Partial Public Class MWCodeCustomizationStep

    Private _appPath As String
    Private _appName As String
    ''' <summary>
    ''' Built only when still Nothing, inside MigrateCodeCustomizations. It is then kept for the
    ''' life of the step, so the scan pass and the migration pass work over the same list.
    ''' </summary>
    Private _fileList As ArrayList = Nothing
    Private _syntaxBoxControl As Compona.Windows.Forms.SyntaxBoxControl
    Protected Property SyntaxBoxControl() As Compona.Windows.Forms.SyntaxBoxControl
        Get
            Return Me._syntaxBoxControl
        End Get
        Set(ByVal Value As Compona.Windows.Forms.SyntaxBoxControl)
            Me._syntaxBoxControl = Value
        End Set
    End Property
    ''' <summary>
    ''' Cleared after the first OnShowStep, so showing the step again reloads the text file without
    ''' rescanning.
    ''' </summary>
    Private _ShouldScanCodeCustomizations As Boolean = True
    Private _ShouldMigrateCodeCustomizations As Boolean = True

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        SetUpSyntaxBox()
    End Sub

    ''' <summary>
    ''' rootInfo is ByRef and receives the language folder. On an unsupported language the method
    ''' logs the problem and returns, leaving rootInfo and the syntax file unchanged. For CSharp,
    ''' the folder is the customizations path plus "\cs", and the syntax file is CSharp.syn under
    ''' the designer's bin folder.
    ''' </summary>
    Protected Sub SetSyntaxFile(ByRef rootInfo As DirectoryInfo, ByVal sDoc As SyntaxDocument)
        Dim syntaxFileNamePart As String
        Dim codeLanguageFolder As String = GalvaVik.Designer.DesignerUtilities.GetCodeCustomizationsPath("", "")
        Dim codeLanguageSubFolder As String = ""

        Select Case GalvaVik.Designer.DesignerSettings.Current.CodeLanguage
            Case CodeLanguage.CSharp
                codeLanguageSubFolder = "\cs"
                syntaxFileNamePart = "CSharp"
            Case CodeLanguage.VB
                codeLanguageSubFolder = "\vb"
                syntaxFileNamePart = "VB.NET"
            Case Else
                GalvaVik.Designer.DesignerUtilities.WriteEventLog("Invalid code language setting: " & GalvaVik.Designer.DesignerSettings.Current.CodeLanguage, "Code language is not VB or CSharp", "CustomizationSelectionStep.PopulateCustomizationTree()", Nothing, EventLogEntryType.Error)
                Return
        End Select

        rootInfo = New DirectoryInfo(codeLanguageFolder & codeLanguageSubFolder)
        sDoc.SyntaxFile = GalvaVik.Designer.CommonUtils.GetDesignerPath("bin", syntaxFileNamePart + ".syn")
    End Sub

    Private Sub SetUpSyntaxBox()
        SyntaxBoxControl = SyntaxBoxControl1
        EnableSyntaxBoxFind()
    End Sub

    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        _appPath = CStr(GalvaVik.Designer.SessionState.Item("AppDirectory"))
        _appName = CStr(GalvaVik.Designer.SessionState.Item("AppShortName"))

        If _ShouldScanCodeCustomizations Then
            Me.MigrateCodeCustomizations(False)
        End If

        _ShouldScanCodeCustomizations = False

        'fillin the syntax box from file
        Dim rdr As StreamReader
        Dim fi As DirectoryInfo
        ' The call is made so the document's syntax file matches the configured language before
        ' the text is loaded.
        SetSyntaxFile(fi, Me.SyntaxDocument1)
        ' The file is read as UTF-8; if it does not exist, the StreamReader constructor throws and
        ' the rest of this method does not run.
        rdr = New StreamReader(_appPath & "\MigrationCustomCode.txt", System.Text.Encoding.UTF8)
        Me.SyntaxDocument1.Text = rdr.ReadToEnd()
        ' Whitespace-only content counts as empty, so the user sees a success message instead of a
        ' blank viewer.
        If Me.SyntaxDocument1.Text.Trim() = "" Then
            Me.SyntaxDocument1.Text = "All code customizations have been successfuly migrated." & vbCrLf & _
            "Press Next to go to the Finish step."
        End If
        Me.SyntaxBoxControl1.ScrollIntoView(0)
        rdr.Close()

        ' ValidateStep checks this flag to detect validation without a prior show, and in that
        ' case calls OnShowStep first.
        IsInitialized = True
        MyBase.OnShowStep(e)
    End Sub

    Protected Sub EnableSyntaxBoxFind()
        ' Any existing binding for F with these modifiers is removed first, so the added action,
        ' which opens the find dialog, is the only one for that key.
        SyntaxBoxControl.KeyboardActions.Remove(Keys.F, False, True, False)
        SyntaxBoxControl.KeyboardActions.Add( _
            New Compona.Windows.Forms.SyntaxBox.KeyboardAction(Keys.F, False, True, False, True, _
            New Compona.Windows.Forms.SyntaxBox.ActionDelegate(AddressOf ShowFind)))
    End Sub

    Private Sub ShowFind()
        SyntaxBoxControl.ShowFind()
    End Sub

    Private Sub MWCodeCustomizationStep_ValidateStep(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.ValidateStep
        If IsInitialized = False Then
            ' This sets the session paths and runs the scan before migration needs them.
            OnShowStep(Nothing)
        End If

        If _ShouldMigrateCodeCustomizations = False Then
            Return
        End If

        ' The flag is cleared before migrating, so a successful migration runs at most once per
        ' step. A failed run sets it again so the migration can be retried.
        _ShouldMigrateCodeCustomizations = False

        Try
            ' The Finally block restores the cursor on both the success path and the failure path.
            Wizard.Cursor = Cursors.WaitCursor
            MigrateCodeCustomizations(True)
        Catch ex As Exception
            GalvaVik.Designer.DesignerUtilities2.ShowMessage(Wizard, "Code Customization Migration Failed", _
            "Failed to migrate code customizations for the application." & vbCrLf & vbCrLf & "Exception: " & ex.Message & _
            vbCrLf & vbCrLf & "Please fix the errors and retry migrating code customizations.")
            _ShouldMigrateCodeCustomizations = True
            ' Cancelling keeps the wizard on this step after the error message.
            e.Cancel = True
            Return
        Finally
            Wizard.Cursor = Cursors.Default
        End Try


        ' These lines are reached only after a successful migration.
        Me.pCompletedCheck.Visible = True
        Me.lblCompleted.Visible = True
        StepDescription = "Press Next to continue."
    End Sub

    Private Sub MigrateCodeCustomizations(ByVal doMigrate As Boolean)
        ' Backup files and data access backups under the application folder are gathered into one
        ' list on the first call only.
        If IsNothing(_fileList) Then
            _fileList = New ArrayList(100)
            GalvaVik.Designer.ProjectUpgrader.CollectBackFiles(_appPath, _fileList)
            GalvaVik.Designer.ProjectUpgrader.CollectDataAccessBackups(_appPath, _fileList)
        End If

        Dim baseThread As New GalvaVik.Designer.MigrateCodeCustomizationsThread(_appPath, _fileList, doMigrate)

        Dim statusTitle As String

        If (doMigrate = True) Then
            statusTitle = "Migrate Code Customizations"
        Else
            statusTitle = "Scan Code Customizations"
        End If

        ' The file count sizes the dialog's progress. ShowDialog is modal, so this method returns
        ' only after the dialog closes.
        Dim msd As New StatusDialog(statusTitle, _fileList.Count, 1, 1, baseThread)
        msd.ShowDialog(Main.MainForm.Instance)
    End Sub

End Class

End Namespace
