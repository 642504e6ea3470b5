' Upgrades a generated web application to the current designer version by rewriting its settings,
' config, data access and page files in place, with each step chosen by comparing ProjectVersion
' against fixed version limits. LoadApplicationSettings runs first: it resets the per-run state,
' loads or rebuilds AppInfo, and makes it the current settings that NeedsMigration and the steps
' read. NeedsMigration decides whether an upgrade applies and also sets ProjectVersion. The page
' steps each take a file path and a StringBuilder holding that file's text. They return False when
' the file does not apply, and otherwise edit the builder in place and write any sibling files
' they change themselves. The Shared DeferWrites flag makes some steps skip their writes.
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.ComponentDefinitions.Generated
Imports System.IO
Imports System.Management
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.ComponentModel
Imports BaseClasses.Utils.DBType
Imports CommonUtilities

Namespace Designer
Partial Class ProjectUpgrader

    ''' <summary>
    ''' These file names begin with a backslash, so appending one to a folder path with &amp; gives
    ''' a full path without needing Path.Combine.
    ''' </summary>
    Friend Const MigrationCustomCodeFileName As String = "\MigrationCustomCode.txt"
    Friend Const MigrationNotesFileName As String = "\MigrationNotes.txt"
    Friend Const MigrationFilesFileName As String = "\MigrationFiles.txt"
    Friend Const MigrationCancelledMessage As String = "Migration is cancelled by user"

    ''' <summary>
    ''' Backing field for Context.
    ''' </summary>
    Friend ContextValue As SectionHandler

    ''' <summary>
    ''' LoadApplicationSettings resets this to False at the start of each run.
    ''' </summary>
    Friend HasChanges As Boolean

    'Migration targets a given application; the application path is stored here.
    Friend ProjectPath As String

    'Target application's AppInfo.
    Friend AppInfo As AppInfoSettings

    Friend CodeLanguage As System.Management.CodeLanguage

    ''' <summary>
    ''' Version of the application being migrated. It is read from AppInfo by NeedsMigration, and by
    ''' LoadApplicationSettings when the settings have to be rebuilt. Every version-gated step below
    ''' compares against it, so it must be set before they run.
    ''' </summary>
    Friend ProjectVersion As Version

    ''' <summary>
    ''' LoadApplicationSettings resets this to False at the start of each run.
    ''' </summary>
    Friend MigrationApplied As Boolean

    ''' <summary>What the migration did, line by line (LogMessage): MigrationNotes.txt.</summary>
    Friend MigrationNotes As New StringBuilder()

    ''' <summary>
    ''' NeedsMigration reports that a migration is needed when ProjectVersion is equal to or lower
    ''' than this value.
    ''' </summary>
    Friend TargetVersion As Version

    ''' <summary>
    ''' The two link tags are joined by CRLF, and the second is indented four spaces. Both hrefs
    ''' start with ../Styles, so they resolve from a page one folder below the application root.
    ''' </summary>
    Friend Const StylesheetLinks As String = "<link rel=""stylesheet"" rev=""stylesheet"" type=""text/css"" href=""../Styles/BaseStyles.css""/>" + vbCrLf + _
                "    <link rel=""stylesheet"" rev=""stylesheet"" type=""text/css"" href=""../Styles/Styles.css""/>"

    Friend Const AppInfoConversionFileName As String = "AppinfoConversions52.xml"

    Friend Const Migration60FileName As String = "Migration60.xml"

    ''' <summary>
    ''' LoadApplicationSettings replaces this with a new list on each run, and callers read it
    ''' through ProcessedFileList.
    ''' </summary>
    Friend ProcessedFiles As ArrayList

    Friend Const BackButtonName As String = "back"

    Friend Const GenTableOpenTag As String = "<GEN:Table"
    Friend Const GenTableCloseTag As String = "</GEN:Table>"
    Friend Const BackupFolderName As String = "Backup2005"
    Friend Const GenPrefix As String = "GEN"

    Friend HtmlTagRegex As Regex
    Friend AspxControlRegex As Regex
    Friend BaseClassesPattern As Regex
    Friend ApplicationEventPattern As Regex
    Friend FindControlPattern As Regex
    Friend PostGetUiDataHandlerPattern As Regex
    Friend ReplacementKeyPattern As Regex
    Friend LinkTagRegex As Regex
    Friend EmptyStripPattern As Regex
    Friend ButtonTagRegex As Regex
    Friend AuthorizeCallPattern As Regex
    Friend EnforceSslCallPattern As Regex
    Friend ExportCallPattern As Regex
    Friend DeleteRecordControlCallPattern As Regex
    Friend GetSelectedRecordControlCallPattern As Regex
    Friend ComponentNameRegex As Regex
    Friend AttributeRegex As Regex
    Friend GetRecordListCountCallPattern As Regex
    Friend GetColumnValuesCallPattern As Regex
    Friend GetColumnStatisticsCallPattern As Regex
    Friend ExportRecordDataCallPattern As Regex
    Friend CompositorRegex As Regex
    Friend PassthroughRegex As Regex
    Friend ImportRegex As Regex
    Friend NamespaceRegex As Regex
    Friend ClassDeclarationRegex As Regex
    Friend MethodDeclarationRegex As Regex
    Friend EventHandlerRegex As Regex
    Friend ControlIdRegex As Regex
    Friend ModuleDirectiveRegex As Regex
    Friend NavigationRegex As Regex
    Friend PostChangePageSizeCallPattern As Regex
    Friend ConnectionRegex As Regex
    Friend KeylessTablePattern As Regex
    Friend ParameterRegex As Regex
    Friend PrimaryKeyRecordPattern As Regex
    Friend KeylessRecordPattern As Regex
    Friend KeylessVirtualRecordPattern As Regex
    Friend BaseTablePattern As Regex

    Friend ReplacementTable As Hashtable

    ''' <summary>
    ''' Shared, so every instance uses the same list. LoadApplicationSettings clears it, which drops
    ''' any entries left over from an earlier run.
    ''' </summary>
    Friend Shared PendingFiles As New List(Of String)

    ''' <summary>
    ''' Shared across all instances. When True, UpdateCompileSettings leaves the read-only attribute
    ''' of the .rsp file alone, and MigratePaginationXml reports a pagination file as handled
    ''' without editing it.
    ''' </summary>
    Friend Shared DeferWrites As Boolean = False

    ''' <summary>
    ''' A plain wrapper over ContextValue with no checks.
    ''' </summary>
    Friend Property Context() As SectionHandler
        Get
            Return ContextValue
        End Get
        Set(ByVal value As SectionHandler)
            ContextValue = value
        End Set
    End Property

    ''' <summary>
    ''' Must run before NeedsMigration and the migration steps, because they read AppInfo and the
    ''' current settings that this method sets up. It also clears the per-run state, so calling it
    ''' again starts a fresh run.
    ''' </summary>
    Friend Sub LoadApplicationSettings()
        PendingFiles.Clear()
        ProcessedFiles = New ArrayList()
        HasChanges = False
        MigrationApplied = False
        Dim sourceAppInfoPath As String
        ' An empty folder name gives the AppInfo.xml in the application root, and "Source" gives
        ' the copy in the Source subfolder.
        Dim appInfoPath As String = SharedUtils.GetApplicationPath("", "AppInfo.xml")
        sourceAppInfoPath = SharedUtils.GetApplicationPath("Source", "AppInfo.xml")
        ' When a Source copy exists, it overwrites the root AppInfo.xml before loading, so the
        ' settings loaded below come from the Source copy.
        If File.Exists(sourceAppInfoPath) Then
            Me.CopyFileForce(sourceAppInfoPath, appInfoPath, True)
        End If
        Try
            AppInfo = AppInfoSettings.GetApplicationSettings(ProjectPath)
        Catch ex As Exception
            Dim shortName, configPath As String
            ' Settings are rebuilt only when the stored version can be read and is below 5.2.0.
            ' For example, 5.1.3 is rebuilt, while 5.2.0, anything newer, or an unreadable version
            ' rethrows the load error.
            Dim applicationVersion As Version = DesignerContext.ReadApplicationVersion(ProjectPath)
            If IsNothing(applicationVersion) OrElse applicationVersion.CompareTo(New Version(5, 2, 0)) >= 0 Then
                Throw ex
            End If
            ' The rebuilt settings are tied to the root AppInfo.xml. The Short_Name option is
            ' stored in session state and also names the <short name>.config file; that config is
            ' migrated only if the file exists.
            AppInfo = Me.CreateApplicationSettings()
            AppInfo.PropertyTablePathSet(appInfoPath)
            shortName = AppInfo.GetOptionString("Short_Name", Nothing, "")
            SessionState.Item("AppShortName") = shortName
            ProjectVersion = AppInfo.GetVersionAsVersion()
            configPath = SharedUtils.GetApplicationPath("", shortName & ".config")
            If File.Exists(configPath) Then
                Me.MigrateApplicationConfig()
            End If
        End Try
        ' Runs whether the settings were loaded or rebuilt, making them the current settings for
        ' later steps. Their Directory is the folder migrated (a copied application names the
        ' folder it was copied from), where they are saved.
        AppInfo.SetOptionValue("Directory", ProjectPath, Nothing)
        AppInfoSettings.ReplaceWith(AppInfo)
    End Sub

    Friend ReadOnly Property ProcessedFileList() As ArrayList
        Get
            Return ProcessedFiles
        End Get
    End Property

    ''' <summary>
    ''' The checks run in order and the first match returns True. Any exception makes the result
    ''' False. This is not a pure query: when Source\Web.config exists, it replaces the root
    ''' Web.config before the method returns.
    ''' </summary>
    Friend Function NeedsMigration() As Boolean
        Try
            Dim sourceAppInfoPath, namespaceName, webConfigPath, otherPagesPath, sourcePath As String
            Dim sourceWebConfigPath As String = Path.Combine(Path.Combine(ProjectPath, "Source"), "Web.config")
            webConfigPath = Path.Combine(ProjectPath, "Web.config")
            ' The root Web.config is deleted before the copy, so the Source version fully takes
            ' its place.
            If File.Exists(sourceWebConfigPath) Then
                If File.Exists(webConfigPath) Then
                    Me.DeleteFileIfExists(webConfigPath, True)
                End If
                Me.CopyFileForce(sourceWebConfigPath, webConfigPath, True)
                Return True
            End If
            sourcePath = Path.Combine(ProjectPath, "Source")
            sourceAppInfoPath = Path.Combine(sourcePath, "AppInfo.xml")
            ' A Source folder counts only when it contains an AppInfo.xml.
            If Directory.Exists(sourcePath) AndAlso File.Exists(sourceAppInfoPath) Then
                Return True
            End If
            otherPagesPath = Path.Combine(ProjectPath, "OtherPages")
            ' The presence of an OtherPages folder alone is enough to report that migration is
            ' needed.
            If Directory.Exists(otherPagesPath) Then
                Return True
            End If
            ' This needs AppInfo to be loaded. If it is Nothing, the NullReferenceException is
            ' caught below and the method returns False.
            ProjectVersion = AppInfo.GetVersionAsVersion()
            ' Equal versions also count. For example, a project at 5.2.0 with TargetVersion 5.2.0
            ' returns True.
            If ProjectVersion <= TargetVersion Then
                Return True
            End If
            ' At this point the project is newer than TargetVersion, so the result is True only if
            ' the Namespace option or the version comes back as Nothing.
            namespaceName = AppInfoSettings.Current.GetOptionString("Namespace", Nothing, "")
            If IsNothing(namespaceName) Or IsNothing(ProjectVersion) Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Brings the compile and error-page files up to date. The .bat file is overwritten whenever a
    ''' source copy exists. The .rsp file is copied only when the application lacks one. Projects
    ''' older than 2.0.0 are switched to VB.
    ''' </summary>
    Private Sub UpdateCompileSettings()
        Dim targetBatPath, targetRspPath, sourceBatPath, sourceRspPath As String
        Dim version20 As Version
        Dim webConfigText As String
        Dim webConfigPath As String = SharedUtils.GetApplicationPath("", "Web.config")
        ' The result is searched as the Web.config text, so this call supplies the file's content.
        webConfigText = DesignerUtilities.ToDisplayPath(webConfigPath)
        ' Or evaluates both searches. Either the 404 or the 500 redirect to the .aspx error page
        ' triggers the copy.
        If webConfigText.IndexOf("<error statusCode=""404"" redirect=""OtherPages/Internal_Server_Error.aspx"" />", StringComparison.InvariantCulture) >= 0 Or _
           webConfigText.IndexOf("<error statusCode=""500"" redirect=""OtherPages/Internal_Server_Error.aspx"" />", StringComparison.InvariantCulture) >= 0 Then
            Dim errorPagePath As String = SharedUtils.GetApplicationPath("OtherPages", "Internal_Server_Error.aspx")
            Dim errorHtmlPath As String = SharedUtils.GetApplicationPath("OtherPages", "Internal_Server_Error.html")
            ' If the redirect target page is missing but an .html version exists, the .html is
            ' copied to the .aspx name.
            If Not File.Exists(errorPagePath) And File.Exists(errorHtmlPath) Then
                Me.CopyFileForce(errorHtmlPath, errorPagePath, True)
            End If
        End If
        ' Both source paths are built by appending the file name to the value returned by
        ' GetProjectFileName.
        sourceBatPath = DesignerContext.GetProjectFileName() & "\CompileApplication.bat"
        targetBatPath = SharedUtils.GetApplicationPath("", "CompileApplication.bat")
        If File.Exists(sourceBatPath) Then
            Me.CopyFileForce(sourceBatPath, targetBatPath, True)
            Me.LogMove(sourceBatPath, targetBatPath)
        End If
        sourceRspPath = DesignerContext.GetProjectFileName() & "\CompileApplication.rsp"
        targetRspPath = SharedUtils.GetApplicationPath("", "CompileApplication.rsp")
        ' An existing .rsp in the application is kept as is, so any edits to it survive. Only a
        ' missing one is copied in.
        If Not File.Exists(targetRspPath) Then
            Me.CopyFileForce(sourceRspPath, targetRspPath, True)
            Me.LogMove(sourceRspPath, targetRspPath)
        End If
        ' Clears the read-only attribute on the application's .rsp, whether it was just copied or
        ' already present.
        If Not DeferWrites Then
            BaseClasses.Utils.FileUtils.SetFileReadOnly(targetRspPath, False)
        End If
        version20 = New Version(2, 0, 0)
        ' Any project below 2.0.0 is switched to VB, both in AppInfo and in the designer settings.
        ' For example, a 1.6.3 project becomes VB.
        If ProjectVersion < version20 Then
            AppInfoSettings.Current.SetOptionValue("CodeLanguage", DesignerSettings.GetCodeLanguageString(System.Management.CodeLanguage.VB), Nothing)
            DesignerSettings.Current.CodeLanguage = System.Management.CodeLanguage.VB
        End If
    End Sub

    ''' <summary>
    ''' Applies only to projects at or below Version(1, 5), for example 1.4.x. The identity block,
    ''' with its comment, is inserted right after the Windows authentication tag.
    ''' </summary>
    Private Sub AddImpersonationSettings()
        Dim version15 As New Version(1, 5)
        If ProjectVersion <= version15 Then
            Dim identitySection, webConfigText As String
            Dim webConfigPath As String = SharedUtils.GetApplicationPath("", "Web.config")
            webConfigText = DesignerUtilities.ToDisplayPath(webConfigPath)
            identitySection = "    <!--  IDENTITY" & vbCrLf & _
                              "          Set Impersonate=""true"" to enable IIS to run this application under the credentials of the current user." & vbCrLf & _
                              "    -->" & vbCrLf & _
                              "    <identity impersonate=""true""/>" & vbCrLf
            ' Running this twice is harmless, because any existing "identity impersonate=" text
            ' skips the edit. If the exact Windows authentication tag is absent, nothing is
            ' written or logged.
            If webConfigText.IndexOf("identity impersonate=", StringComparison.InvariantCulture) < 0 Then
                Dim authenticationTag As String = "<authentication mode=""Windows"" />"
                If webConfigText.IndexOf(authenticationTag, StringComparison.InvariantCulture) >= 0 Then
                    webConfigText = webConfigText.Replace(authenticationTag, authenticationTag & vbCrLf & vbCrLf & identitySection)
                    Me.WriteFileText(webConfigPath, webConfigText, False)
                    Me.LogMessage("Added impersonation settings in " & webConfigPath)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' For projects up to 1.6.3, replaces one navigation-history call in the SignIn control's safe
    ''' code file, then writes and logs the change.
    ''' </summary>
    Private Sub UpdateSignInControl()
        Dim version163 As New Version(1, 6, 3)
        If ProjectVersion <= version163 Then
            Dim controlPath As String = SharedUtils.GetApplicationPath("OtherComponents", "SignIn_Control.safe.ascx.vb")
            Try
                Dim newCall, oldCall As String
                Dim controlText As String = DesignerUtilities.ToDisplayPath(controlPath)
                ' Both strings start and end with CRLF, so only a whole line with exactly this
                ' eight-space indent matches.
                oldCall = vbCrLf & "        CType(Me.Page, BasePage).GetSessionNavigationHistory().RemoveRequests(1)" & vbCrLf
                newCall = vbCrLf & "        CType(Me.Page, BasePage).RemoveCurrentRequestFromSessionNavigationHistory()" & vbCrLf
                If controlText.IndexOf(oldCall, StringComparison.InvariantCulture) >= 0 Then
                    controlText = controlText.Replace(oldCall, newCall)
                    Me.WriteFileText(controlPath, controlText, False)
                    Me.LogMessage("Changed the file " & controlPath)
                End If
            Catch ex As ArgumentException
                ' An ArgumentException whose message ends with "does not exist" is swallowed, so a
                ' missing control file is skipped. Any other ArgumentException is rethrown as a
                ' new one carrying only the message.
                If Not ex.Message.EndsWith("does not exist", StringComparison.InvariantCulture) Then
                    Throw New ArgumentException(ex.Message)
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Works in three version bands. Below 2.0.1 with a DataAccess folder, each file is deleted,
    ''' renamed or edited. Below 2.0.1, pre-2.0 preview temp files are cleaned up. From 2.0.0 up to
    ''' but not including 2.0.2, a select-event handler is added to LargeListSelector.xml.
    ''' </summary>
    Private Sub MigrateDataAccessFiles()
        Dim version200 As New Version(2, 0, 0)
        Dim version201 As New Version(2, 0, 1)
        Dim version202 As New Version(2, 0, 2)
        Dim dataAccessPath, fileName As String
        Dim files As String()
        Dim renameFile, firstRename As Boolean
        Dim projectFile As VsProjectFile
        Dim fileText, newConstructor, oldRecordConstructor, oldConstructor, backupPath, warningText, csCode, vbCode, selectorPath, eventAttribute, textAttribute, selectorText As String
        Dim language As System.Management.CodeLanguage
        dataAccessPath = SharedUtils.GetApplicationDirectory() & "\DataAccess"
        ' An application without the DataAccess folder of those versions has no such files.
        If ProjectVersion < version201 AndAlso Directory.Exists(dataAccessPath) Then
            projectFile = New VsProjectFile()
            files = Directory.GetFiles(dataAccessPath)
            renameFile = False
            firstRename = True
            ' The first matching branch decides what happens to each file. For example,
            ' "Orders.gen.vb" is deleted and removed from the project under 1.x, but left alone
            ' under 2.0.0, because the .gen.vb branch still matches and blocks the later branches.
            For Each fileName In files
                If fileName.EndsWith(".gen.vb", StringComparison.InvariantCulture) Then
                    If ProjectVersion < version200 Then
                        Me.DeleteFileIfExists(fileName, True)
                        projectFile.RemoveFile(fileName, False)
                    End If
                ElseIf Char.IsDigit(Path.GetFileName(fileName)(0)) Or Path.GetFileName(fileName)(0) = "_" Then
                    renameFile = True
                ElseIf fileName.EndsWith("Record.safe.vb", StringComparison.InvariantCulture) Then
                    fileText = SharedUtils.GetFileContent(fileName)
                    If ProjectVersion < version200 Then
                        oldConstructor = "    Protected Friend Sub New(ByVal dbUtils As SqlTableAccess)" & vbCrLf & _
                                         "        MyBase.New(dbUtils)" & vbCrLf & _
                                         "    End Sub" & vbCrLf
                        fileText = fileText.Replace(oldConstructor, "")
                    End If
                    oldRecordConstructor = "    Public Sub New(ByVal record As VirtualRecord)" & vbCrLf & _
                                           "        MyBase.New(record)" & vbCrLf & _
                                           "    End Sub" & vbCrLf
                    newConstructor = "    Public Sub New()" & vbCrLf & _
                                     "        MyBase.New()" & vbCrLf & _
                                     "    End Sub" & vbCrLf
                    fileText = fileText.Replace(oldRecordConstructor, newConstructor)
                    Me.WriteFileText(fileName, fileText, False)
                ElseIf fileName.EndsWith("SqlAccess.safe.vb", StringComparison.InvariantCulture) AndAlso ProjectVersion < version200 Then
                    renameFile = True
                End If
                If renameFile Then
                    ' BackupFile returns the new path, or Nothing on failure. On failure, the
                    ' error message names the target as the original file name plus ".old".
                    backupPath = PageFileOperations.BackupFile(fileName)
                    projectFile.RemoveFile(fileName, False)
                    If Not IsNothing(backupPath) Then
                        ' The warning and a blank spacer line are posted once, before the first
                        ' successful rename. After the loop, a second spacer is posted if any
                        ' rename succeeded.
                        If firstRename Then
                            warningText = "The following ""safe"" data access files have been renamed in the " & dataAccessPath & _
                                          "   directory. If you have made any code customizations in these files, you will need to migrate those customizations by hand to the new versions of the files after building your application.  If you don't have any custom code to migrate, you may delete these files."
                            MessageHub.PostMessage(MessageHub.MessageLevel.Warning, warningText, MessageHub.MessagePriority.High, True)
                            MessageHub.PostMessage(MessageHub.MessageLevel.Success, " ", MessageHub.MessagePriority.Normal, False)
                            firstRename = False
                        End If
                        MessageHub.PostMessage(MessageHub.MessageLevel.Success, Path.GetFileName(fileName) & "   renamed to   " & Path.GetFileName(backupPath), MessageHub.MessagePriority.Normal, False)
                    Else
                        MessageHub.PostMessage(MessageHub.MessageLevel.InternalError, "Unable to rename   " & Path.GetFileName(fileName) & "   to   " & Path.GetFileName(fileName) & ".old", MessageHub.MessagePriority.Normal, False)
                    End If
                    ' Reset after each use, so the flag does not carry over to the next file.
                    renameFile = False
                End If
            Next
            ' The project file is saved once, after all removals in the loop.
            projectFile.Save(True, False)
            If Not firstRename Then
                MessageHub.PostMessage(MessageHub.MessageLevel.Success, " ", MessageHub.MessagePriority.Normal, False)
            End If
        End If
        If ProjectVersion < version201 Then
            GalvaVik.DesignerUI.HtmlPreviewControl.CleanupPre20TempFiles()
        End If
        ' Covers every 2.0.0.x and 2.0.1.x project.
        If ProjectVersion >= version200 AndAlso ProjectVersion < version202 Then
            ' The VB and C# snippets define the same two members. GetRecordComponent walks up the
            ' Parent chain to the nearest IRecordComponent, or returns nothing if there is none.
            ' On "selectvalue", the event handler selects the record of that component.
            vbCode = "    Private Function GetRecordComponent(ByVal c As System.Web.UI.Control) As BaseClasses.IRecordComponent" & vbCrLf & _
                     "        While (Not IsNothing(c))" & vbCrLf & _
                     "            If (TypeOf (c) Is BaseClasses.IRecordComponent) Then" & vbCrLf & _
                     "                Return CType(c, BaseClasses.IRecordComponent)" & vbCrLf & _
                     "            End If" & vbCrLf & _
                     "            c = c.Parent" & vbCrLf & _
                     "        End While" & vbCrLf & _
                     vbCrLf & _
                     "        Return Nothing" & vbCrLf & _
                     "    End Function" & vbCrLf & _
                     vbCrLf & _
                     "    Protected Overridable Sub SenderButton_GalvaVikEvent(ByVal args As BaseClasses.GalvaVikEventArgs)" & vbCrLf & _
                     "        Select Case (BaseClasses.Utils.StringUtils.InvariantLCase(args.CustomEventName))" & vbCrLf & _
                     "            Case ""selectvalue""" & vbCrLf & _
                     "                Dim c As System.Web.UI.Control = CType(args.EventSource, System.Web.UI.Control)" & vbCrLf & _
                     "                Dim rc As BaseClasses.IRecordComponent = Me.GetRecordComponent(c)" & vbCrLf & _
                     "                Dim r As BaseClasses.IRecord = rc.GetRecord(False)" & vbCrLf & _
                     "                Me.SelectRecord(r)" & vbCrLf & _
                     "        End Select" & vbCrLf & _
                     "    End Sub" & vbCrLf & _
                     vbCrLf & _
                     "]]></GenClassCustomCode>"
            csCode = "    private BaseClasses.IRecordComponent GetRecordComponent(System.Web.UI.Control c)" & vbCrLf & _
                     "    {" & vbCrLf & _
                     "        while (c != null)" & vbCrLf & _
                     "        {" & vbCrLf & _
                     "            if (c is BaseClasses.IRecordComponent)" & vbCrLf & _
                     "            {" & vbCrLf & _
                     "                return (BaseClasses.IRecordComponent)c;" & vbCrLf & _
                     "            }" & vbCrLf & _
                     "            c = c.Parent;" & vbCrLf & _
                     "        }" & vbCrLf & _
                     vbCrLf & _
                     "        return null;" & vbCrLf & _
                     "    }" & vbCrLf & _
                     vbCrLf & _
                     "    protected virtual void SenderButton_GalvaVikEvent(BaseClasses.GalvaVikEventArgs args)" & vbCrLf & _
                     "    {" & vbCrLf & _
                     "        switch (BaseClasses.Utils.StringUtils.InvariantLCase(args.CustomEventName))" & vbCrLf & _
                     "        {" & vbCrLf & _
                     "            case ""selectvalue"" :" & vbCrLf & _
                     "                System.Web.UI.Control c = (System.Web.UI.Control)args.EventSource;" & vbCrLf & _
                     "                BaseClasses.IRecordComponent rc = this.GetRecordComponent(c);" & vbCrLf & _
                     "                BaseClasses.IRecord r = rc.GetRecord(false);" & vbCrLf & _
                     "                this.SelectRecord(r);" & vbCrLf & _
                     "                break;" & vbCrLf & _
                     "        }" & vbCrLf & _
                     "    }" & vbCrLf & _
                     vbCrLf & _
                     "]]></GenClassCustomCode>"
            ' eventAttribute is inserted before every exact match of the Text=Select block with
            ' its eight-space indent, which wires OnGalvaVikEvent to the new handler on that
            ' control.
            eventAttribute = "        <Attribute>" & vbCrLf & _
                             "          <Name>OnGalvaVikEvent</Name>" & vbCrLf & _
                             "          <Value>SenderButton_GalvaVikEvent</Value>" & vbCrLf & _
                             "        </Attribute>" & vbCrLf
            textAttribute = "        <Attribute>" & vbCrLf & _
                            "          <Name>Text</Name>" & vbCrLf & _
                            "          <Value>Select</Value>" & vbCrLf & _
                            "        </Attribute>"
            selectorPath = SharedUtils.GetApplicationPath("OtherPages", "LargeListSelector.xml")
            If File.Exists(selectorPath) Then
                selectorText = SharedUtils.GetFileContent(selectorPath)
                ' The inserted code ends with the same closing marker it replaces, so the marker
                ' stays in place. The check for SenderButton_GalvaVikEvent keeps a second run from
                ' adding the code twice.
                If selectorText.IndexOf("]]></GenClassCustomCode>", StringComparison.InvariantCulture) >= 0 AndAlso _
                   selectorText.IndexOf("SenderButton_GalvaVikEvent", StringComparison.InvariantCulture) < 0 Then
                    ' For a language other than VB or CSharp, no code is inserted. The attribute
                    ' change and the write below still happen.
                    language = AppInfoSettings.Current.GetCodeLanguageFromString()
                    If language = System.Management.CodeLanguage.VB Then
                        selectorText = selectorText.Replace("]]></GenClassCustomCode>", vbCode)
                    ElseIf language = System.Management.CodeLanguage.CSharp Then
                        selectorText = selectorText.Replace("]]></GenClassCustomCode>", csCode)
                    End If
                    selectorText = selectorText.Replace(textAttribute, eventAttribute & textAttribute)
                    Me.WriteFileText(selectorPath, selectorText, False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The test ignores case, because both sides are upper-cased. Text containing &lt;Layout&gt;,
    ''' &lt;Name&gt; or a double quote returns False, and anything else returns True, so empty text
    ''' also returns True.
    ''' </summary>
    Private Function IsUnmodifiableFile(ByVal text As String) As Boolean
        If BaseClasses.Utils.StringUtils.InvariantUCase(text).IndexOf(BaseClasses.Utils.StringUtils.InvariantUCase("<Layout>"), StringComparison.InvariantCulture) >= 0 Then
            Return False
        End If
        If BaseClasses.Utils.StringUtils.InvariantUCase(text).IndexOf(BaseClasses.Utils.StringUtils.InvariantUCase("<Name>"), StringComparison.InvariantCulture) >= 0 Then
            Return False
        End If
        If BaseClasses.Utils.StringUtils.InvariantUCase(text).IndexOf(BaseClasses.Utils.StringUtils.InvariantUCase(""""), StringComparison.InvariantCulture) >= 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False for anything other than .html and True for any .html, even when nothing
    ''' changed. The html edits go back through the builder. The sibling .xml, .aspx, .gen.aspx.vb
    ''' and .safe.aspx.vb files get the same renames and are written here.
    ''' </summary>
    Private Function MigrateHtmlPage(ByVal pathAndFileName As String, _
                                     ByVal stringBuilder As StringBuilder) As Boolean
        If Not Path.GetExtension(pathAndFileName).Equals(".html") Then
            Return False
        End If
        Dim aspxText, aspxPath, xmlText, xmlPath, pageText, htmlText, genCodeText, genCodePath As String
        Dim suffix As Integer
        Dim isAddOrEdit As Boolean
        Dim isShowRecord As Boolean = False
        isAddOrEdit = False
        pageText = stringBuilder.ToString()
        ' A phrase counts only when it is found after index 0. Add/Edit takes priority over Show
        ' when both appear.
        If pageText.IndexOf("Add One Record", StringComparison.InvariantCulture) > 0 OrElse _
           pageText.IndexOf("Edit One Record", StringComparison.InvariantCulture) > 0 Then
            isAddOrEdit = True
        ElseIf pageText.IndexOf("Show One Record", StringComparison.InvariantCulture) > 0 Then
            isShowRecord = True
        End If
        htmlText = stringBuilder.ToString()
        Dim safeCodeText, safeCodePath As String
        Dim buttonName As String = "SaveButton"
        Dim uniqueButtonName As String = ""
        suffix = 1
        ' Picks the first name in the series SaveButton, SaveButton1, SaveButton2 that never
        ' appears followed by a quote. For example, if the html has SaveButton" and SaveButton1",
        ' the loop ends on SaveButton2.
        Do
            If htmlText.IndexOf(buttonName & """", StringComparison.InvariantCulture) < 0 Then
                uniqueButtonName = buttonName
                Exit Do
            End If
            buttonName = "SaveButton" & suffix.ToString()
            suffix += 1
        Loop
        xmlText = Nothing
        ' Each sibling file shares the html's folder and base name; for example, Page.html pairs
        ' with Page.xml. A sibling is read only if it exists, otherwise it stays Nothing and is
        ' skipped at write time.
        xmlPath = Path.GetDirectoryName(pathAndFileName) & "\" & Path.GetFileNameWithoutExtension(pathAndFileName) & ".xml"
        If File.Exists(xmlPath) Then
            xmlText = DesignerUtilities.ToDisplayPath(xmlPath)
        End If
        aspxText = Nothing
        aspxPath = Path.GetDirectoryName(pathAndFileName) & "\" & Path.GetFileNameWithoutExtension(pathAndFileName) & ".aspx"
        If File.Exists(aspxPath) Then
            aspxText = DesignerUtilities.ToDisplayPath(aspxPath)
        End If
        genCodeText = Nothing
        genCodePath = Path.GetDirectoryName(pathAndFileName) & "\" & Path.GetFileNameWithoutExtension(pathAndFileName) & ".gen.aspx.vb"
        If File.Exists(genCodePath) Then
            genCodeText = DesignerUtilities.ToDisplayPath(genCodePath)
        End If
        safeCodeText = Nothing
        safeCodePath = Path.GetDirectoryName(pathAndFileName) & "\" & Path.GetFileNameWithoutExtension(pathAndFileName) & ".safe.aspx.vb"
        If File.Exists(safeCodePath) Then
            safeCodeText = DesignerUtilities.ToDisplayPath(safeCodePath)
        End If
        ' The order matters. The old SaveButton is moved to the free name first, then OKButton
        ' becomes SaveButton, then CancelButton becomes OKButton. Reversing the last two would
        ' turn CancelButton into SaveButton as well.
        If isShowRecord Then
            htmlText = Me.ReplaceSaveButtonName(htmlText, uniqueButtonName)
            stringBuilder.Remove(0, stringBuilder.Length)
            stringBuilder.Append(htmlText)
            stringBuilder.Replace("OKButton", "SaveButton")
            stringBuilder.Replace("CancelButton", "OKButton")
            If xmlText IsNot Nothing Then
                xmlText = Me.ReplaceSaveButtonName(xmlText, uniqueButtonName)
                xmlText = xmlText.Replace("OKButton", "SaveButton")
                xmlText = xmlText.Replace("CancelButton", "OKButton")
            End If
            If aspxText IsNot Nothing Then
                aspxText = Me.ReplaceSaveButtonName(aspxText, uniqueButtonName)
                aspxText = aspxText.Replace("OKButton", "SaveButton")
                aspxText = aspxText.Replace("CancelButton", "OKButton")
            End If
            If genCodeText IsNot Nothing Then
                genCodeText = Me.ReplaceSaveButtonName(genCodeText, uniqueButtonName)
                genCodeText = genCodeText.Replace("OKButton", "SaveButton")
                genCodeText = genCodeText.Replace("CancelButton", "OKButton")
            End If
            If safeCodeText IsNot Nothing Then
                safeCodeText = Me.ReplaceSaveButtonName(safeCodeText, uniqueButtonName)
                safeCodeText = safeCodeText.Replace("OKButton", "SaveButton")
                safeCodeText = safeCodeText.Replace("CancelButton", "OKButton")
            End If
        ElseIf isAddOrEdit Then
            htmlText = Me.ReplaceSaveButtonName(htmlText, uniqueButtonName)
            stringBuilder.Remove(0, stringBuilder.Length)
            stringBuilder.Append(htmlText)
            stringBuilder.Replace("OKButton", "SaveButton")
            If xmlText IsNot Nothing Then
                xmlText = Me.ReplaceSaveButtonName(xmlText, uniqueButtonName)
                xmlText = xmlText.Replace("OKButton", "SaveButton")
            End If
            If aspxText IsNot Nothing Then
                aspxText = Me.ReplaceSaveButtonName(aspxText, uniqueButtonName)
                aspxText = aspxText.Replace("OKButton", "SaveButton")
            End If
            If genCodeText IsNot Nothing Then
                genCodeText = Me.ReplaceSaveButtonName(genCodeText, uniqueButtonName)
                genCodeText = genCodeText.Replace("OKButton", "SaveButton")
            End If
            If safeCodeText IsNot Nothing Then
                safeCodeText = Me.ReplaceSaveButtonName(safeCodeText, uniqueButtonName)
                safeCodeText = safeCodeText.Replace("OKButton", "SaveButton")
            End If
        Else
            htmlText = Me.ReplaceSaveButtonName(htmlText, uniqueButtonName)
            stringBuilder.Remove(0, stringBuilder.Length)
            stringBuilder.Append(htmlText)
            If xmlText IsNot Nothing Then
                xmlText = Me.ReplaceSaveButtonName(xmlText, uniqueButtonName)
            End If
            If aspxText IsNot Nothing Then
                aspxText = Me.ReplaceSaveButtonName(aspxText, uniqueButtonName)
            End If
            If genCodeText IsNot Nothing Then
                genCodeText = Me.ReplaceSaveButtonName(genCodeText, uniqueButtonName)
            End If
            If safeCodeText IsNot Nothing Then
                safeCodeText = Me.ReplaceSaveButtonName(safeCodeText, uniqueButtonName)
            End If
        End If
        ' Siblings are written only after all edits. The html file itself is not written here; the
        ' caller receives it through the builder.
        If xmlText IsNot Nothing Then
            Me.WriteFileText(xmlPath, xmlText, False)
        End If
        If aspxText IsNot Nothing Then
            Me.WriteFileText(aspxPath, aspxText, False)
        End If
        If genCodeText IsNot Nothing Then
            Me.WriteFileText(genCodePath, genCodeText, False)
        End If
        If safeCodeText IsNot Nothing Then
            Me.WriteFileText(safeCodePath, safeCodeText, False)
        End If
        Return True
    End Function

    ''' <summary>
    ''' An empty name returns the text unchanged. SaveButton is replaced only when followed by a
    ''' space, a dot or a quote, or when it is a whole &lt;Name&gt; element, so forms such as
    ''' SaveButton_Click stay. For example, with "SaveButton1", "SaveButton.Text" becomes
    ''' "SaveButton1.Text".
    ''' </summary>
    Private Function ReplaceSaveButtonName(ByVal text As String, ByVal newName As String) As String
        If newName = "" Then
            Return text
        End If
        Dim result As String = text
        result = result.Replace("SaveButton ", newName & " ")
        result = result.Replace("SaveButton.", newName & ".")
        result = result.Replace("SaveButton""", newName & """")
        result = result.Replace("<Name>SaveButton</Name>", "<Name>" & newName & "</Name>")
        Return result
    End Function

    ''' <summary>
    ''' Applies only to .xml files of the Pagination page type; under DeferWrites it returns True
    ''' with no edits. It rewrites button names and types as text, then parses the result, styles
    ''' the navigation buttons and sets default text keys. The builder ends up holding the
    ''' re-serialized definition.
    ''' </summary>
    Private Function MigratePaginationXml(ByVal pathAndFileName As String, _
                                          ByVal stringBuilder As StringBuilder) As Boolean
        If Not Path.GetExtension(pathAndFileName).Equals(".xml") Then
            Return False
        End If
        If Not Me.IsPageType("Pagination", stringBuilder.ToString()) Then
            Return False
        End If
        If DeferWrites Then
            Return True
        End If
        stringBuilder.Replace(".V_Button", "")
        stringBuilder.Replace(":V_Button", "")
        stringBuilder.Replace("P_Button-", "")
        ' Every Button type becomes ImageButton here; the PageSizeButton's type is turned back to
        ' Button below.
        stringBuilder.Replace("<Type>Button</Type>", "<Type>ImageButton</Type>")
        stringBuilder.Replace("<Producer>PageSizeButton</Producer>", "<Producer>PageSizeButton.V_Button</Producer>")
        Dim definition As ComponentDefinition
        Dim xmlText As String = stringBuilder.ToString()
        Dim ofTextGroup As ComponentAttributeGroup
        Dim ofTextValue As String
        Dim pageSizeTextGroup As ComponentAttributeGroup
        Dim pageSizeTextValue As String
        Dim pageTextGroup As ComponentAttributeGroup
        Dim pageTextValue As String
        Dim helper As CompositorHelper
        ' A match at index 0 is not counted. Each search below starts at this position, and the
        ' first occurrence after it is changed, whichever component it falls in.
        Dim buttonIndex As Integer = xmlText.IndexOf("<Name>PageSizeButton</Name>", StringComparison.InvariantCulture)
        Dim tempPath As String
        If buttonIndex > 0 Then
            Dim position As Integer = xmlText.IndexOf("<Type>ImageButton</Type>", buttonIndex, StringComparison.InvariantCulture)
            If position > 0 Then
                ' Replace with a start index and count changes only that one span. xmlText is
                ' refreshed after each edit because inserting "P_Button-" adds 9 characters and
                ' shifts the later offsets.
                stringBuilder.Replace("<Type>ImageButton</Type>", "<Type>Button</Type>", position, "<Type>ImageButton</Type>".Length)
                xmlText = stringBuilder.ToString()
            End If
            position = xmlText.IndexOf("<Name>CausesValidation</Name>", buttonIndex, StringComparison.InvariantCulture)
            If position > 0 Then
                stringBuilder.Replace("<Name>CausesValidation</Name>", "<Name>P_Button-CausesValidation</Name>", position, "<Name>CausesValidation</Name>".Length)
                xmlText = stringBuilder.ToString()
            End If
            position = xmlText.IndexOf("<Name>CommandName</Name>", buttonIndex, StringComparison.InvariantCulture)
            If position > 0 Then
                stringBuilder.Replace("<Name>CommandName</Name>", "<Name>P_Button-CommandName</Name>", position, "<Name>CommandName</Name>".Length)
                xmlText = stringBuilder.ToString()
            End If
            position = xmlText.IndexOf("<Name>Text</Name>", buttonIndex, StringComparison.InvariantCulture)
            If position > 0 Then
                stringBuilder.Replace("<Name>Text</Name>", "<Name>P_Button-Text</Name>", position, "<Name>Text</Name>".Length)
                xmlText = stringBuilder.ToString()
            End If
        End If
        ' Styling is applied to each of the four navigation compositors that exists; any that are
        ' missing are skipped.
        definition = New ComponentDefinition()
        definition.FromStrXml(stringBuilder.ToString())
        Me.ApplyPaginationStyling("FirstButton", "paginationButtonFirst", definition)
        Me.ApplyPaginationStyling("LastButton", "paginationButtonLast", definition)
        Me.ApplyPaginationStyling("NextButton", "paginationButtonNext", definition)
        Me.ApplyPaginationStyling("PreviousButton", "paginationButtonPrevious", definition)
        helper = New CompositorHelper(definition)
        pageTextValue = Nothing
        pageTextGroup = Nothing
        ' The Text is reset to the Txt: key when the compositor is missing, has no Text, or
        ' already holds the key in any case. For example, "txt:page" is normalized to "Txt:Page",
        ' while custom text such as "Page" is kept.
        If definition.IsCompositorExisting("PageText") Then
            pageTextGroup = definition.GetCompositor("PageText")
            If pageTextGroup.IsPropertyExists("Text", False) Then
                pageTextValue = pageTextGroup.GetPropertyString("Text", False)
            End If
        End If
        If Not helper.HasCompositor("PageText") OrElse pageTextValue Is Nothing OrElse _
           BaseClasses.Utils.StringUtils.InvariantUCase(pageTextValue).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("Txt:Page")) Then
            helper.RemovePassThroughAttribute("PageText", "Text")
            helper.SetPassThroughAttributeWithType("PageText", "Text", "Txt:Page", PassThroughValueType.Text)
        End If
        ofTextValue = Nothing
        ofTextGroup = Nothing
        If definition.IsCompositorExisting("OfText") Then
            ofTextGroup = definition.GetCompositor("OfText")
            If ofTextGroup.IsPropertyExists("Text", False) Then
                ofTextValue = ofTextGroup.GetPropertyString("Text", False)
            End If
        End If
        If Not helper.HasCompositor("OfText") OrElse ofTextValue Is Nothing OrElse _
           BaseClasses.Utils.StringUtils.InvariantUCase(ofTextValue).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("Txt:Of")) Then
            helper.RemovePassThroughAttribute("OfText", "Text")
            helper.SetPassThroughAttributeWithType("OfText", "Text", "Txt:Of", PassThroughValueType.Text)
        End If
        pageSizeTextValue = Nothing
        pageSizeTextGroup = Nothing
        If definition.IsCompositorExisting("PageSizeText") Then
            pageSizeTextGroup = definition.GetCompositor("PageSizeText")
            If pageSizeTextGroup.IsPropertyExists("Text", False) Then
                pageSizeTextValue = pageSizeTextGroup.GetPropertyString("Text", False)
            End If
        End If
        ' The page-size check also accepts "TXT:PAGE SIZE" with a space, and normalizes it to
        ' "Txt:PageSize".
        If Not helper.HasCompositor("PageSizeText") OrElse pageSizeTextValue Is Nothing OrElse _
           BaseClasses.Utils.StringUtils.InvariantUCase(pageSizeTextValue).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("Txt:PageSize")) OrElse _
           BaseClasses.Utils.StringUtils.InvariantUCase(pageSizeTextValue).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("TXT:PAGE SIZE")) Then
            helper.RemovePassThroughAttribute("PageSizeText", "Text")
            helper.SetPassThroughAttributeWithType("PageSizeText", "Text", "Txt:PageSize", PassThroughValueType.Text)
        End If
        ' The definition is round-tripped through <base>ISDTEMP.xml in the same folder: printed,
        ' read back into the builder, then deleted.
        tempPath = Path.GetDirectoryName(pathAndFileName) & "\" & Path.GetFileNameWithoutExtension(pathAndFileName) & "ISDTEMP.xml"
        definition.PrintToFile(tempPath)
        stringBuilder.Remove(0, stringBuilder.Length)
        stringBuilder.Append(DesignerUtilities.ToDisplayPath(tempPath))
        Me.DeleteFileIfExists(tempPath, True)
        Return True
    End Function

    ''' <summary>
    ''' Does nothing when the compositor is missing. Otherwise it sets the CssClass, replaces any
    ''' ImageURL attribute with ImageUrl pointing to ../Images/space.gif, and removes Text.
    ''' </summary>
    Private Sub ApplyPaginationStyling(ByVal compositorName As String, ByVal cssClass As String, ByVal definition As ComponentDefinition)
        If Not definition.IsCompositorExisting(compositorName) Then
            Return
        End If
        Dim group As ComponentAttributeGroup = definition.GetCompositor(compositorName)
        group.CreateOrUpdatePassthroughAttribute("CssClass", cssClass)
        If group.IsPropertyExists("ImageURL", False) Then
            definition.RemoveCompositorPassthroughAttribute(compositorName, "ImageURL", False)
        End If
        group.CreateOrUpdatePassthroughAttribute("ImageUrl", "../Images/space.gif")
        If group.IsPropertyExists("Text", False) Then
            definition.RemoveCompositorPassthroughAttribute(compositorName, "Text", False)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the GenerateDirectory element with one holding the HTML-encoded name of the folder
    ''' that contains the file. For example, C:\App\Orders\List.xml gets
    ''' &lt;GenerateDirectory&gt;Orders&lt;/GenerateDirectory&gt;. Returns True whenever the element
    ''' was found, even if the value did not change.
    ''' </summary>
    Private Function UpdateGenerateDirectory(ByVal pathAndFileName As String, _
                                             ByVal stringBuilder As StringBuilder) As Boolean
        If Not Path.GetExtension(pathAndFileName).Equals(".xml") Then
            Return False
        End If
        Dim updated As Boolean = False
        Dim xmlText As String = stringBuilder.ToString()
        Dim startIndex As Integer = xmlText.IndexOf("<GenerateDirectory>", StringComparison.InvariantCulture)
        ' A tag at index 0 is not counted, and the closing tag is searched from the start of the
        ' text.
        If startIndex > 0 Then
            Dim endIndex As Integer = xmlText.IndexOf("</GenerateDirectory>", StringComparison.InvariantCulture)
            If endIndex > 0 Then
                Dim directoryName As String
                Dim element As String = xmlText.Substring(startIndex, endIndex - startIndex + "</GenerateDirectory>".Length)
                directoryName = Path.GetFileName(Path.GetDirectoryName(pathAndFileName))
                ' StringBuilder.Replace changes every copy of the old element text, not just the
                ' first.
                stringBuilder.Replace(element, "<GenerateDirectory>" & System.Web.HttpUtility.HtmlEncode(directoryName) & "</GenerateDirectory>")
                updated = True
            End If
        End If
        Return updated
    End Function

End Class
End Namespace
