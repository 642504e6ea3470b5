' Creates and maintains a generated web application's files from template folders, by copying them
' and replacing literal token strings such as ProjectTemplate and ProjectNamespace with
' application values. CreateProject copies a template tree. RenameTemplateDirectories and
' ProcessTemplateFiles then rename its folders and hand each file to UpdateFile, which tokenizes,
' rewrites and renames it. ConvertCodeLanguage deletes the old language's files and reruns
' CreateProject, while CopyTemplateProject adds only the template files that are missing.
' Deployment projects come from SetupDeploymentProject or PrepareDeploymentFiles and are later
' adjusted by the Update methods. All members are Shared, and state passes only through files on
' disk and the designer settings.
Option Strict On
Option Explicit On 

Imports System.Management
Imports Microsoft.Win32
Imports BaseClasses.Utils
Imports System.Collections.Generic
Imports GalvaVik.DesignerUI.Editing

Namespace Designer
Friend Class ApplicationProjectBuilder

    ''' <summary>
    ''' Tokens are plain text, searched and replaced case-sensitively in template files and file
    ''' names. For example, a template file named ProjectTemplate.vbproj becomes Shop.vbproj when
    ''' the application short name is Shop, and ProjectNamespace inside code becomes the application
    ''' namespace.
    ''' </summary>
    Friend Const TemplateToken As String = "ProjectTemplate"
    Friend Const NamespaceToken As String = "ProjectNamespace"
    Friend Const VirtualDirToken As String = "ProjectVirtualDir"
    Friend Const ProjectGuidAttributeStart As String = "ProjectGuid=""{"
    Friend Const GuidClose As String = "}"
    Friend Const ProjectGuidToken As String = "ProjectGUID"
    Friend Const SolutionGuidToken As String = "ProjectSolutionGUID"
    Friend Const ProjectInstallerGuidToken As String = "ProjectInstallerGUID"
    Friend Const ProjectInstallerProductCodeToken As String = "ProjectInstallerProductCode"
    Friend Const ProjectInstallerPackageCodeToken As String = "ProjectInstallerPackageCode"
    Friend Const ProjectInstallerUpgradeCodeToken As String = "ProjectInstallerUpgradeCode"
    ''' <summary>
    ''' UpdateProjectSettings also compares the stored Web.config values against this literal, so a
    ''' key that still holds the token text counts as unset.
    ''' </summary>
    Friend Const EncryptionKeyToken As String = "ProjectEncryptionKey"
    Friend Const DirectoryToken As String = "ProjectDirectory"
    Friend Const IsdVersionToken As String = "ProjectISDVersion"
    Friend Const LocationToken As String = "ProjectLocation"
    Friend Const DeploymentToken As String = "ProjectDeployment"
    Friend Const InstallerToken As String = "ProjectInstaller"
    ''' <summary>
    ''' ReplaceDeploymentTokens fills these tokens, along with DeploymentToken, InstallerToken,
    ''' LocationToken, MyProjectNameToken, ProjectGUID and ProjectVirtualDir, in deployment and
    ''' installer templates. The ProjectInstaller* tokens above are handled by UpdateFile instead.
    ''' </summary>
    Friend Const DeploymentLocationToken As String = "DeploymentLocation"
    Friend Const InstallerLocationToken As String = "InstallerLocation"
    Friend Const DeploymentGuidToken As String = "DeploymentGUID"
    Friend Const InstallerGuidToken As String = "InstallerGUID"
    Friend Const MyProjectNameToken As String = "MyProjectName"
    Friend Const InstallerProductCodeToken As String = "InstallerProductCode"
    Friend Const InstallerPackageCodeToken As String = "InstallerPackageCode"
    Friend Const InstallerUpgradeCodeToken As String = "InstallerUpgradeCode"

    Friend Const BaseStylesLeftToRightFile As String = "BaseStyles.LeftToRight.css"
    Friend Const BaseStylesRightToLeftFile As String = "BaseStyles.RightToLeft.css"
    Friend Const BaseStylesFile As String = "BaseStyles.css"

    ''' <summary>
    ''' These placeholders appear in the VS2002/VS2003 template project files. ExtractProductVersion
    ''' and ExtractSchemaVersion locate them, and UpdateFile swaps them for 7.0.9466 and 1.0, or for
    ''' 7.10.3077 and 2.0.
    ''' </summary>
    Friend Const ProductVersionPlaceholder As String = "PRODUCT_VERSION_PLACEHOLDER"
    Friend Const SchemaVersionPlaceholder As String = "SCHEMA_VERSION_PLACEHOLDER"

    Friend Const SccProjectNameLine As String = "        SccProjectName"
    Friend Const SccProviderLine As String = "MSSCCI:Microsoft Visual SourceSafe"""

    ' Setup File Include Information

    Friend Const IncludeEndTag As String = "</Include>"
    Friend Const BuildActionPrefix As String = "BuildAction = "
    Friend Const ContentBuildAction As String = """Content"""
    Friend Const CompileBuildAction As String = """Compile"""
    Friend Const EmbeddedResourceBuildAction As String = """EmbeddedResource"""
    Friend Const NoneBuildAction As String = """None"""
    Friend Const SubTypePrefix As String = "SubType = "
    Friend Const AspxCodeBehindSubType As String = """ASPXCodeBehind"""
    Friend Const CodeSubType As String = """Code"""
    Friend Const RelPathPrefix As String = "RelPath = "
    Friend Const DependentUponPrefix As String = "DependentUpon = "

    ''' <summary>
    ''' The application directory under which the application theme folders will get created.
    ''' </summary>
    Friend Const ApplicationThemesFolder As String = "ApplicationThemes"
    ''' <summary>
    ''' The folder under the application directory that contains the dynamically linked libraries.
    ''' </summary>
    Friend Const BinFolder As String = "Bin"
    ''' <summary>
    ''' The folder under the application directory that contains the documentation.
    ''' </summary>
    Friend Const DocFolder As String = "doc"
    ''' <summary>
    ''' The folder under the Application_Project directory that contains the .SQL Script files.
    ''' </summary>
    Friend Const StoredProceduresFolder As String = "StoredProcedures"
    ''' <summary>
    ''' The folder under the application directory that contains the web references.
    ''' </summary>
    Friend Const WebReferencesFolder As String = "Web References"
    ''' <summary>
    ''' The folder under the application directory that contains FrontPage server extension files.
    ''' </summary>
    Friend Const VtiCnfFolder As String = "_vti_cnf"
    ''' <summary>
    ''' The folder under the application directory that contains the security test scripts.
    ''' </summary>
    Friend Const TestConfigurationFolder As String = "TestConfiguration"
    ''' <summary>
    ''' The folder under the application directory that contains the trouble shooting scripts.
    ''' </summary>
    Friend Const TroubleshootingFolder As String = "Troubleshooting"
    ''' <summary>
    ''' The folder under the application directory that contains global resources.
    ''' </summary>
    Friend Const AppGlobalResourcesFolder As String = "App_GlobalResources"
    ''' <summary>
    ''' The folder under the application directory that contains compilation results.
    ''' </summary>
    Friend Const TempFolder As String = "Temp"
    ''' <summary>
    ''' The folder under the application directory that contains code behind files.
    ''' </summary>
    Friend Const AppCodeFolder As String = "App_Code"
    ''' <summary>
    ''' The folder under the application directory that contains report files.
    ''' </summary>
    Friend Const ReportsFolder As String = "Reports"
    ''' <summary>
    ''' The DataAccess folder under App_code.
    ''' </summary>
    Friend Const DataAccessFolder As String = "DataAccess"
    ''' <summary>
    ''' The Data Access Layer folder under App_code/DataAccess.
    ''' </summary>
    Friend Const DataAccessLayerFolder As String = "Data Access Layer"
    ''' <summary>
    ''' The Business Layer folder under App_code/DataAccess.
    ''' </summary>
    Friend Const BusinessLayerFolder As String = "Business Layer"
    ''' <summary>
    ''' The CodeParser folder under App_code/DataAccess.
    ''' </summary>
    Friend Const CodeParserFolder As String = "CodeParser"
    ''' <summary>
    ''' The LanguageGrammar folder under App_code/DataAccess/DataAccess.
    ''' </summary>
    Friend Const LanguageGrammarFolder As String = "LanguageGrammar"
    ''' <summary>
    ''' The Styles folder under the Common\Application_Project directory.
    ''' </summary>
    Friend Const StylesFolder As String = "Styles"
    ''' <summary>
    ''' The Images folder under the Common\Application_Project directory.
    ''' </summary>
    Friend Const ImagesFolder As String = "Images"
    ''' <summary>
    ''' The Header and Footer folder under the Common\Application_Project directory.
    ''' </summary>
    Friend Const HeaderAndFooterFolder As String = "Header and Footer"
    ''' <summary>
    ''' The Shared folder under the Common\Application_Project directory.
    ''' </summary>
    Friend Const SharedFolder As String = "Shared"
    ''' <summary>
    ''' The Pages folder under the Common\Application_Project directory.
    ''' </summary>
    Friend Const PagesFolder As String = "Pages"
    ''' <summary>
    ''' The Menu Panels folder under the Common\Application_Project directory.
    ''' </summary>
    Friend Const MenuPanelsFolder As String = "Menu Panels"
    ''' <summary>
    ''' The Security folder under the Common\Application_Project directory.
    ''' </summary>
    Friend Const SecurityFolder As String = "Security"
    ''' <summary>
    ''' The Language folder under the Common\Application_Project directory.
    ''' </summary>
    Friend Const LanguageFolder As String = "Language"
    ''' <summary>
    ''' The Design Themes folder under the Common\Application_Project directory.
    ''' </summary>
    Friend Const DesignThemesFolder As String = "Design Themes"
    ''' <summary>
    ''' The Common folder under the Common\Application_Project directory.
    ''' </summary>
    Friend Const CommonFolder As String = "Common"
    ''' <summary>
    ''' The Thumbnails folder under the Common\Shared directory.
    ''' </summary>
    Friend Const ThumbnailsFolder As String = "Thumbnails"
    ''' <summary>
    ''' The "Code Customizations" folder under the Common\Application_Project directory.
    ''' </summary>
    Friend Const CodeCustomizationsFolder As String = "Code Customizations"
    ''' <summary>
    ''' The "Toolbox Controls" folder under the Common\Application_Project directory.
    ''' </summary>
    Friend Const ToolboxControlsFolder As String = "Toolbox Controls"
    ''' <summary>
    ''' The FCKeditor folder under the Common\Application_Project directory.
    ''' </summary>
    Friend Const FckEditorFolder As String = "FCKeditor"
    ''' <summary>
    ''' The AzManDemoStore folder under the Common\Application_Project directory.
    ''' </summary>
    Friend Const AzManDemoStoreFolder As String = "AzManDemoStore"
    ''' <summary>
    ''' The CodeGenerator relative path from the Templates folder.
    ''' </summary>
    Friend Const PageTemplatesPath As String = "CodeGenerator\PageTemplates"

#Region "Not Allowed File Extensions"

    ''' <summary>
    ''' Each extension is written without its dot and enclosed in square brackets, for example
    ''' [msi], and the entries follow one another with no separator.
    ''' </summary>
    Friend Const ExcludedExtensionsList As String = "[sln][vbproj][csproj][vdproj][webinfo][vsdisco][msi][bat][rsp][scc][old][back]"

#End Region

#Region "Tokenized Files"

    ''' <summary>
    ''' Each array lists extensions without the dot. UpdateFile passes them to
    ''' IsCorrectTypeTokenized so that the matching token is replaced only in files ending in one of
    ''' them. For example, ProjectGUID is replaced only in .vdproj and .sln files, and
    ''' ProjectEncryptionKey only in .config files.
    ''' </summary>
    Friend Shared VirtualDirExtensions() As String = New String() {"vdproj", "sln"}
    Friend Shared ProjectGuidExtensions() As String = New String() {"vdproj", "sln"}
    Friend Shared IsdVersionExtensions() As String = New String() {"js"}
    Friend Shared EncryptionKeyExtensions() As String = New String() {"config"}
    Friend Shared InstallerGuidExtensions() As String = New String() {"sln"}
    Private Shared SolutionGuidExtensions() As String = New String() {"sln"}

    Friend Shared ProductCodeExtensions() As String = New String() {"vdproj"}
    Friend Shared PackageCodeExtensions() As String = New String() {"vdproj"}
    Friend Shared UpgradeCodeExtensions() As String = New String() {"vdproj"}
    Friend Shared DirectoryExtensions() As String = New String() {"vdproj"}

#End Region

#Region "Create"

#Region "Deployment and Installer Project"

    ''' <summary>
    ''' ToString on these values also gives folder names, such as bin\VS2005 or bin\VS2008, used
    ''' when locating BaseClasses.dll and MySql.Data.dll. CreateProject and CopyTemplateProject
    ''' treat VS2005 and VS2008 as formats whose template has no project file needing version
    ''' placeholders.
    ''' </summary>
    Friend Enum ProjectFileFormatValue
        VS2002 = 0
        VS2003 = 1
        VS2005 = 2
        VS2008 = 3
    End Enum

#End Region

#End Region

#Region "Create Application Methods"

    ''' <summary>
    ''' Validates the inputs, then copies the whole template into appDir, renames template-named
    ''' folders, and tokenizes and renames every file. The three GUIDs are generated once here, so
    ''' every file that receives ProjectGUID, ProjectSolutionGUID or ProjectEncryptionKey gets the
    ''' same value. The copy happens only when CollectReadOnlyFiles finds no read-only file in
    ''' appDir; otherwise nothing is copied and an exception is thrown.
    ''' </summary>
    Friend Shared Sub CreateProject(ByVal appShortName As String, ByVal appNamespace As String, ByVal language As System.Management.CodeLanguage, ByVal projectStyle As ProjectFileFormatValue, ByVal appDir As String, ByVal templateDir As String)
        If appShortName Is Nothing OrElse appShortName.Trim = "" Then
            Throw New Exception("The application short name was not specified.")
        End If

        If (appNamespace Is Nothing OrElse appNamespace.Trim = "") Then
            Throw New Exception("The application namespace was not specified.")
        End If

        If (appDir Is Nothing OrElse appDir.Trim = "") Then
            Throw New Exception("The target application directory cannot be nothing.")
        End If
        ' appDir is created before templateDir is checked, so a missing template still leaves an
        ' empty appDir behind.
        If Not System.IO.Directory.Exists(appDir) Then
            System.IO.Directory.CreateDirectory(appDir)
        End If

        If Not System.IO.Directory.Exists(templateDir) Then
            Throw New Exception("The template application directory [" & templateDir & "] does not exist.")
        End If

        Dim writeProtectedFiles As List(Of String)

        Dim newTemplateProjectFile As String
        Dim productString As String = Nothing
        Dim schemaString As String = Nothing
        Dim projectVersionString As String = Nothing
        Dim schemaVersionString As String = Nothing

        ' Guid.ToString gives the 36-character hyphenated form without braces, so any braces come
        ' from the template text around the token.
        Dim projectGUID As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid().ToString)

        Dim solutionGUID As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)

        Dim encryptionKey As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)

        ' Only the VS2002 and VS2003 formats use a template project file with version
        ' placeholders. For VS2005 and VS2008 all four version strings stay Nothing, and
        ' UpdateFile then skips its placeholder step because productString is Nothing.
        If projectStyle <> ProjectFileFormatValue.VS2005 AndAlso projectStyle <> ProjectFileFormatValue.VS2008 Then
            ' project file and folder info
            newTemplateProjectFile = templateDir & "\" & TemplateToken & "." & DesignerUtilities.GetProjectExtension(language)


            If Not System.IO.File.Exists(newTemplateProjectFile) Then
                Throw New Exception("The template project file [" & newTemplateProjectFile & "] does not exist.")
            End If

            Dim projectFile As String = appDir & "\" & appShortName & "." & DesignerUtilities.GetProjectExtension(language)
            BaseClasses.Utils.FileUtils.SetFileReadOnly(newTemplateProjectFile, False)

            Dim newProjectFileC As String = DesignerUtilities.ToDisplayPath(newTemplateProjectFile)

            ' Both values go to UpdateFile, which replaces them in .vbproj and .csproj files with
            ' the version strings chosen below.
            productString = ExtractProductVersion(newProjectFileC)
            schemaString = ExtractSchemaVersion(newProjectFileC)

            ' The version numbers follow the current framework setting read by
            ' GetProjectFileFormat, not the projectStyle argument. VS2002 gives 7.0.9466 with
            ' schema 1.0, and any other result gives 7.10.3077 with schema 2.0.
            If GetProjectFileFormat() = ProjectFileFormatValue.VS2002 Then
                projectVersionString = "7.0.9466"
                schemaVersionString = "1.0"
            Else
                projectVersionString = "7.10.3077"
                schemaVersionString = "2.0"
            End If

        End If

        'make sure nothing in the target project is marked as read-only
        writeProtectedFiles = MigrationHelpers.CollectReadOnlyFiles(appDir, True, False, True, "save")

        ' If we have any read only files we're not going to do anything here.
        ' Currently this is only called with a new target directory so it
        ' will normally not have any read-only files.
        If writeProtectedFiles Is Nothing OrElse writeProtectedFiles.Count = 0 Then
            ' Copy the template files to the application directory
            FileUtils.CopyDirectory(templateDir, appDir, True, True)
        Else
            Throw New Exception("The target application directory is write protected.")
        End If

        ' The template's deployment solution and project are removed right after the copy, so they
        ' are neither tokenized nor renamed here. SetupDeploymentProject copies files with the
        ' same two names from the template when a deployment project is needed.
        Dim newSetupProject As String = appDir & "\" & "ProjectTemplate Deployment.sln"
        Dim newDeploymentProject As String = appDir & "\" & "ProjectTemplate Deployment.vdproj"

        If System.IO.File.Exists(newSetupProject) Then
            System.IO.File.Delete(newSetupProject)
        End If

        If System.IO.File.Exists(newDeploymentProject) Then
            System.IO.File.Delete(newDeploymentProject)
        End If

        ' Renames the template folders in the application directory
        RenameTemplateDirectories(appShortName, appDir)

        ' Tokenize and rename the project files
        ProcessTemplateFiles(appShortName, appNamespace, appDir, Nothing, projectGUID, solutionGUID, encryptionKey, productString, projectVersionString, schemaString, schemaVersionString, Nothing)

        ' update the assemblyinfo file in the new project to have
        '      an appropriate Product and Copyright value.

        Dim asminfo As ProjectModel = New ProjectModel(System.IO.Path.Combine(appDir, "AssemblyInfo." & DesignerUtilities.GetCodeLanguageExtension(language)))
        asminfo.Product = appShortName
        asminfo.Copyright = "Copyright © " & System.DateTime.Now.ToString("yyyy") & ". All rights reserved."
        asminfo.SaveChanges()

    End Sub

    ''' <summary>
    ''' Switches an existing application from currentCodeLanguage to language. It deletes the old
    ''' language's files, regenerates the project from newTemplateDir through CreateProject, and
    ''' then flips the language attributes in Web.config. It returns at once when the two languages
    ''' match. Every failure surfaces as an exception with the message "Unable to change application
    ''' code language.", and any other original error is kept as the inner exception.
    ''' </summary>
    Friend Shared Sub ConvertCodeLanguage(ByVal appShortName As String, ByVal appNamespace As String, ByVal appDir As String, ByVal currentCodeLanguage As System.Management.CodeLanguage, ByVal oldTemplateDir As String, ByVal language As System.Management.CodeLanguage, ByVal newTemplateDir As String, ByVal progressForm As BuildProgressForm)

        If currentCodeLanguage = language Then
            Return
        End If
        ' Len and Trim treat Nothing as an empty string, so a missing value fails these checks
        ' instead of raising NullReferenceException. oldTemplateDir may be empty, but if it is
        ' given it must exist.
        If Len(Trim(appShortName)) < 1 Then
            Throw New ArgumentNullException("appName")
        End If
        If Len(Trim(appNamespace)) < 1 Then
            Throw New ArgumentNullException("appNameSpace")
        End If
        If Len(Trim(appDir)) < 1 Then
            Throw New ArgumentNullException("appDir")
        End If
        If Not System.IO.Directory.Exists(appDir) Then
            Throw New ArgumentException("Application directory does not exist.", "appDir")
        End If
        If Len(Trim(oldTemplateDir)) >= 1 Then
            If Not System.IO.Directory.Exists(oldTemplateDir) Then
                Throw New ArgumentException("The old ProjectTemplate directory does not exist.", "oldTemplateDir")
            End If
        End If
        If Len(Trim(newTemplateDir)) < 1 Then
            Throw New ArgumentNullException("newTemplateDir")
        End If
        If Not System.IO.Directory.Exists(newTemplateDir) Then
            Throw New ArgumentException("The new ProjectTemplate directory does not exist.", "newTemplateDir")
        End If

        ' For .NET 2.0 and 3.5 the blocks guarded by this value are skipped, so only code files
        ' are collected for deletion. For earlier frameworks the .sln, the project file with its
        ' companions, and the .vdproj files are collected too.
        Dim whichFramework As DesignerSettings.WhichFrameworkVersion = _
            AppInfoSettings.Current.GetFrameworkFromString()

        Try
            Dim newTemplateProjectFile As String
            If whichFramework <> DesignerSettings.WhichFrameworkVersion.Framework35 _
                AndAlso whichFramework <> DesignerSettings.WhichFrameworkVersion.Framework20 Then

                newTemplateProjectFile = newTemplateDir & "\" & TemplateToken & "." & DesignerUtilities.GetProjectExtension(language)

                If Not System.IO.File.Exists(newTemplateProjectFile) Then
                    Throw New Exception("The template project file [" & _
                        newTemplateProjectFile & "] does not exist.")
                End If
            End If

            Dim currentSolutionFile As String = Nothing
            Dim currentProjectFile As String = Nothing
            Dim newProjectFile As String
            If whichFramework <> DesignerSettings.WhichFrameworkVersion.Framework35 _
                AndAlso whichFramework <> DesignerSettings.WhichFrameworkVersion.Framework20 Then

                currentSolutionFile = _
                    System.IO.Path.Combine(appDir, appShortName & ".sln")
                currentProjectFile = _
                    System.IO.Path.Combine(appDir, appShortName & "." & DesignerUtilities.GetProjectExtension(currentCodeLanguage))
                newProjectFile = _
                    System.IO.Path.Combine(appDir, appShortName & "." & DesignerUtilities.GetProjectExtension(language))
            End If

            Dim webConfigFile As String = _
                System.IO.Path.Combine(appDir, "Web.config")

            Dim webConfigText As String

            ' The Web.config text is read before anything is deleted or copied. The file written
            ' below is therefore the application's previous Web.config with only its language
            ' values changed, and it replaces any Web.config that the template copy in
            ' CreateProject wrote.
            webConfigText = DesignerUtilities.ToDisplayPath(webConfigFile)

            Dim filesList As New ArrayList()

            If whichFramework <> DesignerSettings.WhichFrameworkVersion.Framework35 _
                AndAlso whichFramework <> DesignerSettings.WhichFrameworkVersion.Framework20 AndAlso _
                System.IO.File.Exists(currentSolutionFile) Then

                filesList.Add(New System.IO.FileInfo(currentSolutionFile))
            End If

            If whichFramework <> DesignerSettings.WhichFrameworkVersion.Framework35 _
                AndAlso whichFramework <> DesignerSettings.WhichFrameworkVersion.Framework20 Then

                ' The search pattern is the project file name followed by *, for example
                ' Shop.vbproj*.
                filesList.AddRange(FileUtils.FindFiles( _
                    New System.IO.DirectoryInfo(appDir), _
                    System.IO.Path.GetFileName(currentProjectFile) & "*", False))
            End If

            ' Code files are selected by the old language's code extension, for example *.vb when
            ' converting from VB to C#.
            filesList.AddRange(FileUtils.FindFiles( _
                New System.IO.DirectoryInfo(appDir), _
                "*." & DesignerUtilities.GetCodeLanguageExtension(currentCodeLanguage), True))

            If whichFramework <> DesignerSettings.WhichFrameworkVersion.Framework35 _
                AndAlso whichFramework <> DesignerSettings.WhichFrameworkVersion.Framework20 Then

                filesList.AddRange(FileUtils.FindFiles( _
                    New System.IO.DirectoryInfo(appDir), _
                    "*.vdproj", False))
            End If

            Dim writeProtectedFiles As New List(Of String)()

            ' Every collected file is checked before any file is deleted, so a single file that
            ' fails CheckIfSaveSuccess stops the conversion with nothing removed.
            For Each file As System.IO.FileInfo In filesList
                If Not MigrationHelpers.CheckIfSaveSuccess( _
                    file.FullName, False, False, "saved") Then

                    writeProtectedFiles.Add(file.FullName)
                End If
            Next

            ' The user is told through MessageHub which files blocked the change, then the
            ' exception is thrown. The catch below rethrows it unchanged because its message
            ' matches.
            If writeProtectedFiles.Count > 0 Then
                Dim errorMessage As String
                errorMessage = "GalvaVik Designer is unable to change your application’s code language:" & ControlChars.NewLine
                errorMessage &= MigrationHelpers.BuildReadOnlyFilesPrompt( _
                    writeProtectedFiles, _
                    "Open the Application Wizard and change your application's code language again", "delete", -1)
                MessageHub.PostMessage(MessageHub.MessageLevel.Information, errorMessage, MessageHub.MessagePriority.Normal, True)
                writeProtectedFiles.Clear()
                Throw New Exception("Unable to change application code language.")
            End If

            ' Read-only files have the flag cleared first, because FileInfo.Delete fails on
            ' read-only files. Each deletion is then reported to progressForm.
            For Each file As System.IO.FileInfo In filesList
                Dim fileName As String = file.FullName
                If file.Exists AndAlso (file.Attributes And System.IO.FileAttributes.ReadOnly) > 0 Then
                    FileUtils.SetFileReadOnly(file.FullName, False)
                End If
                file.Delete()
                Dim message As StatusMessageEventArgs
                message = New StatusMessageEventArgs(String.Format("Deleted {0}", fileName), MessageHub.MessageLevel.Success, MessageHub.MessagePriority.Normal)
                progressForm.HandleBuildStep(message, BuildProgressForm.Increment.None)
            Next

            ' project file and folder info
            ' Copies the new template files into the application directory
            CreateProject(appShortName, appNamespace, language, GetProjectFileFormat(), appDir, newTemplateDir)

            Dim newWebConfigText As String

            newWebConfigText = webConfigText
            ' Every ="cs" becomes ="vb", or the reverse, for example x="cs" turns into x="vb". Any
            ' other target language leaves the text as it was.
            Select Case language
                Case System.Management.CodeLanguage.VB
                    newWebConfigText = newWebConfigText.Replace("=""cs""", "=""vb""")
                Case System.Management.CodeLanguage.CSharp
                    newWebConfigText = newWebConfigText.Replace("=""vb""", "=""cs""")
            End Select

            ' If Web.config cannot be saved, the user is informed and the conversion still
            ' completes; the Updated status is reported either way.
            If MigrationHelpers.CheckIfSaveSuccess(webConfigFile, False, True, "saved") Then
                SharedUtils.WriteTextFile(webConfigFile, newWebConfigText, False, True)
            Else
                MessageHub.PostMessage(MessageHub.MessageLevel.Information, "GalvaVik Designer is unable to modify Web.Config", MessageHub.MessagePriority.Normal, True)
            End If
            Dim message2 As StatusMessageEventArgs
            message2 = New StatusMessageEventArgs(String.Format("Updated {0}", webConfigFile), MessageHub.MessageLevel.Success, MessageHub.MessagePriority.Normal)
            progressForm.HandleBuildStep(message2, BuildProgressForm.Increment.None)

        Catch ex As Exception
            ' Callers always see a single message: the write-protected case above passes through
            ' as it is, and any other error becomes the inner exception of a new one.
            If ex.Message = "Unable to change application code language." Then
                Throw ex
            Else
                Throw New Exception("Unable to change application code language.", ex)
            End If
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' ProjectGuidAttributeStart is 14 characters long and ends with the opening brace. For
    ''' ProjectGuid="{1A2B-...}", strt lands on "1" and stop_ on the closing brace, so the result
    ''' has no braces. Without the attribute the result is Nothing.
    ''' </summary>
    Friend Shared Function ExtractProjectGuid(ByVal newProjectFile As String) As String
        Dim strt As Integer

        strt = newProjectFile.IndexOf(ProjectGuidAttributeStart, StringComparison.InvariantCulture)
        If strt < 0 Then
            Return Nothing
        End If
        strt = strt + ProjectGuidAttributeStart.Length

        ' A ProjectGuid="{ with no later closing brace makes stop_ equal -1, and Substring then
        ' throws.
        Dim stop_ As Integer = newProjectFile.IndexOf(GuidClose, strt, StringComparison.InvariantCulture)

        Return newProjectFile.Substring(strt, stop_ - strt)
    End Function

    ''' <summary>
    ''' Returns the PRODUCT_VERSION_PLACEHOLDER text exactly as found, because the end is the start
    ''' plus the placeholder's length. On success the result therefore equals the constant. Text
    ''' without the placeholder gives a start of -1, and Substring throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Function ExtractProductVersion(ByVal newProjectFile As String) As String
        Dim strt As Integer
        Dim stop_ As Integer

        strt = newProjectFile.IndexOf(ProductVersionPlaceholder, StringComparison.InvariantCulture)
        stop_ = strt + ProductVersionPlaceholder.Length
        Return newProjectFile.Substring(strt, stop_ - strt)
    End Function

    ''' <summary>
    ''' Works the same way as ExtractProductVersion, for SCHEMA_VERSION_PLACEHOLDER.
    ''' </summary>
    Friend Shared Function ExtractSchemaVersion(ByVal newProjectFile As String) As String
        Dim strt As Integer
        Dim stop_ As Integer

        strt = newProjectFile.IndexOf(SchemaVersionPlaceholder, StringComparison.InvariantCulture)
        stop_ = strt + SchemaVersionPlaceholder.Length
        Return newProjectFile.Substring(strt, stop_ - strt)
    End Function

    ''' <summary>
    ''' Walks the tree under directory depth first and renames every folder whose path contains
    ''' ProjectTemplate, replacing each occurrence with appShortName; for example,
    ''' App\ProjectTemplate.Web becomes App\Shop.Web. Recursion continues into the renamed path, so
    ''' child folders are visited under their new parent name. Matching is case-sensitive. If a
    ''' folder with the new name already exists, Directory.Move throws and the walk stops.
    ''' </summary>
    Private Shared Sub RenameTemplateDirectories(ByVal appShortName As String, ByVal directory As String)
        Dim subDirectories() As String = System.IO.Directory.GetDirectories(directory)
        Dim subDirectory As String
        Dim newDirectory As String

        For Each subDirectory In subDirectories
            newDirectory = subDirectory
            If newDirectory.IndexOf(TemplateToken, StringComparison.InvariantCulture) > 0 Then
                newDirectory = newDirectory.Replace(TemplateToken, appShortName)
                System.IO.Directory.Move(subDirectory, newDirectory)
            End If
            RenameTemplateDirectories(appShortName, newDirectory)
        Next
    End Sub

#Region "Update Methods"

    ''' <summary>
    ''' Tokenizes and renames each file in filesCollection. When filesCollection is Nothing, it uses
    ''' every non-hidden, non-system file under appDir instead. One installer GUID and one product,
    ''' package and upgrade code are generated per call, so all files handled in one call share
    ''' them. If any file fails CheckIfSaveSuccess, an OverwriteForm lists those files, sorted with
    ''' duplicates removed.
    ''' </summary>
    Friend Shared Sub ProcessTemplateFiles(ByVal appShortName As String, ByVal appNamespace As String, ByVal appDir As String, ByVal virtualDir As String, ByVal projectGUID As String, ByVal solutionGUID As String, ByVal encryptionKey As String, ByVal productString As String, ByVal projectVersionString As String, ByVal schemaString As String, ByVal schemaVersionString As String, ByVal filesCollection As ArrayList)

        Dim files As ArrayList
        If Not IsNothing(filesCollection) Then
            files = filesCollection
        Else
            files = New ArrayList(100)
            ' Get all of the files
            BuildFileList(appDir, files, False)
        End If

        Dim newGUID As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)
        Dim installerGUID As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)
        Dim productCode As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)
        Dim packageCode As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)
        Dim upgradeCode As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)

        Dim writeProtectedFiles As New List(Of String)()
        For Each file As String In files
            If Not MigrationHelpers.CheckIfSaveSuccess(file, False, False, "saved") Then
                writeProtectedFiles.Add(file)
            End If
        Next
        Dim selection As DialogResult = DialogResult.Yes
        If (Not writeProtectedFiles Is Nothing) AndAlso writeProtectedFiles.Count > 0 Then
            Dim savedFiles() As String = MigrationHelpers.BuildFileLockMessageLines("modify")

            MigrationHelpers.SortAndRemoveDuplicates(writeProtectedFiles)
            Dim strings() As String = {"Overwrite", "No", ""}
            Dim defaultReadOnlySelections As New ActivationOptions(strings)
            Dim queryDialog As New OverwriteForm(savedFiles(0), savedFiles(1), writeProtectedFiles, "Save Changes?", defaultReadOnlySelections)
            selection = queryDialog.ShowDialog()
            ' Only DialogResult.No stops here, before any file is changed. Any other result,
            ' Cancel included, goes on to process every file.
            If selection = DialogResult.No Then
                Return
            End If
        End If

        ' automatic is True, so a renamed file replaces an existing file that already has the
        ' target name.
        For Each file As String In files
            UpdateFile(file, appShortName, appNamespace, appDir, virtualDir, projectGUID, solutionGUID, encryptionKey, productString, projectVersionString, schemaString, schemaVersionString, installerGUID, productCode, packageCode, upgradeCode, True)
        Next

    End Sub

    ''' <summary>
    ''' Replaces every occurrence of token in seg, but only when file ends case-sensitively with one
    ''' of the extensions in tokenizeMe (".sln" for {"sln"}) and the token occurs in originalText.
    ''' The test uses the unmodified original text, so earlier replacements in seg do not affect it.
    ''' haveChanged is only ever set to True, so the caller's flag accumulates across calls.
    ''' StringBuilder.Replace edits seg in place and returns it, so the returned builder is the same
    ''' object.
    ''' </summary>
    Private Shared Function IsCorrectTypeTokenized(ByVal tokenizeMe() As String, ByVal file As String, ByVal originalText As String, ByVal seg As System.Text.StringBuilder, ByVal token As String, ByVal replacement As String, ByRef haveChanged As Boolean) As System.Text.StringBuilder
        Dim proceed As Boolean = False

        For Each fileExtension As String In tokenizeMe
            If file.EndsWith("." & fileExtension) Then
                proceed = True
            End If
        Next

        If proceed AndAlso originalText.IndexOf(token, StringComparison.InvariantCulture) > 0 Then
            haveChanged = True
            Return seg.Replace(token, replacement)

        End If

        Return seg
    End Function

    ''' <summary>
    ''' Applies all tokens to one file, writes it back only if something changed, and then renames
    ''' it when its name contains ProjectTemplate. automatic decides what happens on a name clash:
    ''' True deletes the existing target and moves this file onto it, and False deletes this file
    ''' and keeps the target. Files with the skipped extensions, and files outside the accepted
    ''' folders, are left as they are and not renamed.
    ''' </summary>
    Friend Shared Sub UpdateFile(ByVal file As String, ByVal appShortName As String, ByVal appNamespace As String, ByVal appDir As String, ByVal virtualDir As String, ByVal projectGUID As String, ByVal solutionGUID As String, ByVal encryptionKey As String, ByVal productString As String, ByVal projectVersionString As String, ByVal schemaString As String, ByVal schemaVersionString As String, ByVal installerGUID As String, ByVal productCode As String, ByVal packageCode As String, ByVal upgradeCode As String, ByVal automatic As Boolean)
        ' files we just skip
        Select Case System.IO.Path.GetExtension(file).ToLower
            ' The extension is lower-cased first, so Logo.GIF is skipped too.
            Case ".dll" : Return
            Case ".scc" : Return
            Case ".gif" : Return
            Case ".mdb" : Return
            Case ".pdb" : Return
        End Select

        ' Compared with the separators of this system, whichever the folder was typed with.
        Dim filePath As String = SharedUtils.JoinPath(file)
        Dim appPath As String = SharedUtils.JoinPath(appDir)
        ' A file is processed when its folder starts with the App_Code path under appDir, at any
        ' depth. It is also processed when its path starts with the Header and Footer, Language,
        ' Shared, Styles or Troubleshooting path, or when it sits directly in appDir. For example,
        ' appDir\Images\logo.png returns here untouched. All comparisons ignore case.
        If Not System.IO.Path.GetDirectoryName(filePath).StartsWith(SharedUtils.JoinPath(appPath, AppCodeFolder), StringComparison.InvariantCultureIgnoreCase) Then
            If Not filePath.StartsWith(SharedUtils.JoinPath(appPath, HeaderAndFooterFolder), StringComparison.InvariantCultureIgnoreCase) Then
                If Not filePath.StartsWith(SharedUtils.JoinPath(appPath, LanguageFolder), StringComparison.InvariantCultureIgnoreCase) Then
                    If Not filePath.StartsWith(SharedUtils.JoinPath(appPath, SharedFolder), StringComparison.InvariantCultureIgnoreCase) Then
                        If Not filePath.StartsWith(SharedUtils.JoinPath(appPath, StylesFolder), StringComparison.InvariantCultureIgnoreCase) Then
                            If Not filePath.StartsWith(SharedUtils.JoinPath(appPath, TroubleshootingFolder), StringComparison.InvariantCultureIgnoreCase) Then
                                If Not System.IO.Path.GetDirectoryName(filePath).Equals(appPath, StringComparison.InvariantCultureIgnoreCase) Then
                                    'Root Level of Project
                                    Return
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' files that we tokenize
        BaseClasses.Utils.FileUtils.SetFileReadOnly(file, False)

        Dim originalText As String
        ' originalText is the file's text as returned by ToDisplayPath. All the token tests below
        ' look at this unmodified copy, while the replacements go into seg.
        originalText = DesignerUtilities.ToDisplayPath(file)

        ' files that we modify
        Dim seg As System.Text.StringBuilder
        Dim proceed As Boolean

        seg = New System.Text.StringBuilder(originalText)
        proceed = False

        'Tokenize project (.csproj or .vbproj) files
        Dim path, extension, fileName As String

        path = System.IO.Path.GetDirectoryName(file)
        fileName = System.IO.Path.GetFileName(file)

        ' The extension is everything after the first dot, lower-cased. ProjectTemplate.vbproj
        ' gives vbproj, but a name such as My.App.vbproj gives app.vbproj and so skips the version
        ' step.
        extension = fileName.Substring(fileName.IndexOf(".", StringComparison.InvariantCulture) + 1).ToLower(System.Globalization.CultureInfo.InvariantCulture)
        If extension = "vbproj" Or extension = "csproj" Then
            ' This is set only for VS2002/VS2003 templates. The placeholder strings are swapped
            ' for the version numbers, for example PRODUCT_VERSION_PLACEHOLDER becomes 7.10.3077.
            If Not IsNothing(productString) AndAlso originalText.IndexOf(productString, StringComparison.InvariantCulture) > 0 Then
                seg = seg.Replace(productString, projectVersionString)
                proceed = True
            End If
            If Not IsNothing(productString) AndAlso originalText.IndexOf(schemaString, StringComparison.InvariantCulture) > 0 Then
                seg = seg.Replace(schemaString, schemaVersionString)
                proceed = True
            End If
        End If

        'Tokenize other files
        If originalText.IndexOf(TemplateToken, StringComparison.InvariantCulture) > 0 Then
            seg = seg.Replace(TemplateToken, appShortName)
            proceed = True
        End If

        If originalText.IndexOf(NamespaceToken, StringComparison.InvariantCulture) > 0 Then
            seg = seg.Replace(NamespaceToken, appNamespace)
            proceed = True
        End If

        '------------
        ' only files that we tokenize
        seg = IsCorrectTypeTokenized(VirtualDirExtensions, file, originalText, seg, VirtualDirToken, virtualDir, proceed)

        ' The value from GetVersionMajorMinorBuild replaces ProjectISDVersion only in .js files.
        Dim ISDVersion As String = SharedUtils.GetVersionMajorMinorBuild()

        seg = IsCorrectTypeTokenized(IsdVersionExtensions, file, originalText, seg, IsdVersionToken, ISDVersion, proceed)

        seg = IsCorrectTypeTokenized(ProjectGuidExtensions, file, originalText, seg, ProjectGuidToken, projectGUID, proceed)

        ' An empty or Nothing solutionGUID skips the solution token and leaves it in the file.
        ' SetupDeploymentProject passes "" this way.
        If Not String.IsNullOrEmpty(solutionGUID) Then
            seg = IsCorrectTypeTokenized(SolutionGuidExtensions, file, originalText, seg, SolutionGuidToken, solutionGUID, proceed)
        End If

        ' ProjectEncryptionKey is filled only in .config files. CreateProject and
        ' CopyTemplateProject pass a fresh GUID, and SetupDeploymentProject passes an empty
        ' string.
        seg = IsCorrectTypeTokenized(EncryptionKeyExtensions, file, originalText, seg, EncryptionKeyToken, encryptionKey, proceed)

        ' ProcessTemplateFiles supplies these four installer values. CopyTemplateProject passes
        ' empty strings for all four, so any such token in a file it copies is replaced with an
        ' empty string.
        seg = IsCorrectTypeTokenized(InstallerGuidExtensions, file, originalText, seg, ProjectInstallerGuidToken, installerGUID, proceed)

        seg = IsCorrectTypeTokenized(ProductCodeExtensions, file, originalText, seg, ProjectInstallerProductCodeToken, productCode, proceed)

        seg = IsCorrectTypeTokenized(PackageCodeExtensions, file, originalText, seg, ProjectInstallerPackageCodeToken, packageCode, proceed)

        seg = IsCorrectTypeTokenized(UpgradeCodeExtensions, file, originalText, seg, ProjectInstallerUpgradeCodeToken, upgradeCode, proceed)

        ' Backslashes are doubled for .vdproj text, so C:\Apps\Shop is written as C:\\Apps\\Shop.
        seg = IsCorrectTypeTokenized(DirectoryExtensions, file, originalText, seg, DirectoryToken, appDir.Replace("\", "\\"), proceed)

        'write to disk only if the file has changed
        If proceed Then
            BaseClasses.Utils.FileUtils.SetFileReadOnly(file, False)
            SharedUtils.WriteTextFile(file, seg.ToString, False, True)
        End If

        ' Rename file
        If fileName.IndexOf(TemplateToken, StringComparison.InvariantCulture) >= 0 Then
            Dim newFileName As String = fileName.Replace(TemplateToken, appShortName)
            Dim newFile As String = System.IO.Path.Combine(path, newFileName)
            If System.IO.File.Exists(newFile) Then
                If automatic Then
                    If MigrationHelpers.TryDeleteFile(newFile, False, True) Then
                        MigrationHelpers.TryMoveFile(file, newFile, False, True)
                    End If

                Else
                    MigrationHelpers.TryDeleteFile(file, False, True)
                End If
            Else
                MigrationHelpers.TryMoveFile(file, newFile, False, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes sure the EncryptionKey and EncryptionIV settings in Web.config hold real values. Each
    ''' one that is missing, empty or still the literal ProjectEncryptionKey is set to the same
    ''' freshly generated upper-case GUID, and the editor is then saved. An exception anywhere skips
    ''' the remaining steps and is swallowed.
    ''' </summary>
    Friend Shared Sub UpdateProjectSettings()
        Try
            Dim webConfig As New WebConfigEditor()
            Dim encryptionKey As AppSettingsItem
            encryptionKey = webConfig.GetSetting(BaseClasses.Configuration.ApplicationSettings.ConfigurationKey.EncryptionKey)
            Dim guid As String = ""
            guid = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)

            If encryptionKey Is Nothing OrElse encryptionKey.Value = "" OrElse encryptionKey.Value = EncryptionKeyToken Then
                encryptionKey = webConfig.GetSetting(BaseClasses.Configuration.ApplicationSettings.ConfigurationKey.Name)
                If Not guid Is Nothing OrElse guid.Trim <> "" Then
                    webConfig.SetSetting(BaseClasses.Configuration.ApplicationSettings.ConfigurationKey.EncryptionKey, guid)
                ElseIf Not encryptionKey Is Nothing Then
                    webConfig.SetSetting(BaseClasses.Configuration.ApplicationSettings.ConfigurationKey.EncryptionKey, encryptionKey.Value)
                End If
            End If

            encryptionKey = webConfig.GetSetting(BaseClasses.Configuration.ApplicationSettings.ConfigurationKey.EncryptionIV)
            If encryptionKey Is Nothing OrElse encryptionKey.Value = "" OrElse encryptionKey.Value = EncryptionKeyToken Then
                If Not guid Is Nothing OrElse guid.Trim <> "" Then
                    webConfig.SetSetting(BaseClasses.Configuration.ApplicationSettings.ConfigurationKey.EncryptionIV, guid)
                End If
            End If
            webConfig.Save(False)
        Catch ex As Exception
            ' if we get some kind of exception then we just don't save the settings, which
            ' is basically what we did before we added this code.
        End Try
    End Sub

    ''' <summary>
    ''' Creates the deployment project under targetDir from the deployment templates, plus the
    ''' installer solution and setup project when includeInstaller is set, then fills their tokens
    ''' through ReplaceDeploymentTokens. Nothing is done when the path from GetDeploymentProjectPath
    ''' already exists. A template is copied only when it exists and the target does not, so
    ''' existing files are kept. Their paths are passed on either way.
    ''' </summary>
    Friend Shared Sub PrepareDeploymentFiles(ByVal includeInstaller As Boolean, ByVal targetDir As String)
        Dim language As System.Management.CodeLanguage
        Dim appShortName As String = DesignerContext.GetApplicationShortName()
        Dim appNamespace As String = DesignerContext.GetAppNamespace()
        language = DesignerContext.GetCodeLanguage()
        Dim appDir As String = SharedUtils.GetApplicationDirectory()
        Dim templateDir As String = DesignerUtilities.GetDeploymentTemplatePath()
        Dim virtualDir As String = DesignerContext.GetAppVirtualDirectory()
        Dim deployFolderName As String = DesignerUtilities.GetDeployFolderName()
        Dim setupFolderName As String = DesignerUtilities.GetSetupFolderName()
        ' For example, targetDir D:\Out with folder names Deploy and Setup gives D:\Out\Deploy and
        ' D:\Out\Setup. The installer project and the copied DLLs end up in the second, and the
        ' solution in targetDir itself.
        Dim deploymentLocation As String = targetDir & "\" & deployFolderName
        Dim installerLocation As String = targetDir & "\" & setupFolderName
        Dim files As New ArrayList()

        If System.IO.File.Exists(GetDeploymentProjectPath()) Then
            Return
        End If

        Dim templateSolution As String = templateDir & "\ProjectTemplate.sln"
        Dim templateInstaller As String = templateDir & "\ProjectInstaller.vdproj"
        Dim templateDeployment As String = templateDir & "\ProjectDeployment.wdproj"
        Dim solutionFile As String = targetDir & "\ProjectTemplate.sln"
        Dim installerProject As String = targetDir & "\" & setupFolderName & "\ProjectInstaller.vdproj"
        Dim deploymentProject As String = targetDir & "\" & deployFolderName & "\ProjectDeployment.wdproj"

        System.IO.Directory.CreateDirectory(targetDir & "\" & deployFolderName)
        If System.IO.File.Exists(templateDeployment) AndAlso Not System.IO.File.Exists(deploymentProject) Then
            System.IO.File.Copy(templateDeployment, deploymentProject)
            BaseClasses.Utils.FileUtils.SetFileReadOnly(deploymentProject, False)
        End If
        files.Add(deploymentProject)

        If includeInstaller Then
            System.IO.Directory.CreateDirectory(targetDir & "\" & setupFolderName)
            If System.IO.File.Exists(templateSolution) AndAlso Not System.IO.File.Exists(solutionFile) Then
                System.IO.File.Copy(templateSolution, solutionFile)
                BaseClasses.Utils.FileUtils.SetFileReadOnly(solutionFile, False)
            End If
            files.Add(solutionFile)

            If System.IO.File.Exists(templateInstaller) AndAlso Not System.IO.File.Exists(installerProject) Then
                System.IO.File.Copy(templateInstaller, installerProject)
                BaseClasses.Utils.FileUtils.SetFileReadOnly(installerProject, False)
            End If
            files.Add(installerProject)

            ' ApplicationInstaller.dll, BaseClasses.dll and MySql.Data.dll are placed next to the
            ' installer project, each only if not already there. The last two come from a bin
            ' subfolder named after the project format, for example bin\VS2008.
            Dim installerDll As String = DesignerUtilities.GetInstallerPath("bin", "ApplicationInstaller.dll")
            Dim targetInstallerDll As String = installerLocation & "\ApplicationInstaller.dll"
            If System.IO.File.Exists(installerDll) AndAlso Not System.IO.File.Exists(targetInstallerDll) Then
                System.IO.File.Copy(installerDll, targetInstallerDll)
            End If

            Dim baseClassesDll As String = DesignerUtilities.GetBaseClassesPath("bin\" & GetProjectFileFormat().ToString(), "BaseClasses.dll")
            Dim targetBaseClassesDll As String = installerLocation & "\BaseClasses.dll"
            If System.IO.File.Exists(baseClassesDll) AndAlso Not System.IO.File.Exists(targetBaseClassesDll) Then
                System.IO.File.Copy(baseClassesDll, targetBaseClassesDll)
            End If

            Dim mySqlDll As String = DesignerUtilities.GetBaseClassesPath("bin\" & GetProjectFileFormat().ToString(), "MySql.Data.dll")
            Dim targetMySqlDll As String = installerLocation & "\MySql.Data.dll"
            If System.IO.File.Exists(mySqlDll) AndAlso Not System.IO.File.Exists(targetMySqlDll) Then
                System.IO.File.Copy(mySqlDll, targetMySqlDll)
            End If
        End If

        ' A False result means the user cancelled a save or move prompt. The exception tells the
        ' caller that preparation stopped, possibly after some files were already copied or
        ' renamed.
        If Not ReplaceDeploymentTokens(appShortName, deployFolderName, setupFolderName, appDir, deploymentLocation, installerLocation, virtualDir, files) Then
            Throw New Exception()
        End If
    End Sub

    ''' <summary>
    ''' Replaces the deployment tokens in each file of files, and renames files whose names contain
    ''' ProjectTemplate, ProjectDeployment or ProjectInstaller. The GUIDs are generated once per
    ''' call, so the solution and projects processed together share the same project, deployment and
    ''' installer GUIDs. Returns False as soon as the user answers Cancel to a save or move prompt,
    ''' leaving later files untouched. True means every file was visited.
    ''' </summary>
    Friend Shared Function ReplaceDeploymentTokens(ByVal projectName As String, ByVal deploymentName As String, ByVal installerName As String, ByVal location As String, ByVal deploymentLocation As String, ByVal installerLocation As String, ByVal virtualDir As String, ByVal files As ArrayList) As Boolean
        Dim projectGUID As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)
        Dim installerGUID As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)
        Dim deploymentGUID As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)
        Dim productCode As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)
        Dim packageCode As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)
        Dim upgradeCode As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)

        For Each file As String In files
            Dim text As String = DesignerUtilities.ToDisplayPath(file)
            Dim changed As Boolean = False
            ' Paths must use backslashes, because the folder and name are split at the last \. For
            ' example, D:\Out\Setup\ProjectInstaller.vdproj gives D:\Out\Setup and
            ' ProjectInstaller.vdproj.
            Dim directory As String = file.Substring(0, file.LastIndexOf("\"))
            Dim fileName As String = file.Substring(file.LastIndexOf("\") + 1)
            Dim extension As String = fileName.Substring(fileName.IndexOf(".", StringComparison.InvariantCulture) + 1).ToLower(System.Globalization.CultureInfo.InvariantCulture)

            ' Unlike UpdateFile, each test here looks at the text as already edited by the earlier
            ' replacements, not at the original.
            If text.IndexOf(DeploymentGuidToken, StringComparison.InvariantCulture) > 0 Then
                text = text.Replace(DeploymentGuidToken, deploymentGUID)
                changed = True
            End If
            If text.IndexOf(MyProjectNameToken, StringComparison.InvariantCulture) > 0 Then
                text = text.Replace(MyProjectNameToken, projectName)
                changed = True
            End If
            If text.IndexOf(DeploymentToken, StringComparison.InvariantCulture) > 0 Then
                text = text.Replace(DeploymentToken, deploymentName)
                changed = True
            End If
            If text.IndexOf(InstallerToken, StringComparison.InvariantCulture) > 0 Then
                text = text.Replace(InstallerToken, installerName)
                changed = True
            End If
            If text.IndexOf(LocationToken, StringComparison.InvariantCulture) > 0 Then
                text = text.Replace(LocationToken, location)
                changed = True
            End If
            If text.IndexOf(VirtualDirToken, StringComparison.InvariantCulture) > 0 Then
                text = text.Replace(VirtualDirToken, virtualDir)
                changed = True
            End If
            If text.IndexOf(DeploymentLocationToken, StringComparison.InvariantCulture) > 0 Then
                text = text.Replace(DeploymentLocationToken, deploymentLocation)
                changed = True
            End If
            If text.IndexOf(InstallerLocationToken, StringComparison.InvariantCulture) > 0 Then
                text = text.Replace(InstallerLocationToken, installerLocation)
                changed = True
            End If
            If text.IndexOf(ProjectGuidToken, StringComparison.InvariantCulture) > 0 Then
                text = text.Replace(ProjectGuidToken, projectGUID)
                changed = True
            End If
            If text.IndexOf(InstallerGuidToken, StringComparison.InvariantCulture) > 0 Then
                text = text.Replace(InstallerGuidToken, installerGUID)
                changed = True
            End If
            If text.IndexOf(InstallerProductCodeToken, StringComparison.InvariantCulture) > 0 Then
                text = text.Replace(InstallerProductCodeToken, productCode)
                changed = True
            End If
            If text.IndexOf(InstallerPackageCodeToken, StringComparison.InvariantCulture) > 0 Then
                text = text.Replace(InstallerPackageCodeToken, packageCode)
                changed = True
            End If
            If text.IndexOf(InstallerUpgradeCodeToken, StringComparison.InvariantCulture) > 0 Then
                text = text.Replace(InstallerUpgradeCodeToken, upgradeCode)
                changed = True
            End If

            ' Only a Yes from CheckIfSaveSuccessWithConfirmation writes the file, and Cancel
            ' aborts the whole run. Any other answer leaves this file unwritten but still goes on
            ' to the renames.
            If changed Then
                Select Case MigrationHelpers.CheckIfSaveSuccessWithConfirmation(file, False, True, "saved")
                    Case DialogResult.Yes
                        SharedUtils.WriteTextFile(file, text, False, True)
                    Case DialogResult.Cancel
                        Return False
                End Select
            End If

            ' The three rename checks use the original fileName. For example, ProjectTemplate.sln
            ' with projectName Shop becomes Shop.sln, and ProjectInstaller.vdproj with
            ' installerName Setup becomes Setup.vdproj.
            If fileName.IndexOf(TemplateToken, StringComparison.InvariantCulture) >= 0 Then
                Dim newFileName As String = fileName.Replace(TemplateToken, projectName)
                Dim newFile As String = directory & "\" & newFileName
                Dim result As DialogResult = MigrationHelpers.MoveFileWithPrompt(directory & "\" & fileName, newFile, False, True)
                If result = DialogResult.Cancel Then
                    Return False
                End If
            End If

            If fileName.IndexOf(DeploymentToken, StringComparison.InvariantCulture) >= 0 Then
                Dim newDeploymentName As String = fileName.Replace(DeploymentToken, deploymentName)
                Dim newDeploymentFile As String = directory & "\" & newDeploymentName
                If MigrationHelpers.MoveFileWithPrompt(directory & "\" & fileName, newDeploymentFile, False, True) = DialogResult.Cancel Then
                    Return False
                End If
            End If

            If fileName.IndexOf(InstallerToken, StringComparison.InvariantCulture) >= 0 Then
                Dim newInstallerName As String = fileName.Replace(InstallerToken, installerName)
                Dim newInstallerFile As String = directory & "\" & newInstallerName
                If MigrationHelpers.MoveFileWithPrompt(directory & "\" & fileName, newInstallerFile, False, True) = DialogResult.Cancel Then
                    Return False
                End If
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Replaces ProjectISDVersion in the given deployment project with the value of
    ''' GetVersionMajorMinorBuild. A missing file, or a file without the token, is left alone, and
    ''' the write happens only if CheckIfSaveSuccess allows it.
    ''' </summary>
    Friend Shared Sub UpdateIsdVersion(ByVal deploymentProject As String)

        If System.IO.File.Exists(deploymentProject) = False Then
            Exit Sub
        End If

        Dim appDeployText As String

        appDeployText = DesignerUtilities.ToDisplayPath(deploymentProject)

        If appDeployText.IndexOf(IsdVersionToken, StringComparison.InvariantCulture) > 0 Then
            Dim ISDVersion As String = SharedUtils.GetVersionMajorMinorBuild()
            appDeployText = appDeployText.Replace(IsdVersionToken, ISDVersion)
            If MigrationHelpers.CheckIfSaveSuccess(deploymentProject, False, True, "modified") Then
                SharedUtils.WriteTextFile(deploymentProject, appDeployText, False, True)
            End If
        End If
    End Sub

    Friend Shared Sub LoadInstallerSettings()

        Dim message, deploymentPrj As String

        Dim assembly As New ProjectModel()

        Dim str As String = assembly.Product

        deploymentPrj = GetDeploymentProjectPath()

        If System.IO.File.Exists(deploymentPrj) = True Then
            message = DesignerUtilities.ToDisplayPath(deploymentPrj)
        End If

    End Sub

    ''' <summary>
    ''' Renames the product inside the deployment project by replacing every "8:" &amp; oldName with
    ''' "8:" &amp; newName. Only values written in that 8: form change, so "ProductName" = "8:Shop"
    ''' becomes "8:Store" while other occurrences of Shop stay. The save check runs before reading,
    ''' so an unwritable file throws even when oldName does not occur.
    ''' </summary>
    Friend Shared Sub UpdateProductName(ByVal oldName As String, ByVal newName As String)

        Dim appDeployText As String

        Dim deploymentProject As String = GetDeploymentProjectPath()

        If System.IO.File.Exists(deploymentProject) Then
            If Not MigrationHelpers.CheckIfSaveSuccess(deploymentProject, False, True, "saved") Then
                Throw New Exception("Can not over write " & deploymentProject)
            End If

            appDeployText = DesignerUtilities.ToDisplayPath(deploymentProject)
            If appDeployText.IndexOf(oldName, StringComparison.InvariantCulture) > 0 Then
                appDeployText = appDeployText.Replace("8:" & oldName, "8:" & newName)
                SharedUtils.WriteTextFile(deploymentProject, appDeployText, False, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Brings the deployment project in line with AssemblyInfo and the BaseClasses.dll and
    ''' ApplicationInstaller.dll files the designer locates. It updates ProductVersion (with a new
    ''' ProductCode when the version changes), ProductName, Manufacturer, and the versions in the
    ''' BaseClasses and ApplicationInstaller references. Each field is found by its literal prefix
    ''' and ends at the next quote or comma, and a missing prefix leaves that field alone. Throws if
    ''' the project cannot be saved; otherwise the text is always written back.
    ''' </summary>
    Friend Shared Sub UpdateInstallerProperties()
        Dim productVersion As System.Version = Nothing
        Dim endIndex As Integer
        Dim text As String
        Dim deploymentProject As String = GetDeploymentProjectPath()

        If System.IO.File.Exists(deploymentProject) Then
            If Not MigrationHelpers.CheckIfSaveSuccess(deploymentProject, False, True, "saved") Then
                Throw New Exception("Can not over write " & deploymentProject)
            End If

            Dim assemblyInfo As New ProjectModel()
            Dim version As String = assemblyInfo.AssemblyVersion.Replace(".*", ".0")

            If IsNothing(productVersion) Then
                Try
                    Dim parsedVersion As New System.Version(version)
                    productVersion = New System.Version(parsedVersion.Major, parsedVersion.Minor, parsedVersion.Build)
                Catch ex As Exception
                    productVersion = New System.Version(1, 0, 0)
                End Try
            End If

            text = DesignerUtilities.ToDisplayPath(deploymentProject)

            Dim prefix As String = "ProductVersion"" = ""8:"
            Dim startIndex As Integer = text.IndexOf(prefix, StringComparison.InvariantCulture)
            If startIndex >= 0 Then
                startIndex = startIndex + prefix.Length
                endIndex = text.IndexOf("""", startIndex, StringComparison.InvariantCulture)
                If endIndex >= startIndex Then
                    version = text.Substring(startIndex, endIndex - startIndex)
                    Dim existingVersion As New System.Version(version)
                    If productVersion <> existingVersion Then
                        Dim oldVersionText As String = prefix & version
                        Dim newVersionText As String = prefix & productVersion.ToString()
                        text = text.Replace(oldVersionText, newVersionText)

                        prefix = "ProductCode"" = ""8:{"
                        startIndex = text.IndexOf(prefix, StringComparison.InvariantCulture)
                        If startIndex >= 0 Then
                            startIndex = startIndex + prefix.Length
                            endIndex = text.IndexOf("}""", startIndex, StringComparison.InvariantCulture)
                            If endIndex > startIndex Then
                                Dim oldCode As String = text.Substring(startIndex, endIndex - startIndex)
                                Dim oldCodeText As String = prefix & oldCode
                                Dim newCodeText As String = prefix & BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid().ToString())
                                text = text.Replace(oldCodeText, newCodeText)
                            End If
                        End If
                    End If
                End If
            End If

            prefix = "ProductName"" = ""8:"
            startIndex = text.IndexOf(prefix, StringComparison.InvariantCulture)
            If startIndex >= 0 Then
                startIndex = startIndex + prefix.Length
                endIndex = text.IndexOf("""", startIndex, StringComparison.InvariantCulture)
                If endIndex >= startIndex Then
                    Dim oldName As String = text.Substring(startIndex, endIndex - startIndex)
                    Dim oldNameText As String = prefix & oldName
                    Dim newNameText As String = prefix & assemblyInfo.Product
                    text = text.Replace(oldNameText, newNameText)
                End If
            End If

            prefix = "Manufacturer"" = ""8:"
            startIndex = text.IndexOf(prefix, StringComparison.InvariantCulture)
            If startIndex >= 0 Then
                startIndex = startIndex + prefix.Length
                endIndex = text.IndexOf("""", startIndex, StringComparison.InvariantCulture)
                If endIndex >= startIndex Then
                    Dim oldManufacturer As String = text.Substring(startIndex, endIndex - startIndex)
                    Dim manufacturer As String = assemblyInfo.Company
                    ' An empty or missing Company is written as Default Company Name, so the
                    ' Manufacturer field is never left empty.
                    If IsNothing(manufacturer) OrElse manufacturer.Length = 0 Then
                        manufacturer = "Default Company Name"
                    End If
                    Dim oldManufacturerText As String = prefix & oldManufacturer
                    Dim newManufacturerText As String = prefix & manufacturer
                    text = text.Replace(oldManufacturerText, newManufacturerText)
                End If
            End If

            Dim baseClassesName As System.Reflection.AssemblyName
            Dim framework As DesignerSettings.WhichFrameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()
            ' The BaseClasses.dll version is read from bin\VS2005 for .NET 2.0 and from bin\VS2008
            ' for any other framework. It replaces the text between BaseClasses, Version= and the
            ' next comma. If the DLL is missing, GetAssemblyName throws and the file is not
            ' written.
            If framework = DesignerSettings.WhichFrameworkVersion.Framework20 Then
                baseClassesName = System.Reflection.AssemblyName.GetAssemblyName(DesignerUtilities.GetBaseClassesPath("bin\" & ProjectFileFormatValue.VS2005.ToString(), "BaseClasses.dll"))
            Else
                baseClassesName = System.Reflection.AssemblyName.GetAssemblyName(DesignerUtilities.GetBaseClassesPath("bin\" & ProjectFileFormatValue.VS2008.ToString(), "BaseClasses.dll"))
            End If

            If Not IsNothing(baseClassesName) Then
                prefix = "BaseClasses, Version="
                startIndex = text.IndexOf(prefix, StringComparison.InvariantCulture)
                If startIndex >= 0 Then
                    startIndex = startIndex + prefix.Length
                    endIndex = text.IndexOf(",", startIndex, StringComparison.InvariantCulture)
                    If endIndex >= startIndex Then
                        Dim oldBaseVersion As String = text.Substring(startIndex, endIndex - startIndex)
                        Dim oldBaseText As String = prefix & oldBaseVersion
                        Dim newBaseText As String = prefix & baseClassesName.Version.ToString()
                        text = text.Replace(oldBaseText, newBaseText)
                    End If
                End If
            End If

            ' The ApplicationInstaller, Version= entry is updated the same way, from the assembly
            ' version of the installer DLL.
            Dim installerName As System.Reflection.AssemblyName = System.Reflection.AssemblyName.GetAssemblyName(DesignerUtilities.GetInstallerPath("bin", "ApplicationInstaller.dll"))
            If Not IsNothing(installerName) Then
                prefix = "ApplicationInstaller, Version="
                startIndex = text.IndexOf(prefix, StringComparison.InvariantCulture)
                If startIndex >= 0 Then
                    startIndex = startIndex + prefix.Length
                    endIndex = text.IndexOf(",", startIndex, StringComparison.InvariantCulture)
                    If endIndex >= startIndex Then
                        Dim oldInstallerVersion As String = text.Substring(startIndex, endIndex - startIndex)
                        Dim oldInstallerText As String = prefix & oldInstallerVersion
                        Dim newInstallerText As String = prefix & installerName.Version.ToString()
                        text = text.Replace(oldInstallerText, newInstallerText)
                    End If
                End If
            End If

            SharedUtils.WriteTextFile(deploymentProject, text, False, True)
        End If
    End Sub

#End Region

#Region "File System Manipulation"

    ''' <summary>
    ''' Appends to files the full path of every file under startDirectory, depth first, leaving out
    ''' files marked hidden or system; subfolders are searched whatever their attributes. With
    ''' emptyFolders set, a folder that directly holds no files is added as its path ending in
    ''' PATHSEPR, even if it has subfolders. CopyTemplateProject relies on that trailing separator
    ''' to tell folders from files.
    ''' </summary>
    Private Shared Sub BuildFileList(ByVal startDirectory As String, ByRef files As ArrayList, ByVal emptyFolders As Boolean)

        Dim fileList() As String
        fileList = System.IO.Directory.GetFiles(startDirectory)

        If fileList.Length = 0 Then
            If emptyFolders Then
                ' GetFiles only returns files and explicity removes the "." and ".." paths,
                ' so this is the sane way to add an empty folder.

                If Not startDirectory.EndsWith(SharedUtils.PATHSEPR, StringComparison.InvariantCultureIgnoreCase) Then
                    startDirectory = startDirectory & SharedUtils.PATHSEPR
                End If
                files.Add(startDirectory)
            End If
        Else
            Dim fileName As String
            Dim attribute As System.IO.FileAttributes

            For Each fileName In fileList

                attribute = System.IO.File.GetAttributes(fileName)

                Dim isHidden As Integer = attribute And System.IO.FileAttributes.Hidden
                Dim isSystem As Integer = attribute And System.IO.FileAttributes.System

                If isHidden <= 0 AndAlso isSystem <= 0 Then
                    'do not include hidden or system files

                    files.Add(fileName)
                End If
            Next fileName
        End If

        Dim filePath As String
        Dim subDirectories() As String = System.IO.Directory.GetDirectories(startDirectory)

        For Each filePath In subDirectories
            BuildFileList(filePath, files, emptyFolders)
        Next filePath
    End Sub

    ''' <summary>
    ''' Reports folder names that occur more than once anywhere below rootDirectory, ignoring case.
    ''' The full paths of all such folders are appended to duplicates, and True is returned. For
    ''' example, Root\A\Images and Root\B\images share the key IMAGES, so both paths are added.
    ''' rootDirectory itself is not counted, duplicates is appended to rather than cleared, and the
    ''' paths come out grouped by sorted upper-cased name.
    ''' </summary>
    Friend Shared Function FindDuplicateDirectories(ByVal rootDirectory As String, ByVal duplicates As ArrayList) As Boolean
        Dim root As New System.IO.DirectoryInfo(rootDirectory)
        Dim hasDuplicates As Boolean
        Dim directoryName As String
        Dim directoriesByName As New SortedList()
        hasDuplicates = False
        CollectDirectoriesByName(root, directoriesByName)

        Dim paths As ArrayList
        Dim index As Integer
        For Each directoryName In directoriesByName.Keys
            paths = CType(directoriesByName(directoryName), ArrayList)
            If paths.Count > 1 Then
                hasDuplicates = True
                For index = 0 To paths.Count - 1
                    duplicates.Add(paths(index))
                Next
            End If
        Next

        Return hasDuplicates
    End Function

    ''' <summary>
    ''' Fills directories with one ArrayList of full paths per upper-cased folder name, visiting the
    ''' tree depth first. A Nothing directory adds nothing.
    ''' </summary>
    Private Shared Sub CollectDirectoriesByName(ByVal directory As System.IO.DirectoryInfo, ByVal directories As SortedList)
        If directory IsNot Nothing Then
            Dim subDirectories() As System.IO.DirectoryInfo = directory.GetDirectories()
            Dim index As Integer
            Dim subDirectory As System.IO.DirectoryInfo
            Dim existingPaths, newPaths As ArrayList

            For index = 0 To subDirectories.Length - 1
                subDirectory = subDirectories(index)
                If directories.ContainsKey(subDirectory.Name.ToUpper()) Then
                    existingPaths = CType(directories(subDirectory.Name.ToUpper()), ArrayList)
                    existingPaths.Add(subDirectory.FullName)
                    directories(subDirectory.Name.ToUpper()) = existingPaths
                Else
                    newPaths = New ArrayList()
                    newPaths.Add(subDirectory.FullName)
                    directories.Add(subDirectory.Name.ToUpper(), newPaths)
                End If
                CollectDirectoriesByName(subDirectory, directories)
            Next
        End If
    End Sub

#End Region

#Region "Overrides"

    ''' <summary>
    ''' The framework setting is read on every call, so the result follows any change to
    ''' AppInfoSettings.
    ''' </summary>
    Friend Shared Function GetProjectFileFormat() As ProjectFileFormatValue

        Dim whichProjectFileFormat As DesignerSettings.WhichFrameworkVersion
        whichProjectFileFormat = AppInfoSettings.Current.GetFrameworkFromString()

        Return MapFrameworkToFormat(whichProjectFileFormat)

    End Function

    ''' <summary>
    ''' Maps 1.0 to VS2002, 1.1 to VS2003, 2.0 to VS2005 and 3.5 to VS2008. Any other framework
    ''' value throws, with the raw FrameworkVersion option text in the message.
    ''' </summary>
    Friend Shared Function MapFrameworkToFormat(ByVal framework As DesignerSettings.WhichFrameworkVersion) As ProjectFileFormatValue
        Dim projectStyle As ProjectFileFormatValue
        Select Case framework
            Case DesignerSettings.WhichFrameworkVersion.Framework10
                projectStyle = ProjectFileFormatValue.VS2002

            Case DesignerSettings.WhichFrameworkVersion.Framework11
                projectStyle = ProjectFileFormatValue.VS2003

            Case DesignerSettings.WhichFrameworkVersion.Framework20
                projectStyle = ProjectFileFormatValue.VS2005

            Case DesignerSettings.WhichFrameworkVersion.Framework35
                projectStyle = ProjectFileFormatValue.VS2008

            Case Else
                Dim message As String
                message = CStr(AppInfoSettings.Current.GetOptionValue("FrameworkVersion", Nothing))
                Throw New Exception(message & "is an invalid framework version.")
        End Select

        Return projectStyle
    End Function

#End Region

#Region "Overrides"

    ''' <summary>
    ''' Copies templateDir\relativePath to targetDir\relativePath with ProjectTemplate and
    ''' ProjectNamespace replaced, creating the folder if needed. An existing target is kept when
    ''' overwrite is False, or when its text already equals the tokenized text. Otherwise it is
    ''' first renamed with a .migrated suffix, for example Shared\Footer.ascx to
    ''' Shared\Footer.ascx.migrated. The new text is written only if that rename succeeded and
    ''' CheckIfSaveSuccess allows the save.
    ''' </summary>
    Friend Shared Sub CopyTemplateFile(ByVal appName As String, ByVal appNamespace As String, ByVal targetDir As String, ByVal templateDir As String, ByVal relativePath As String, ByVal overwrite As Boolean)
        Dim finalBaseFile As String
        Dim targetFileExists As Boolean
        Dim updatedString As String

        Dim tokenizedFile As String = templateDir & "\" & relativePath

        finalBaseFile = targetDir & "\" & relativePath
        targetFileExists = System.IO.File.Exists(finalBaseFile)
        If targetFileExists Then
            If overwrite = False Then
                Exit Sub
            End If
        End If

        If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(finalBaseFile)) = False Then
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(finalBaseFile))
        End If

        updatedString = TokenizeSingleString(appName, appNamespace, New System.IO.FileInfo(tokenizedFile))

        If targetFileExists Then
            If overwrite = True Then
                Dim existingText As String
                existingText = DesignerUtilities.ToDisplayPath(finalBaseFile)
                If existingText = updatedString Then
                    Exit Sub
                Else
                    If MigrationHelpers.TryMoveFile(finalBaseFile, finalBaseFile & ".migrated", False, True) = False Then
                        ' if rename fails, then don't save updated string
                        Exit Sub
                    End If
                End If
            End If
        End If

        If MigrationHelpers.CheckIfSaveSuccess(finalBaseFile, False, True, "saved") Then    'prompts here
            SharedUtils.WriteTextFile(finalBaseFile, updatedString, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same flow as CopyTemplateFile, but the template is copied without token
    ''' replacement through TryCopyFile, with no CheckIfSaveSuccess prompt. The result of the
    ''' .migrated rename is ignored, so the copy is attempted even when the rename failed.
    ''' </summary>
    Friend Shared Sub CopyTemplateFileRaw(ByVal appName As String, ByVal appNamespace As String, ByVal targetDir As String, ByVal templateDir As String, ByVal relativePath As String, ByVal overwrite As Boolean)
        Dim finalBaseFile As String
        Dim targetFileExists As Boolean
        Dim updatedString As String

        Dim tokenizedFile As String = templateDir & "\" & relativePath

        finalBaseFile = targetDir & "\" & relativePath
        targetFileExists = System.IO.File.Exists(finalBaseFile)
        If targetFileExists Then
            If overwrite = False Then
                Exit Sub
            End If
        End If

        If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(finalBaseFile)) = False Then
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(finalBaseFile))
        End If

        ' The comparison with the existing file uses the untokenized template text.
        updatedString = DesignerUtilities.ToDisplayPath(tokenizedFile)

        If targetFileExists Then
            If overwrite = True Then
                Dim existingText As String
                existingText = DesignerUtilities.ToDisplayPath(finalBaseFile)
                If existingText = updatedString Then
                    Exit Sub
                Else
                    MigrationHelpers.TryMoveFile(finalBaseFile, finalBaseFile & ".migrated", False, True)
                End If
            End If
        End If

        MigrationHelpers.TryCopyFile(tokenizedFile, finalBaseFile, False, True)
    End Sub

    ''' <summary>
    ''' Returns the template file's text with every ProjectTemplate and ProjectNamespace replaced;
    ''' unlike UpdateFile, it handles only these two tokens. A Nothing templateFile throws
    ''' ArgumentNullException.
    ''' </summary>
    Private Shared Function TokenizeSingleString(ByVal appName As String, ByVal appNamespace As String, ByVal templateFile As System.IO.FileInfo) As String

        If IsNothing(templateFile) Then
            Throw New ArgumentNullException("templateFile")
        End If

        ' replace token with appShortName
        Dim seg As New System.Text.StringBuilder(DesignerUtilities.ToDisplayPath(templateFile.FullName))
        seg.Replace(TemplateToken, appName)
        seg.Replace(NamespaceToken, appNamespace)

        Return seg.ToString()

    End Function

    ''' <summary>
    ''' Adjusts the pages element of system.web in the given Web.config according to the runtime
    ''' running this code. If the runtime version does not start with V1.1, an existing pages
    ''' element is removed together with the PAGE VALIDATION comment. On V1.1, when pages is
    ''' missing, the comment and &lt;pages validateRequest="false" /&gt; are inserted as the first
    ''' children of system.web. A missing file, root or system.web changes nothing. The file is
    ''' written as UTF-8 only after a change and a passing save check.
    ''' </summary>
    Friend Shared Sub DisablePageValidation(ByVal webConfig As String)
        Dim changed As Boolean = False
        ' The comment that is inserted with the pages element.
        Dim pageElement As String = "      <!--  PAGE VALIDATION" & vbNewLine & "            " & _
        ".NET Framework version 1.1 and 2.0 includes a page validation feature.  By default" & vbNewLine & "" & _
        "            it is set to true, meaning that the page gets validated to ensure that no" & vbNewLine & "" & _
        "            raw XML is submitted.  Microsoft advises that if there are cases where XML" & vbNewLine & "" & _
        "            is valid input, then page validation can be turned off.  But it is highly" & vbNewLine & "" & _
        "            reccommended that custom ""filters"" be developed so that only valid XML is" & vbNewLine & "" & _
        "            accepted.  The generated pages include custom validation," & vbNewLine & "" & _
        "            so in order to allow XML as input, page validation is disabled." & vbNewLine & "" & _
        "      -->"

        Dim pageElementForV11 As String = "<pages validateRequest=""false"" />"


        ' Current .NET version.
        Dim dotNetVersion As String = System.Runtime.InteropServices.RuntimeEnvironment.GetSystemVersion.ToUpper(System.Globalization.CultureInfo.InvariantCulture)

        ' Holds the document object we're going to modify.
        Dim document As System.Xml.XmlDocument = Nothing
        Dim rootNode As System.Xml.XmlElement

        If System.IO.File.Exists(webConfig) Then
            document = New System.Xml.XmlDocument()
            ' With XmlResolver set to Nothing, external DTDs and entities referenced by the file
            ' are not fetched while loading.
            document.XmlResolver = Nothing
            document.LoadXml(DesignerCache.ReadCachedFile(webConfig))

            If Not IsNothing(document) Then
                rootNode = document.DocumentElement
                If Not IsNothing(rootNode) Then
                    ' Remove element.
                    Dim systemweb As System.Xml.XmlElement = rootNode.Item("system.web")
                    If Not IsNothing(systemweb) Then

                        Dim pages As System.Xml.XmlElement = systemweb.Item("pages")

                        If Not IsNothing(pages) Then
                            If Not dotNetVersion.StartsWith("V1.1") Then

                                RemoveValidateComments(systemweb)

                                ' The whole pages element is removed, including any other
                                ' attributes or children it carries.
                                systemweb.RemoveChild(pages)
                                changed = True
                            End If
                        Else
                            If dotNetVersion.StartsWith("V1.1") Then

                                ' Because InnerXml is rebuilt as text, the new comment and element
                                ' are parsed and placed before the existing children.
                                systemweb.InnerXml = vbNewLine & pageElement & vbNewLine & pageElementForV11 & vbNewLine & systemweb.InnerXml

                                changed = True
                            End If
                        End If

                    End If
                End If
            End If
        End If

        If changed Then
            If MigrationHelpers.CheckIfSaveSuccess(webConfig, False, True, "saved") Then
                SharedUtils.WriteXmlFile(webConfig, document, System.Text.Encoding.UTF8)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes the first comment child whose text contains PAGE VALIDATION past its first
    ''' character; the inserted comment starts with two spaces, so it matches. Returning right after
    ''' RemoveChild keeps the For Each from continuing over a collection that has just changed.
    ''' </summary>
    Private Shared Sub RemoveValidateComments(ByRef parentElem As System.Xml.XmlElement)
        For Each node As System.Xml.XmlNode In parentElem.ChildNodes

            If TypeOf node Is System.Xml.XmlComment Then
                If node.InnerText.IndexOf("PAGE VALIDATION", StringComparison.InvariantCulture) > 0 Then
                    parentElem.RemoveChild(node)
                    Return
                End If
            End If
        Next
    End Sub

#End Region

#Region "Getter Methods"

    ''' <summary>
    ''' For .NET 2.0, or when FrameworkInfo is true, the base page lives under App_Code\Shared;
    ''' otherwise it lives under Shared. For example, the path is
    ''' C:\Apps\Shop\App_Code\Shared\BaseApplicationPage, with no file extension.
    ''' </summary>
    Friend Shared Function GetBaseApplicationPagePath() As String
        If DesignerContext.IsFrameworkVersionTwo() _
            OrElse DesignerContext.FrameworkInfo() Then
            Return SharedUtils.GetApplicationDirectory() & "\App_Code\" & "Shared" & "\BaseApplicationPage"

        End If

        Return SharedUtils.GetApplicationDirectory() & "\Shared\" & "BaseApplicationPage"
    End Function

    ''' <summary>
    ''' Returns "" when the application has no short name, and File.Exists in the callers treats
    ''' that as absent. For .NET 2.0 and 3.5 the project is Name_setup.vdproj in the setup folder
    ''' under the DefaultDeploymentFolder option, for example D:\Deploy\Setup\Shop_setup.vdproj. For
    ''' earlier frameworks it is Name Deployment.vdproj in the application folder, the name that
    ''' results when UpdateFile renames ProjectTemplate Deployment.vdproj.
    ''' </summary>
    Friend Shared Function GetDeploymentProjectPath() As String

        Dim projectName As String
        projectName = DesignerContext.GetApplicationShortName()
        If IsNothing(projectName) OrElse projectName.Length = 0 Then
            Return ""
        End If

        Dim framework As DesignerSettings.WhichFrameworkVersion
        framework = AppInfoSettings.Current.GetFrameworkFromString()

        If framework = DesignerSettings.WhichFrameworkVersion.Framework35 OrElse framework = DesignerSettings.WhichFrameworkVersion.Framework20 Then

            Dim deploymentFolder As String
            deploymentFolder = CStr(AppInfoSettings.Current.GetOptionValue("DefaultDeploymentFolder", Nothing))
            Dim deploymentName As String
            deploymentName = deploymentFolder & "\" & DesignerUtilities.GetSetupFolderName()
            Return System.IO.Path.Combine(deploymentName, projectName & "_setup" & ".vdproj")

        Else

            Dim deploymentFolder As String
            deploymentFolder = SharedUtils.GetApplicationDirectory()

            Return System.IO.Path.Combine(deploymentFolder, projectName & " Deployment" & ".vdproj")

        End If

    End Function

    ''' <summary>
    ''' Adds the deployment solution and setup project to the application folder when none exists.
    ''' It copies ProjectTemplate Deployment.sln and .vdproj from the language template if they are
    ''' absent, then tokenizes and renames just those two files through ProcessTemplateFiles, giving
    ''' Shop Deployment.sln and Shop Deployment.vdproj for the application Shop. Both sit directly
    ''' in appDir, so UpdateFile's folder filter accepts them. A Nothing or empty short name, or an
    ''' existing deployment project, returns without changes.
    ''' </summary>
    Friend Shared Sub SetupDeploymentProject()
        If Not IsNothing(DesignerContext.GetApplicationShortName()) Then
            If DesignerContext.GetApplicationShortName().Length = 0 Then
                Return
            End If

            Dim lang As System.Management.CodeLanguage
            Dim appName As String = DesignerContext.GetApplicationShortName()
            Dim appNamespace As String = DesignerContext.GetAppNamespace()
            lang = DesignerContext.GetCodeLanguage()

            Dim appDir As String = SharedUtils.GetApplicationDirectory()
            Dim templateDir As String = DesignerUtilities.GetProjectTemplatePath(lang, GetProjectFileFormat())
            Dim virtualDir As String = DesignerContext.GetAppVirtualDirectory()
            Dim files As New ArrayList()

            If System.IO.File.Exists(GetDeploymentProjectPath()) Then
                Return
            End If

            Dim templateSolution As String = templateDir & "\ProjectTemplate Deployment.sln"
            Dim templateDeployment As String = templateDir & "\ProjectTemplate Deployment.vdproj"
            Dim solutionFile As String = appDir & "\ProjectTemplate Deployment.sln"
            Dim deploymentPrj As String = appDir & "\ProjectTemplate Deployment.vdproj"

            If System.IO.File.Exists(templateSolution) AndAlso Not System.IO.File.Exists(solutionFile) Then
                System.IO.File.Copy(templateSolution, solutionFile)
                BaseClasses.Utils.FileUtils.SetFileReadOnly(solutionFile, False)
            End If
            files.Add(solutionFile)

            If System.IO.File.Exists(templateDeployment) AndAlso Not System.IO.File.Exists(deploymentPrj) Then
                System.IO.File.Copy(templateDeployment, deploymentPrj)
                BaseClasses.Utils.FileUtils.SetFileReadOnly(deploymentPrj, False)
            End If
            files.Add(deploymentPrj)

            Dim projectFile As String = appDir & "\" & appName & "." & DesignerUtilities.GetProjectExtension(lang)
            Dim projectText As String = DesignerUtilities.ToDisplayPath(projectFile)
            ' The deployment files receive the GUID of the existing project file, or a fresh GUID
            ' when that file has no ProjectGuid="{...}" attribute.
            Dim projectGUID As String = ExtractProjectGuid(projectText)
            If projectGUID Is Nothing Then
                projectGUID = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)
            End If

            ProcessTemplateFiles(appName, appNamespace, appDir, virtualDir, projectGUID, "", "", Nothing, Nothing, Nothing, Nothing, files)
        End If
    End Sub

    ''' <summary>
    ''' Brings an existing application up to date with its template by copying only what it lacks.
    ''' Every template file and empty folder whose mapped path does not exist under the application
    ''' folder is created, then tokenized and renamed by UpdateFile. The deployment solution and
    ''' project are left to SetupDeploymentProject.
    ''' </summary>
    Friend Shared Sub CopyTemplateProject()
        Dim appDir As String
        Dim lang As System.Management.CodeLanguage
        Dim solutionFile As String
        Dim deploymentPrj As String
        Dim encryptionKey As String
        Dim files As ArrayList
        Dim projectVersionString As String = Nothing
        Dim schemaVersionString As String = Nothing
        Dim productString As String = Nothing
        Dim schemaString As String = Nothing

        Dim templateDir As String = DesignerUtilities.GetProjectTemplateFolderName()
        appDir = SharedUtils.GetApplicationDirectory()

        files = New ArrayList(100)

        BuildFileList(templateDir, files, True)

        lang = AppInfoSettings.Current.GetCodeLanguageFromString()

        Dim projectFile As String = appDir & "\" & DesignerContext.GetApplicationShortName() & "." & DesignerUtilities.GetProjectExtension(lang)

        Dim projectGUID As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)
        Dim solutionGUID As String = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)
        encryptionKey = BaseClasses.Utils.StringUtils.InvariantUCase(System.Guid.NewGuid.ToString)

        ' The GUID from an existing project file is reused so that solution references to the
        ' project still match. A fresh GUID is used when no project file exists yet or it has no
        ' ProjectGuid attribute.
        If System.IO.File.Exists(projectFile) Then
            Dim projectText As String = DesignerUtilities.ToDisplayPath(projectFile)
            Dim extractedGUID As String = ExtractProjectGuid(projectText)
            If extractedGUID IsNot Nothing Then
                projectGUID = extractedGUID
            End If
        End If

        ' The version selection matches CreateProject, but here the placeholders are read from the
        ' template folder, because files are copied one by one rather than as a whole tree.
        If GetProjectFileFormat() <> ProjectFileFormatValue.VS2008 AndAlso GetProjectFileFormat() <> ProjectFileFormatValue.VS2005 Then
            Dim templateProjectFile As String = templateDir & "\" & TemplateToken & "." & DesignerUtilities.GetProjectExtension(AppInfoSettings.Current.GetCodeLanguageFromString())

            If Not System.IO.File.Exists(templateProjectFile) Then
                Throw New Exception("The template project file [" & templateProjectFile & "] does not exist.")
            End If

            Dim templateText As String = DesignerUtilities.ToDisplayPath(templateProjectFile)
            productString = ExtractProductVersion(templateText)
            schemaString = ExtractSchemaVersion(templateText)

            If GetProjectFileFormat() = ProjectFileFormatValue.VS2002 Then
                projectVersionString = "7.0.9466"
                schemaVersionString = "1.0"
            Else
                projectVersionString = "7.10.3077"
                schemaVersionString = "2.0"
            End If
        End If

        solutionFile = templateDir & "\ProjectTemplate Deployment.sln"
        deploymentPrj = templateDir & "\ProjectTemplate Deployment.vdproj"

        Dim setLanguagePageFile As String

        For Each file As String In files

            setLanguagePageFile = file

            ' Target paths are made by replacing the template folder text with appDir wherever it
            ' occurs, so T\Styles\a.css becomes A\Styles\a.css.
            Dim newFile As String = setLanguagePageFile.Replace(templateDir, appDir)
            ' Entries ending in PATHSEPR are the empty folders added by BuildFileList. Existing
            ' files are never overwritten here, and their existence is checked under the template
            ' name, before any rename.
            If newFile.EndsWith(SharedUtils.PATHSEPR) Then
                If Not System.IO.Directory.Exists(newFile) Then
                    System.IO.Directory.CreateDirectory(newFile)
                End If
                Continue For
            ElseIf System.IO.File.Exists(newFile) Then
                Continue For
            End If

            ' The deployment solution and project are not copied here; SetupDeploymentProject
            ' handles them. Their paths are compared whichever separators they are written with.
            If SharedUtils.JoinPath(setLanguagePageFile) = SharedUtils.JoinPath(solutionFile) Then
                Continue For
            End If
            If SharedUtils.JoinPath(setLanguagePageFile) = SharedUtils.JoinPath(deploymentPrj) Then
                Continue For
            End If

            Dim parentFileInfo As New System.IO.FileInfo(newFile)
            If Not System.IO.Directory.Exists(parentFileInfo.DirectoryName) Then
                System.IO.Directory.CreateDirectory(parentFileInfo.DirectoryName)

            End If

            System.IO.File.Copy(setLanguagePageFile, newFile)

            BaseClasses.Utils.FileUtils.SetFileReadOnly(newFile, False)
            ' The installer codes are passed as empty strings and automatic as False. A copied
            ' ProjectTemplate.vbproj is therefore deleted when Shop.vbproj already exists, so the
            ' application's own project file is kept.
            UpdateFile(newFile, DesignerContext.GetApplicationShortName(), DesignerContext.GetAppNamespace(), appDir, DesignerContext.GetAppVirtualDirectory(), projectGUID, solutionGUID, encryptionKey, productString, projectVersionString, schemaString, schemaVersionString, "", "", "", "", False)
            ' The name comparison ignores case, so setlanguagepage.xml also triggers
            ' ApplyMenuStyle.
            If BaseClasses.Utils.StringUtils.InvariantLCase(parentFileInfo.Name) = BaseClasses.Utils.StringUtils.InvariantLCase("SetLanguagePage.xml") Then
                DesignerContext.ApplyMenuStyle(appDir)
            End If
        Next file

    End Sub


#End Region

#Region "Compile Response File"

    ''' <summary>
    ''' The value of the /name: option of the CompileApplication.rsp in appDirectory (what the
    ''' application's build compiles with, e.g. "out" gives its assembly relative to appDirectory),
    ''' "" when the file has no such option, Nothing when there is no such file.
    ''' </summary>
    Friend Shared Function GetRspOption(ByVal appDirectory As String, ByVal name As String) As String
        Dim rspFile As String = appDirectory & "\CompileApplication.rsp"
        If Not System.IO.File.Exists(rspFile) Then
            Return Nothing
        End If
        ' With Multiline, ^ and $ match at each line, so the first line beginning with /name:
        ' wins. On CRLF files the captured text ends with a carriage return, which Trim() removes.
        ' For example, /out:"bin\Shop.dll" gives bin\Shop.dll once the quotes are trimmed.
        Dim rex As New System.Text.RegularExpressions.Regex("^/" & name & ":(.+)$", System.Text.RegularExpressions.RegexOptions.Multiline Or System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim match As System.Text.RegularExpressions.Match = rex.Match(System.IO.File.ReadAllText(rspFile))
        If Not match.Success Then
            Return ""
        End If
        Return match.Groups(1).Value.Trim().Trim(""""c)
    End Function

    ''' <summary>
    ''' Drops path from the first /reference: line of the application's CompileApplication.rsp. That
    ''' line is taken up to its first whitespace, so it holds a comma-separated list. Returns True
    ''' without writing when there is no such line or the line does not contain path. Any read or
    ''' write error is rethrown wrapped as "Unable to update CompileApplication.rsp.".
    ''' </summary>
    Friend Shared Function RemoveReferenceFromRsp(ByVal path As String) As Boolean

        Try
            Dim file As New System.IO.FileInfo(SharedUtils.GetApplicationDirectory() & "\CompileApplication.rsp")
            Dim fileContents As String
            Dim line As String
            Dim newLine As String

            Dim reader As New System.IO.StreamReader(file.FullName)
            fileContents = reader.ReadToEnd()
            reader.Close()

            Dim rex As New System.Text.RegularExpressions.Regex("^/reference:\S*", System.Text.RegularExpressions.RegexOptions.Multiline)
            Dim match As System.Text.RegularExpressions.Match
            match = rex.Match(fileContents)
            If match.Success Then
                line = match.Groups(0).Captures(0).Value
            Else
                Return True
            End If

            If line.IndexOf(path, StringComparison.InvariantCulture) < 0 Then
                Return True
            End If

            ' Remove path from the "/reference" line in the response file.
            ' Only entries equal to path are dropped; the others keep their order. Removing b.dll
            ' from "/reference:a.dll,b.dll" leaves "/reference:a.dll".
            Dim references As New List(Of String)()
            ' "/reference:" is 11 characters, so Substring(11) is the list itself. Entries are
            ' compared exactly and case-sensitively, so a differently spelled form of the same
            ' path stays.
            For Each reference As String In line.Substring(11).Split(","c)
                If reference <> path Then
                    references.Add(reference)
                End If
            Next
            newLine = "/reference:" & String.Join(",", references.ToArray())

            'Replace the newLine string with newLine
            fileContents = fileContents.Replace(line, newLine)

            ' The earlier String.Replace rewrote every identical copy of the line in the file, not
            ' only the first.
            Dim writer As New System.IO.StreamWriter(file.FullName)
            writer.Write(fileContents)
            writer.Close()
        Catch ex As Exception
            Throw New Exception("Unable to update CompileApplication.rsp.", ex)
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Appends path to the first /reference: line of CompileApplication.rsp, or adds a new
    ''' /reference: line at the end of the file when none exists. For example, /reference:a.dll plus
    ''' b.dll gives /reference:a.dll,b.dll. Returns True whether it wrote the path or found it
    ''' already present; errors are rethrown wrapped.
    ''' </summary>
    Friend Shared Function AddReferenceToRsp(ByVal path As String) As Boolean
        Dim line As String = Nothing
        Try

            Dim file As New System.IO.FileInfo(SharedUtils.GetApplicationDirectory() & "\CompileApplication.rsp")
            Dim fileContents As String

            Dim reader As New System.IO.StreamReader(file.FullName)
            fileContents = reader.ReadToEnd()
            reader.Close()

            Dim rex As New System.Text.RegularExpressions.Regex("^/reference:\S*", System.Text.RegularExpressions.RegexOptions.Multiline)
            Dim firstPath As String = ""
            Dim match As System.Text.RegularExpressions.Match
            match = rex.Match(fileContents)
            Dim newLine As String
            If match.Success Then
                line = match.Groups(0).Captures(0).Value
                newLine = line

                ' A comma is added only when the line is longer than 12 characters, that is, more
                ' than one character after the 11-character /reference: prefix. An empty
                ' /reference: line gets the path with no comma.
                If newLine.Length > 12 Then
                    firstPath = ","
                End If
            Else
                newLine = "/reference:"
            End If

            ' Don't add something that's already there.
            If newLine.IndexOf(path, StringComparison.InvariantCulture) > 0 Then
                Return True
            End If

            newLine = newLine & firstPath & path

            If match.Success Then
                fileContents = fileContents.Replace(line, newLine)
            Else
                ' When there is no reference line, the new line is appended after a line break at
                ' the end of the file.
                fileContents = fileContents & ControlChars.NewLine & newLine
            End If

            Dim writer As New System.IO.StreamWriter(file.FullName)
            writer.Write(fileContents)
            writer.Close()
        Catch ex As Exception
            Throw New Exception("Unable to update CompileApplication.rsp.", ex)
        End Try

        Return True

    End Function

#End Region

End Class
End Namespace
