Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports GalvaVik.Designer.ComponentDefinitions
Imports BaseClasses.Utils

Namespace Designer
Partial Friend Class ProjectUpgrader

#Region "Constructors"

    ''' <summary>
    ''' An upgrader for the application in appPath that reports through context. The application
    ''' is brought to the version of this program.
    ''' </summary>
    Friend Sub New(ByVal appPath As String, ByVal context As SectionHandler)
        ProjectPath = appPath
        Me.Context = context
        TargetVersion = SharedUtils.GetVersion()
        ' A data access backup ("OrdersAccess.vb.back") lies in the DataAccess folder or in the
        ' App_Code Data Access Layer and Business Layer folders; GetBackupTargetPath maps those
        ' by their class name. Its path may be written with either separator.
        HtmlTagRegex = New Regex("[\\/](DataAccess|Data Access Layer|Business Layer)[\\/][^\\/]+\.back$", RegexOptions.IgnoreCase)
        ' "OrdersAccess" gives the key "Orders", looked up in ReplacementTable.
        ReplacementKeyPattern = New Regex("\b(\w+?)Access\b")
    End Sub

#End Region

#Region "Migration"

    ''' <summary>
    ''' Loads the application's settings and runs every upgrade step, oldest first; each step
    ''' checks the application's version itself and does nothing for a newer one. At the end the
    ''' application carries this program's version, and what was done is in MigrationNotes.txt.
    ''' </summary>
    Friend Sub MigrateApplication()
        LoadApplicationSettings()
        ProjectVersion = AppInfoSettings.Current.GetVersionAsVersion()
        If Not NeedsMigration() Then
            Return
        End If
        LogMessage("Migrating " & ProjectPath & " from version " & ProjectVersion.ToString())
        AddImpersonationSettings()
        UpdateSignInControl()
        MigrateDataAccessFiles()
        MigrateRedirectUrlScripts()
        UpgradeFromOldVersion()
        MigrateProject()
        ProcessProjectFiles()
        UpgradeTableControlBase()
        UpgradeStep403()
        UpgradeStep404()
        UpgradeTo410()
        Upgrade()
        UpgradeScriptFile()
        UpgradeImagesAndValidation()
        UpgradeToVersion520()
        UpgradeToVersion521()
        UpgradeToVersion600()
        UpgradeLegacyFiles()
        RecordGenerationSettings()
        ' What a new application of its framework and page style has and the steps above took
        ' away (its project and solution files, its base page, its style sheets) is put back.
        ApplicationProjectBuilder.CopyTemplateProject()
        AppWizardUtils.CopyThemeFiles(ProjectPath, AppInfoSettings.Current.GetOptionString("Theme", Nothing, ""), False)
        AppWizardUtils.SetupAppThemeDirection(ProjectPath, AppInfoSettings.Current.GetOptionBoolean("RightToLeft", Nothing, False))
        AppInfoSettings.Current.SetOptionValue("Version", SharedUtils.GetVersionMajorMinorBuild(), Nothing)
        AppInfoSettings.Current.SaveAppSettings()
        LogMessage("Migrated " & ProjectPath & " to version " & TargetVersion.ToString())
        ' The notes the migration wizard's Finish step shows.
        File.WriteAllText(ProjectPath & MigrationNotesFileName, MigrationNotes.ToString(), System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Settings for an application whose AppInfo.xml cannot be read: its short name is the name
    ''' of its folder and its version the one the application states.
    ''' </summary>
    Friend Function CreateApplicationSettings() As AppInfoSettings
        Dim settings As AppInfoSettings = AppInfoSettings.GetApplicationSettings("")
        Dim shortName As String = New DirectoryInfo(ProjectPath).Name
        settings.SetOptionValue("Short_Name", shortName, Nothing)
        settings.SetOptionValue("Name", shortName, Nothing)
        settings.SetOptionValue("Version", DesignerContext.ReadApplicationVersion(ProjectPath).ToString(), Nothing)
        Return settings
    End Function

    ''' <summary>
    ''' Takes the settings of the old configuration file (ShortName.config, its appSettings
    ''' entries) into the application's settings.
    ''' </summary>
    Friend Sub MigrateApplicationConfig()
        Dim shortName As String = AppInfo.GetOptionString("Short_Name", Nothing, "")
        Dim configPath As String = SharedUtils.GetApplicationPath("", shortName & ".config")
        Dim config As New XmlDocument()
        config.Load(configPath)
        For Each entry As XmlElement In config.SelectNodes("//appSettings/add[@key]")
            AppInfo.SetOptionValue(entry.GetAttribute("key"), entry.GetAttribute("value"), Nothing)
            LogMessage("Migrated the setting " & entry.GetAttribute("key") & " of " & configPath)
        Next
    End Sub

    ''' <summary>
    ''' Moves the data access classes of the given tables aside to .back files (projects before
    ''' 4.0.0), so the next build writes them from the new templates and their custom code can be
    ''' taken over from the backups (CollectDataAccessBackups, GetBackupTargetPath). Both the
    ''' older names (OrdersAccess, OrdersSqlAccess) and the current ones (OrdersTable,
    ''' OrdersSqlTable, OrdersRecord) are moved, from the data access and business layer folders.
    ''' </summary>
    Friend Sub BackUpDataAccessClasses(ByVal tables As Schema.TableDefinition2())
        If tables Is Nothing Then
            Return
        End If
        Dim extension As String = GetCodeFileExtension()
        Dim folders() As String = {DesignerUtilities.GetDataAccessPath("", ""), DesignerUtilities.GetBusinessLayerPath("", "")}
        For Each table As Schema.TableDefinition2 In tables
            Dim tableName As String = table.GetTableName()
            Dim oldName As String = NameFormatter.convertStringToLegalNetObjectStringBackwardsCompatible(tableName)
            Dim classNames() As String = {oldName & "Access", oldName & "SqlAccess", NamingPolicy.GetTableAccessClassName(tableName), NamingPolicy.GetTableSqlAccessClassName(tableName), NamingPolicy.GetRecordClassName(tableName)}
            For Each folder As String In folders
                For Each className As String In classNames
                    Dim classFile As String = folder & "\" & className & extension
                    If File.Exists(classFile) Then
                        ReplaceFile(classFile, classFile & ".back", True)
                        LogRename(classFile, classFile & ".back")
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Adds the type-ahead settings to the search filters of every page (for projects before
    ''' 4.0.0), after the shared files have been copied.
    ''' </summary>
    Friend Sub AddSearchFilterTypeAhead()
        ApplySearchFilterDefinitions()
    End Sub

    ''' <summary>The data access classes of the application's tables, moved aside for 5.2.0 (see BackUpDataAccessClasses).</summary>
    Private Sub UpgradeTables()
        BackUpDataAccessClasses(DesignerContext.GetNonLinkedTables())
    End Sub

    ''' <summary>
    ''' Rewrites the application's code files that still use the data access classes of an older
    ''' release (5.2.0).
    ''' </summary>
    Private Sub MigrateCodeFiles()
        Dim files As New ArrayList(100)
        CollectMigrationFiles(files)
        For Each codeFile As String In files
            UpgradeSourceFile(codeFile)
        Next
    End Sub

    ''' <summary>The data access (entity) classes of every table, moved aside for 6.0.0 (see BackUpDataAccessClasses).</summary>
    Private Sub MigrateEntityFiles()
        UpgradeTables()
    End Sub

    ''' <summary>
    ''' Moves every page's controls code file aside to a .back file (6.0.0), so it is written
    ''' again by the next build.
    ''' </summary>
    Private Sub MigrateControlsFile()
        Dim extension As String = "vb"
        If AppInfoSettings.Current.GetCodeLanguageFromString() = System.Management.CodeLanguage.CSharp Then
            extension = "cs"
        End If
        For Each controlsFile As FileInfo In FileUtils.FindFiles(New DirectoryInfo(ProjectPath), "*.controls." & extension, True)
            BackupControlFile(controlsFile)
        Next
    End Sub

    ''' <summary>
    ''' Deletes the generated ".gen" code files of pages and controls, which the generator no
    ''' longer writes (projects before 4.2.0).
    ''' </summary>
    Private Sub RemoveObsoleteFiles()
        Dim extension As String = GetCodeFileExtension()
        If extension Is Nothing Then
            Return
        End If
        For Each genFile As FileInfo In FileUtils.FindFiles(New DirectoryInfo(ProjectPath), "*.gen*" & extension, True)
            If StringUtils.InvariantLCase(genFile.Name).EndsWith(".gen.aspx" & extension) OrElse _
               StringUtils.InvariantLCase(genFile.Name).EndsWith(".gen.ascx" & extension) OrElse _
               StringUtils.InvariantLCase(genFile.Name).EndsWith(".gen" & extension) Then
                DeleteFileIfExists(genFile.FullName, True)
            End If
        Next
    End Sub

    ''' <summary>Copies the project template's validation script into the application.</summary>
    Private Sub CopyValidationFiles()
        Dim templateScript As String = DesignerContext.GetProjectFileName() & "\ApplicationWebUIValidation.js"
        Dim targetScript As String = ProjectPath & "\ApplicationWebUIValidation.js"
        If File.Exists(templateScript) Then
            CopyFileForce(templateScript, targetScript, True)
            LogCopy(templateScript, targetScript)
        End If
    End Sub

    ''' <summary>
    ''' Whether the table of the control (its Table attribute) lets records be created, which a
    ''' copy button needs. A control without a table, or a table without a definition, allows it.
    ''' </summary>
    Private Function IsCopyAllowed(ByVal controlName As String, ByVal cd As ComponentDefinition) As Boolean
        Dim table As Schema.TableDefinition2 = GetControlTable(controlName, cd)
        If table Is Nothing Then
            Return True
        End If
        Return table(DefinitionDocument.DataSources.Database) OrElse table(DefinitionDocument.DataSources.User)
    End Function

    ''' <summary>As IsCopyAllowed, for deleting records.</summary>
    Private Function IsDeleteAllowed(ByVal controlName As String, ByVal cd As ComponentDefinition) As Boolean
        Dim table As Schema.TableDefinition2 = GetControlTable(controlName, cd)
        If table Is Nothing Then
            Return True
        End If
        Return table.CanDeleteRecords(DefinitionDocument.DataSources.Database) OrElse table.CanDeleteRecords(DefinitionDocument.DataSources.User)
    End Function

    Private Function GetControlTable(ByVal controlName As String, ByVal cd As ComponentDefinition) As Schema.TableDefinition2
        If Not cd.IsCompositorExisting(controlName) Then
            Return Nothing
        End If
        Dim control As ComponentAttributeGroup = cd.GetCompositor(controlName)
        If Not control.IsAttributePresent("Table") Then
            Return Nothing
        End If
        Return DesignerContext.LoadApplicationDefinition(control.GetAttribute("Table"), True)
    End Function

    ''' <summary>
    ''' baseName when cd has no compositor of that name, else baseName followed by the first
    ''' index from startIndex on that is free: with Button and Button1 taken, ("Button", 1) gives
    ''' Button2.
    ''' </summary>
    Private Function GetUniqueCompositorName(ByVal baseName As String, ByVal startIndex As Integer, ByVal cd As ComponentDefinition) As String
        Dim name As String = baseName
        Dim index As Integer = startIndex
        While cd.IsCompositorExisting(name)
            name = baseName & index.ToString()
            index += 1
        End While
        Return name
    End Function

    ''' <summary>
    ''' Puts a GEN:TEMPLATE element naming the template (its panel type, description and file)
    ''' first into node, the same tag InsertTemplateComment writes for headers, footers and
    ''' menus. Nothing is done without a template.
    ''' </summary>
    Private Sub ApplyTemplate(ByVal node As XmlElement, ByVal template As ButtonActionCatalog)
        If node Is Nothing OrElse template Is Nothing Then
            Return
        End If
        Dim ns As String = ImlParser.IsdXmlSerializer.NameSpaceUri
        Dim templateElement As XmlElement = node.OwnerDocument.CreateElement("GEN", "TEMPLATE", ns)
        Dim panel As PanelTemplate = TryCast(template, PanelTemplate)
        If panel IsNot Nothing Then
            templateElement.SetAttribute("TYPE", ns, panel.PanelType)
        End If
        templateElement.SetAttribute("DESCRIPTION", ns, template.Description)
        templateElement.SetAttribute("FILE", ns, template.FilePath)
        node.PrependChild(templateElement)
    End Sub

    ''' <summary>
    ''' Renames, in a code file of the application's language, the data access classes of an
    ''' older release ("OrdersAccess") to the table classes that replace them. Other files are
    ''' left alone; the file is written only when something changed.
    ''' </summary>
    Private Sub UpgradeSourceFile(ByVal filePath As String)
        Dim extension As String = GetCodeFileExtension()
        If extension Is Nothing OrElse Not filePath.EndsWith(extension, StringComparison.InvariantCultureIgnoreCase) OrElse Not File.Exists(filePath) Then
            Return
        End If
        Dim source As String = DesignerUtilities.ToDisplayPath(filePath)
        InitializeReplacementTable()
        Dim upgraded As String = source
        Dim keyMatch As Match = ReplacementKeyPattern.Match(source)
        Do While keyMatch.Success
            Dim key As String = keyMatch.Groups(1).Value
            If ReplacementTable.Contains(key) Then
                upgraded = Regex.Replace(upgraded, "\b" & Regex.Escape(key) & "Access\b", NameFormatter.FormatName(CStr(ReplacementTable(key))))
            End If
            keyMatch = keyMatch.NextMatch()
        Loop
        If upgraded <> source Then
            WriteFileText(filePath, upgraded, False)
            LogFileChanged(filePath)
        End If
    End Sub

    ''' <summary>
    ''' Maps the names each table's data access classes had in older releases (the table name as
    ''' an identifier, before "Access" or "SqlAccess") to the names of the classes that replace
    ''' them: OrdersAccess becomes OrdersTable and OrdersSqlAccess OrdersSqlTable, as
    ''' GetBackupTargetPath renames their files.
    ''' </summary>
    Private Sub InitializeReplacementTable()
        ReplacementTable = New Hashtable()
        Dim tables As Schema.TableDefinition2() = DesignerContext.GetNonLinkedTables()
        If tables Is Nothing Then
            Return
        End If
        For Each table As Schema.TableDefinition2 In tables
            Dim tableName As String = table.GetTableName()
            Dim oldName As String = NameFormatter.convertStringToLegalNetObjectStringBackwardsCompatible(tableName)
            ReplacementTable(oldName) = NamingPolicy.GetTableAccessClassName(tableName)
            ReplacementTable(oldName & "Sql") = NamingPolicy.GetTableSqlAccessClassName(tableName)
        Next
    End Sub

#End Region

End Class
End Namespace
