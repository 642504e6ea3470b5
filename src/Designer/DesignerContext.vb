' Shared helpers for the application the designer has open. They open a folder as the current
' application and reset per-application session values, build file paths and browser URLs for its
' pages, and read and write its web.config settings. They also list its table definition files,
' derive currency and date display patterns, and patch support script files in the application
' folder. OpenApplicationDirectory has to run first: it stores the folder, name, virtual directory
' and namespace in SessionState and reloads AppInfoSettings, and many other methods read these
' back through SharedUtils, SessionState or AppInfoSettings.Current. Shared fields carry state
' between calls: the outdated-file scan writes the current component's name, folders and file
' types, and the path helpers it calls next read them, so those helpers are meaningful only inside
' that scan.
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports BaseClasses
Imports BaseClasses.Configuration
Imports BaseClasses.Data
Imports BaseClasses.Utils
Imports GalvaVik.DesignerUI.Editing
Imports GalvaVik.DesignerUI.FieldEditor

Namespace Designer
    Partial Friend Class DesignerContext

#Region "Variables shared by methods"
        ''' <summary>
        ''' Theme name read from AppInfo.xml while a folder opens. MatchesCurrentTheme reads it
        ''' because the Array.Exists predicate it serves receives only the array element, so the
        ''' name to compare against has to come from shared state.
        ''' </summary>
        Friend Shared CurrentTheme As String
        ''' <summary>
        ''' Path of the first generated file that IsAppInfoCurrent found missing or older than its
        ''' component's layout or definition file; Nothing when no scan result is cached.
        ''' </summary>
        Friend Shared AppInfoFilePath As String
        ''' <summary>
        ''' Last write time of AppInfoFilePath when it was cached. It stays at the default DateTime
        ''' when the cached file did not exist, and IsAppInfoCurrent reads that default as "was
        ''' missing".
        ''' </summary>
        Friend Shared AppInfoFileTimestamp As DateTime
        ''' <summary>
        ''' Code language captured once per scan by FindFirstOutdatedComponentFile, so the file-name
        ''' helpers do not read AppInfoSettings again for each component.
        ''' </summary>
        Friend Shared SelectedCodeLanguage As System.Management.CodeLanguage
        ''' <summary>
        ''' GenerateDirectory, ComponentName and GenerateDirectoryName are overwritten by
        ''' GetOutdatedFileForComponent for the component under test and read by the path helpers
        ''' that FindFileOlderThan calls right after, so they describe one component at a time.
        ''' </summary>
        Friend Shared GenerateDirectory As String
        Friend Shared ComponentName As String
        Friend Shared GenerateDirectoryName As String
        ''' <summary>
        ''' File types the component's code generator reports for its page, its safe class and its
        ''' generated class; GetWebFormFileName turns the first and GetUserControlFileName the
        ''' second into file extensions.
        ''' </summary>
        Friend Shared PrimaryFileType As NameFormatter.GeneratedFileType
        Friend Shared SecondaryFileType As NameFormatter.GeneratedFileType
        Friend Shared TertiaryFileType As NameFormatter.GeneratedFileType
        ''' <summary>
        ''' Backing store for StoredProcedureDelegate, created on its first read and returned
        ''' unchanged on later reads.
        ''' </summary>
        Friend Shared StoredProcedureDelegateInstance As DatabaseConnection.ShouldGenerateStoreProceduresDelegate
#End Region

#Region "Application folder methods"

        'NOTE: Be sure to initialize all variables here, but do not remove any variables.
        Friend Shared Sub ResetSessionState()

            ' Entries are set to Nothing, except the last generation tab and the four App* values,
            ' which get an empty string, and the tab reload flag, which gets True. Readers
            ' therefore see a defined value for those right after a reset.
            SessionState.Item("COMPONENT_TABLE") = Nothing

            'when the application changes in designer, these session variables need to be reset.
            SessionState.Item("DesignerTreeNode") = Nothing
            SessionState.Item("DesignerComponentRefreshNeeded") = Nothing

            'reset the page to display in the properties tabbed dialog
            SessionState.Item("DesignerPropertiesURL") = Nothing

            'reset the tab with focus when showing the Properties dialog
            SessionState.Item("DesignerWhichRightTab") = Nothing

            'saving the last generation tab results will be lost between applications
            SessionState.Item("DesignerLastGenerationTab") = ""

            SessionState.Item("DesignerTableCheckMode") = Nothing

            'tabs in the database and user interface may need to reload
            SessionState.Item("DesignerTabsNeedReloading") = True

            SessionState.Item("DesignerLastUserInterfacePage") = Nothing
            SessionState.Item("DesignerLastUserInterfaceTreeNode") = Nothing

            'The current database name logged on the database
            SessionState.Item("DesignerCurrentDatabase") = Nothing

            'Which right top-level tab was shown before the application was closed
            SessionState.Item("DesignerCurrentTab") = Nothing

            'Which database tab was being viewed before the application was closed
            SessionState.Item("DesignerCurrentDBTab") = Nothing

            SessionState.Item("DesignerLastDirectory") = Nothing
            SessionState.Item("DesignerLastDatabaseLinkPage") = Nothing
            SessionState.Item("DesignerLastDatabaseUnlinkPage") = Nothing
            SessionState.Item("DesignerLastDatabase") = Nothing

            'save the application root controller name
            SessionState.Item("DesignerLastApplicationPage") = Nothing
            SessionState.Item("DesignerLastApplicationTreeNode") = Nothing

            SessionState.Item("DesignerShowedDBDialog") = Nothing
            SessionState.Item("DesignerLastDBTreeNode") = Nothing

            ' Need to reset the target count for each application.
            SessionState.Item("DesignerTargetCount") = Nothing

            ' Need to reset the server type for each application. 
            SessionState.Item("WhichServer") = Nothing

            ' Need to reset the check license variable. 
            SessionState.Item("DesignerCheckedLicense") = Nothing

            'Need to set the app info after an app is opened or changed
            SessionState.Item("AppShortName") = ""
            SessionState.Item("AppDirectory") = ""
            SessionState.Item("AppVirtualDirectory") = ""
            SessionState.Item("AppNamespace") = ""
        End Sub

        ''' <summary>
        ''' Answers by fully opening the folder through OpenApplicationDirectory. A True result
        ''' therefore also leaves the folder as the open application with a freshly reset session,
        ''' and a False result caused by an unknown theme posts an error message.
        ''' </summary>
        Friend Shared Function IsSystemFolder(ByVal applicationDirectory As String) As Boolean
            Return (OpenApplicationDirectory(applicationDirectory, Nothing))
        End Function

        Friend Shared Function OpenApplicationDirectory(ByVal applicationDirectory As String, ByVal appNamespace As String) As Boolean
            ' A missing folder returns False before any state is touched, so the previously open
            ' application stays in the session.
            If Not System.IO.Directory.Exists(applicationDirectory) Then
                Return False
            End If

            Dim appDirectory As String
            Dim strDisplayName As String
            Dim strNamespace As String = ""
            'remove trailing \ if exists.
            appDirectory = applicationDirectory.Trim("\".ToCharArray)

            ' If the user has already chosen an application, reset the context
            ResetSessionState()

            ' Set the current directory
            SessionState.Item("AppDirectory") = appDirectory
            ' Setting AppDirectory has to come after ResetSessionState, which blanks it. Trim
            ' above strips backslashes from both ends of the path, and the parent of the result
            ' becomes the default directory: C:\Apps\Orders\ gives C:\Apps.
            DesignerSettings.Current.Defaultdirectory = System.IO.Path.GetDirectoryName(appDirectory)
            ' The settings are read afresh from the folder's AppInfo.xml, also when the same
            ' folder was open before.
            AppInfoSettings.GetApplicationSettings()

            ' Name, virtual directory and namespace fall back to an empty string when AppInfo.xml
            ' lacks the option.
            strDisplayName = AppInfoSettings.Current.GetOptionString("Name", Nothing, "")

            Dim appVirtualDirectory As String = AppInfoSettings.Current.GetOptionString("VirtualDirectory", Nothing, "")

            strNamespace = AppInfoSettings.Current.GetOptionString("Namespace", Nothing, "")

            'An existing app without a Namespace uses its Short Name as the Namespace.
            If (IsNothing(strNamespace) Or strNamespace = "") Then
                ' For example, Name "Orders" with no Namespace option stores "Orders" as
                ' AppNamespace.
                strNamespace = strDisplayName
            End If

            SessionState.Item("AppShortName") = strDisplayName
            SessionState.Item("AppVirtualDirectory") = appVirtualDirectory
            SessionState.Item("AppNamespace") = strNamespace

            ' Check whether the page style used by the application exists
            Dim themeName As String
            Dim directoryExistsWithDir As Boolean
            Dim existingThemeNames() As String = SharedUtils.GetAvailableThemeNames()

            themeName = AppInfoSettings.Current.GetOptionString("Theme", Nothing, "")
            ' CurrentTheme has to be set before Array.Exists runs, because MatchesCurrentTheme
            ' compares each installed theme name against it.
            CurrentTheme = themeName

            ' The literal name "K2" passes even when it is not installed. On failure the session
            ' has already been reset and points at the new folder; the start dialog is closed and
            ' False is returned.
            If Not Array.Exists(existingThemeNames, AddressOf MatchesCurrentTheme) AndAlso themeName <> "K2" Then
                MessageHub.PostMessage(MessageHub.MessageLevel.InternalError, "The application located in " & applicationDirectory & " could not be opened." & _
                 "  It uses a page style called """ & themeName & """ which does not exist in " & _
                 SharedUtils.GetDesignThemesPath("", "") & ".  If this is " & _
                 "a custom page style you will need to migrate the page style files to this version of GalvaVik Designer.", MessageHub.MessagePriority.High, False)

                CloseAppStartDialog()
                Return False

            End If

            ' Theme settings, the application schema cache and linked tables are reloaded only
            ' after the theme check passes, so a rejected folder does not reload them.
            ThemeSettings.ReInitialize(AppInfoSettings.Current.GetOptionString("Theme", Nothing, ""))
            Schema.ApplicationCache.Reset()
            SchemaManagement.Common.LoadLinkedTables()

            ' Make sure that the next time Designer is run, it will be
            ' pointing to the last opened application.
            Try
                ' The stored last-opened path is compared exactly. When it differs, the setting is
                ' replaced and the cached application list cleared. A failure here is logged as a
                ' warning and does not stop the open.
                Dim strRoot As String = DesignerSettings.Current.LastOpenApplication
                If IsNothing(strRoot) OrElse Not (strRoot = appDirectory) Then
                    DesignerSettings.Current.LastOpenApplication = appDirectory
                    ' The recent-application list held for the Start page is read again from it.
                    DesignerCache._applicationList = Nothing
                End If
            Catch ex As Exception
                DesignerUtilities.LogCaughtException(ex, "Error while updating last opened application setting", "OpenApplicationByDirectory", EventLogEntryType.Warning)
            End Try

            directoryExistsWithDir = False

            Try
                ' The bin folder is created when missing; a failure while doing so is ignored, and
                ' the open still returns True.
                Dim directoryWithDir As String = SharedUtils.GetApplicationPath("bin", "")

                ' Ensure that the directory with assemblies for the application is present.
                If Not System.IO.Directory.Exists(directoryWithDir) Then
                    System.IO.Directory.CreateDirectory(directoryWithDir)
                End If
            Catch ex As Exception
                ' Ignore the exception. 
            End Try

            Return True

        End Function

        ''' <summary>
        ''' Predicate for Array.Exists: invariant, case-insensitive equality with CurrentTheme, so
        ''' "Blue" matches "blue".
        ''' </summary>
        Private Shared Function MatchesCurrentTheme(ByVal themeName As String) As Boolean
            Return themeName.Equals(CurrentTheme, StringComparison.InvariantCultureIgnoreCase)
        End Function

        ''' <summary>
        ''' True when the session short name is neither Nothing nor empty; the getter is called once
        ''' for each of the two tests.
        ''' </summary>
        Friend Shared Function HasApplicationShortName() As Boolean
            If Not IsNothing(GetApplicationShortName()) Then
                If GetApplicationShortName().Length > 0 Then
                    Return True
                End If
            End If
            Return False
        End Function

        Friend Shared Function GetApplicationShortName() As String
            Return SessionState.ItemAsString("AppShortName")
        End Function

        Friend Shared Function GetCodeLanguage() As System.Management.CodeLanguage
            Return AppInfoSettings.Current.GetCodeLanguageFromString()
        End Function

        ''' <summary>
        ''' Project template path for the application's code language and the project file format
        ''' ApplicationProjectBuilder reports. RestoreFromTemplate and CleanupTroubleshootingFiles
        ''' use it as the folder that holds template files.
        ''' </summary>
        Friend Shared Function GetProjectFileName() As String
            Return DesignerUtilities.GetProjectTemplatePath(GetCodeLanguage(), ApplicationProjectBuilder.GetProjectFileFormat())
        End Function

        ''' <summary>
        ''' Writes the page style name into Styles\BaseStyles.css when the file exists and its text,
        ''' as ToDisplayPath returns it, does not yet contain the name in any letter case. Returns
        ''' False only when MigrationHelpers reports the file cannot be saved. An empty name or a
        ''' missing file returns True without writing.
        ''' </summary>
        Friend Shared Function UpdateBaseStylesheet(ByVal strPageStyleName As String) As Boolean
            Dim cssApplicationFilePath As String = GetStylesDirectory(True) & "\BaseStyles.css"

            If Not IsNothing(strPageStyleName) AndAlso strPageStyleName <> "" AndAlso System.IO.File.Exists(cssApplicationFilePath) Then
                Dim existingCSS As String = DesignerUtilities.ToDisplayPath(cssApplicationFilePath)
                If StringUtils.InvariantUCase(existingCSS).IndexOf(StringUtils.InvariantUCase(strPageStyleName), StringComparison.InvariantCulture) < 0 Then
                    If MigrationHelpers.CheckIfSaveSuccess(cssApplicationFilePath, False, True, "modified") Then
                        SharedUtils.WriteTextFile(cssApplicationFilePath, strPageStyleName, True, True)
                    Else
                        Return False
                    End If
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' Same test as UpdateBaseStylesheet, without writing: True when BaseStyles.css exists and
        ''' contains the style name in any letter case. An empty name, a missing file or no match
        ''' gives False.
        ''' </summary>
        Friend Shared Function HasBaseStylesheetContent(ByVal strPageStyleName As String) As Boolean
            Dim cssFilePath As String = GetStylesDirectory(True) & "\BaseStyles.css"

            If Not (IsNothing(strPageStyleName)) AndAlso Not (strPageStyleName = "") AndAlso System.IO.File.Exists(cssFilePath) Then
                Dim existingCSS As String = DesignerUtilities.ToDisplayPath(cssFilePath)
                If StringUtils.InvariantUCase(existingCSS).IndexOf(StringUtils.InvariantUCase(strPageStyleName), StringComparison.InvariantCulture) >= 0 Then
                    Return True
                End If
                Return False
            End If
            Return False
        End Function

        ''' <summary>
        ''' A file counts as a base code file when its name without extension starts with "Base" in
        ''' any case. It must also either lie under the data access or business layer folder with
        ''' the language's code extension, or lie elsewhere in the application with that extension
        ''' and a same-named .html file beside it.
        ''' </summary>
        Friend Shared Function IsBaseCodeFile(ByVal sFileName As String) As Boolean

            If IsNothing(sFileName) OrElse (sFileName = "") Then
                Return False
            End If

            If Not File.Exists(sFileName) Then
                Return False
            End If

            Dim sFileExtension As String
            Dim bIsStandardFile As Boolean = False

            ' Sanity check that this is not a non-controller file
            sFileExtension = Path.GetFileNameWithoutExtension(sFileName)
            ' The variable holds the name without extension: for "BaseOrders.vb" it is
            ' "BaseOrders", which passes this test.
            If StringUtils.InvariantUCase(sFileExtension).StartsWith(StringUtils.InvariantUCase("BASE")) Then
                Dim propertiesFileSuffix As String
                Dim strAppDirectory As String
                Dim strVirtualDirectory As String
                Dim targetPrefix As String = GetBaseDirectory()
                strVirtualDirectory = GetTemplateDirectory()
                strAppDirectory = SharedUtils.GetApplicationDirectory()

                'properties file ends with the language file suffix ".vb" or ".cs"
                propertiesFileSuffix = ""

                ' The suffix follows the application's code language: ".cs" for C# and ".vb" for
                ' VB.
                Select Case GetCodeLanguage()
                    Case System.Management.CodeLanguage.CSharp
                        propertiesFileSuffix = ".cs"
                    Case System.Management.CodeLanguage.VB
                        propertiesFileSuffix = ".vb"
                End Select

                ' The prefix tests compare upper-cased full paths, so sFileName must be absolute
                ' and begin with the same folder text these helpers return. The data access and
                ' business layer tests are tried before the general application folder test, so a
                ' file under those folders does not need an .html partner.
                If StringUtils.InvariantUCase(sFileName).StartsWith(StringUtils.InvariantUCase(targetPrefix)) OrElse StringUtils.InvariantUCase(sFileName).StartsWith(StringUtils.InvariantUCase(strVirtualDirectory)) Then
                    If StringUtils.InvariantUCase(sFileName).EndsWith(StringUtils.InvariantUCase(propertiesFileSuffix)) Then
                        bIsStandardFile = True
                    End If
                ElseIf StringUtils.InvariantUCase(sFileName).StartsWith(StringUtils.InvariantUCase(strAppDirectory)) AndAlso StringUtils.InvariantUCase(sFileName).EndsWith(StringUtils.InvariantUCase(propertiesFileSuffix)) Then
                    ' Example: C:\App\Shared\BaseOrders.vb counts only when
                    ' C:\App\Shared\BaseOrders.html exists.
                    Dim strHTMLFileName As String = System.IO.Path.ChangeExtension(sFileName, ".html")
                    If System.IO.File.Exists(strHTMLFileName) Then
                        bIsStandardFile = True
                    End If
                End If
            End If
            Return bIsStandardFile
        End Function

        ''' <summary>
        ''' A short name of "Orders" gives "/Orders/"; an empty or Nothing short name gives "//".
        ''' </summary>
        Friend Shared Function GetAppUrlPrefix() As String
            Return "/" & GetApplicationShortName() & "/"
        End Function

        ''' <summary>
        ''' True when the file name starts with "I" and the component it names has both its .xml
        ''' definition and its .html layout in the code-behind folder, with any App_Code segment
        ''' removed. bUseFullPath says whether sFilePath is a full path, of which only the file name
        ''' is used, or already a bare name.
        ''' </summary>
        Friend Shared Function HasGeneratedInterfacePair(ByVal sFilePath As String, ByVal bUseFullPath As Boolean, ByVal strCodeBehindDirectory As String) As Boolean

            If IsNothing(sFilePath) OrElse (sFilePath = "") Then
                Return False
            End If

            Dim sFileName As String = ""
            Dim bIsComponent As Boolean = False
            If bUseFullPath Then
                sFileName = Path.GetFileName(sFilePath)
            Else
                sFileName = sFilePath
            End If
            ' The test is case-insensitive, so a name starting with a lowercase "i" also passes.
            If StringUtils.InvariantUCase(sFileName).StartsWith(StringUtils.InvariantUCase("I")) Then
                Dim appCodeFolder As String
                Dim componentHtmlFile As String
                ' The leading letter is dropped, then the extension: "IOrders.vb" becomes
                ' "Orders".
                Dim sNoComponentName As String = sFileName.Remove(0, 1)

                sNoComponentName = Path.GetFileNameWithoutExtension(sNoComponentName)
                appCodeFolder = "\App_Code"
                ' Example: C:\App\App_Code\Shared becomes C:\App\Shared, where Orders.xml and
                ' Orders.html are looked for.
                If StringUtils.InvariantUCase(strCodeBehindDirectory).IndexOf(StringUtils.InvariantUCase(appCodeFolder), StringComparison.InvariantCulture) >= 0 Then
                    strCodeBehindDirectory = strCodeBehindDirectory.Replace(appCodeFolder, "")
                End If
                Dim componentCdfFile As String = strCodeBehindDirectory & "\" & sNoComponentName & ".xml"
                componentHtmlFile = strCodeBehindDirectory & "\" & sNoComponentName & ".html"
                If File.Exists(componentCdfFile) AndAlso File.Exists(componentHtmlFile) Then
                    bIsComponent = True
                End If

            End If
            Return bIsComponent

        End Function

#End Region

#Region "Directory Path methods"

        Friend Shared Function GetSharedDirectory() As String
            Return SharedUtils.GetApplicationDirectory() & "\Shared"
        End Function

        ''' <summary>
        ''' With bUseFullPath this returns the absolute Styles folder of the open application;
        ''' otherwise it returns the bare folder name for relative use.
        ''' </summary>
        Friend Shared Function GetStylesDirectory(ByVal bUseFullPath As Boolean) As String
            If bUseFullPath Then
                Return SharedUtils.GetApplicationDirectory() & "\Styles"
            End If
            Return "Styles"
        End Function

        Friend Shared Function GetSecurityDirectory(ByVal bUseFullPath As Boolean) As String
            If bUseFullPath Then
                Return SharedUtils.GetApplicationDirectory() & "\Security"
            End If
            Return "Security"
        End Function

        ''' <summary>
        ''' True when folderName equals one of the reserved folders, compared case-insensitively and
        ''' as a whole name. With bUseFullPath the candidates carry the application folder and a
        ''' backslash in front, so folderName must be a full path such as C:\App\bin. Without it, a
        ''' bare name such as "BIN" matches.
        ''' </summary>
        Friend Shared Function IsReservedFolder(ByVal folderName As String, Optional ByVal bUseFullPath As Boolean = False) As Boolean

            Dim index As Integer
            Dim arTreeNodesToIgnore As New ArrayList

            ' Entries are lower-cased here and upper-cased again when compared, so only the final
            ' upper-case comparison decides a match.
            If Not bUseFullPath Then
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase("BaseClasses"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase("bin"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase("Business Layer"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase("DataAccess"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase("Data Access Layer"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase("doc"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase("StoredProcedures"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase("_vti_cnf"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase("Web References"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase("TestConfiguration"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase("Troubleshooting"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase("App_GlobalResources"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase("AzManDemoStore"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase("FCKeditor"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase("Temp"))
            Else
                Dim appDirectory As String = SharedUtils.GetApplicationDirectory() & "\"

                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase(appDirectory & "BaseClasses"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase(appDirectory & "bin"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase(appDirectory & "Business Layer"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase(appDirectory & "DataAccess"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase(appDirectory & "Data Access Layer"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase(appDirectory & "doc"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase(appDirectory & "StoredProcedures"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase(appDirectory & "_vti_cnf"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase(appDirectory & "Web References"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase(appDirectory & "TestConfiguration"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase(appDirectory & "Troubleshooting"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase(appDirectory & "App_GlobalResources"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase(appDirectory & "AzManDemoStore"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase(appDirectory & "FCKeditor"))
                arTreeNodesToIgnore.Add(StringUtils.InvariantLCase(appDirectory & "Temp"))
            End If

            ' Linear scan; the first equal entry returns True, and no match returns False.
            Dim nodeToCheck As String
            For index = 0 To arTreeNodesToIgnore.Count - 1
                nodeToCheck = CType(arTreeNodesToIgnore(index), String)
                If StringUtils.InvariantUCase(nodeToCheck).Equals(StringUtils.InvariantUCase(folderName)) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Same matching as IsReservedFolder over a shorter list of standard folders. Entries keep
        ''' their casing, but the comparison is still case-insensitive. An empty or Nothing name
        ''' returns False before the list is built.
        ''' </summary>
        Friend Shared Function IsStandardFolder(ByVal folderName As String, Optional ByVal bUseFullPath As Boolean = False) As Boolean

            If IsNothing(folderName) OrElse (folderName = "") Then
                Return False
            End If

            Dim index As Integer
            Dim arTreeNodesToIgnore As New ArrayList

            If Not bUseFullPath Then
                arTreeNodesToIgnore.Add("Header and Footer")
                arTreeNodesToIgnore.Add("Images")
                arTreeNodesToIgnore.Add("Menu Panels")
                arTreeNodesToIgnore.Add("Shared")
                arTreeNodesToIgnore.Add("Styles")
                arTreeNodesToIgnore.Add("App_Code")
                ' "Temp" is in both lists, so it counts as both reserved and standard.
                arTreeNodesToIgnore.Add("Temp")
            Else
                Dim appDirectory As String = SharedUtils.GetApplicationDirectory() & "\"

                arTreeNodesToIgnore.Add(appDirectory & "Header and Footer")
                arTreeNodesToIgnore.Add(appDirectory & "Images")
                arTreeNodesToIgnore.Add(appDirectory & "Menu Panels")
                arTreeNodesToIgnore.Add(appDirectory & "Shared")
                arTreeNodesToIgnore.Add(appDirectory & "Styles")
                arTreeNodesToIgnore.Add(appDirectory & "App_Code")
                arTreeNodesToIgnore.Add(appDirectory & "Temp")
            End If

            Dim nodeToCheck As String
            For index = 0 To arTreeNodesToIgnore.Count - 1
                nodeToCheck = CType(arTreeNodesToIgnore(index), String)
                If StringUtils.InvariantUCase(nodeToCheck).Equals(StringUtils.InvariantUCase(folderName)) Then
                    Return True
                End If
            Next
            Return False
        End Function

#End Region

#Region "Attribute Values"

        ''' <summary>
        ''' Returns the virtual directory stored when the folder was opened. It falls back to the
        ''' short name only when the session value is Nothing; an empty string is returned as it is.
        ''' </summary>
        Friend Shared Function GetAppVirtualDirectory() As String
            Dim appVirtualDirectory As String = SessionState.ItemAsString("AppVirtualDirectory")
            If IsNothing(appVirtualDirectory) Then
                appVirtualDirectory = GetApplicationShortName()
            End If

            Return appVirtualDirectory
        End Function

        Friend Shared Function GetAppNamespace() As String
            Return SessionState.ItemAsString("AppNamespace")
        End Function

        ''' <summary>
        ''' Version taken from the loaded AppInfoSettings of the open application, unlike
        ''' ReadApplicationVersion, which reads a given folder.
        ''' </summary>
        Friend Shared Function GetApplicationVersion() As Version
            Return AppInfoSettings.Current.GetVersionAsVersion()
        End Function

        ''' <summary>
        ''' read application's version from its AppInfo.xml file
        ''' </summary>
        ''' <param name="strApplicationDirectory">the application path</param>
        ''' <returns>System.Version</returns>
        Friend Shared Function ReadApplicationVersion(ByVal strApplicationDirectory As String) As Version

            Dim appSettings As AppInfoSettings
            Dim appVersion As Version

            Try
                ' Loads the settings of the given folder rather than those of the open
                ' application.
                appSettings = AppInfoSettings.GetApplicationSettings(strApplicationDirectory)
                appVersion = appSettings.GetVersionAsVersion()
            Catch ex As Exception
                ' An InvalidOperationException is tolerated only for older applications: the
                ' version is then read from the root Version attribute. The error is rethrown when
                ' that attribute gives no version, or one of 5.2.0 or later. Example: attribute
                ' "4.3" returns 4.3, while "5.2.0" or "6.1" rethrows.
                If TypeOf ex Is System.InvalidOperationException Then
                    appVersion = GetVersionFromServiceStart(strApplicationDirectory)
                    If IsNothing(appVersion) OrElse appVersion.CompareTo(New Version(5, 2, 0)) >= 0 Then
                        Throw ex
                    End If
                Else
                    ' An exception whose message is exactly "FailedOpeningReadOnlyAppInfo" is
                    ' rethrown unchanged.
                    If ex.Message = "FailedOpeningReadOnlyAppInfo" Then
                        Throw ex
                    End If
                    ' Access errors are wrapped in a new exception whose message adds steps for
                    ' making AppInfo.xml writable, with the original kept as InnerException. Other
                    ' errors are rethrown as they are.
                    If TypeOf ex Is UnauthorizedAccessException Then
                        Dim message As String = ex.Message & ControlChars.NewLine
                        message = message & "This may happen because the file is read-only or in use by another program." & ControlChars.NewLine
                        message = message & "The AppInfo.xml file must be updateable when running GalvaVik Designer." & ControlChars.NewLine
                        message = message & "If the file is checked into a source code control system, please check out the file before opening the application." & ControlChars.NewLine
                        message = message & "If the file is set as read-only, please mark it as writable." & ControlChars.NewLine
                        message = message & "If another program has the file open, please exit the other program before opening the application. " & ControlChars.NewLine
                        Dim newException As New Exception(message, ex)
                        Throw newException
                    End If
                    Throw ex
                End If
            End Try

            Return appVersion
        End Function

        ''' <summary>
        ''' Through ReadConfigSetting, a missing or empty Navigation key gives
        ''' "Shared/Default.aspx".
        ''' </summary>
        Friend Shared Function GetDefaultPage() As String
            Return ReadConfigSetting(ApplicationSettings.ConfigurationKey.Navigation)
        End Function

        Friend Shared Sub SetDefaultPage(ByVal strNavigationPath As String)
            WriteConfigSetting(ApplicationSettings.ConfigurationKey.Navigation, strNavigationPath)
        End Sub

        ''' <summary>
        ''' Login page path from web.config, with backslashes turned to slashes and an empty value
        ''' returned as Nothing by ReadConfigSetting.
        ''' </summary>
        Friend Shared Function GetConfigValueKey6() As String
            Return ReadConfigSetting(ApplicationSettings.ConfigurationKey.Login)
        End Function

        ''' <summary>
        ''' Stored through WriteConfigSetting, which strips "../" and saves web.config at once.
        ''' </summary>
        Friend Shared Sub SetConfigValueKey6(ByVal strLoginPath As String)
            WriteConfigSetting(ApplicationSettings.ConfigurationKey.Login, strLoginPath)
        End Sub

        ''' <summary>
        ''' Error page path, read with the same normalisation as the other keys.
        ''' </summary>
        Friend Shared Function GetConfigValueKey7() As String
            Return ReadConfigSetting(ApplicationSettings.ConfigurationKey.ErrorPage)
        End Function

        Friend Shared Sub SetConfigValueKey7(ByVal strErrorPagePath As String)
            WriteConfigSetting(ApplicationSettings.ConfigurationKey.ErrorPage, strErrorPagePath)
        End Sub

        ''' <summary>
        ''' Error template path, read with the same normalisation as the other keys.
        ''' </summary>
        Friend Shared Function GetConfigValueKey11() As String
            Return ReadConfigSetting(ApplicationSettings.ConfigurationKey.ErrorTemplate)
        End Function

        Friend Shared Sub SetConfigValueKey11(ByVal strErrorTemplatePath As String)
            WriteConfigSetting(ApplicationSettings.ConfigurationKey.ErrorTemplate, strErrorTemplatePath)
        End Sub

        ''' <summary>
        ''' The connection name also passes through the backslash-to-slash change in
        ''' ReadConfigSetting.
        ''' </summary>
        Friend Shared Function GetConfigValueKey10() As String
            Return ReadConfigSetting(ApplicationSettings.ConfigurationKey.Connection)
        End Function

        Friend Shared Sub SetConfigValueKey10(ByVal strConnectionName As String)
            WriteConfigSetting(ApplicationSettings.ConfigurationKey.Connection, strConnectionName)
        End Sub

        ''' <summary>
        ''' Reads one key with a new WebConfigEditor, so each call sees the file as currently
        ''' stored. A present, non-empty value is trimmed. For Navigation a missing or empty value
        ''' becomes "Shared/Default.aspx"; for any other key it gives Nothing.
        ''' </summary>
        Friend Shared Function ReadConfigSetting(ByVal key As ApplicationSettings.ConfigurationKey) As String
            Dim settings As WebConfigEditor
            Dim item As AppSettingsItem
            Dim strValue As String = Nothing
            settings = New WebConfigEditor()

            item = settings.GetSetting(key)
            If Not (IsNothing(item)) AndAlso item.Value.Length > 0 Then
                strValue = item.Value.Trim
            ElseIf key = ApplicationSettings.ConfigurationKey.Navigation Then
                strValue = "Shared/Default.aspx"
            End If

            'return Nothing if nothing was obtained
            If Not (IsNothing(strValue)) Then
                If (strValue.Length > 0) Then
                    strValue = strValue.Replace("\", "/")
                Else
                    strValue = Nothing
                End If
            End If
            Return strValue
        End Function

        ''' <summary>
        ''' Saves one key. Every "../" is removed first, so "../Shared/Login.aspx" is stored as
        ''' "Shared/Login.aspx" and "../../x.aspx" as "x.aspx". The file is saved right after the
        ''' single change.
        ''' </summary>
        Friend Shared Sub WriteConfigSetting(ByVal key As ApplicationSettings.ConfigurationKey, ByVal strFilePath As String)
            Dim settings As WebConfigEditor
            Dim strPath As String = ""

            'replace incorrect relative paths (../file) with correct relative paths (file)
            strPath = strFilePath.Replace("../", "")

            settings = New WebConfigEditor()
            settings.SetSetting(key, strPath)
            settings.Save(False)
        End Sub

        Friend Shared Function GetHttpBaseUrl() As String
            Dim appSettings As New WebConfigEditor()
            Dim strBasePagePath As String = Nothing
            Dim item As AppSettingsItem = appSettings.GetSetting(ApplicationSettings.ConfigurationKey.BaseApplicationPage.ToString())

            If Not (IsNothing(item)) Then
                Dim appPage As String = item.Value.Trim
                If appPage.StartsWith("http://") Or appPage.StartsWith("https://") Then
                    Return appPage
                End If
                Return Nothing
            End If

            Return strBasePagePath
        End Function

        ''' <summary>
        ''' Builds the browser URL of the application's start page. An absolute Navigation value is
        ''' used as it is. Otherwise the base URL gets a port when needed, then a slash, then the
        ''' virtual directory, except for 2.0 and 3.5 applications outside the default site, and
        ''' finally the navigation path.
        ''' </summary>
        Friend Shared Function BuildApplicationUrl() As String

            Dim strAppURL As New System.Text.StringBuilder()

            Dim strNavigationPath As String = GetDefaultPage()
            Dim strServerName As String = DesignerMode.GetServerName()

            If strNavigationPath.StartsWith("http://") Or strNavigationPath.StartsWith("https://") Then
                strAppURL.Append(strNavigationPath)
            Else
                Dim wfv As DesignerSettings.WhichFrameworkVersion
                Dim strPortNumber As String
                Dim strBasePageURL As String = GetHttpBaseUrl()

                If IsNothing(strBasePageURL) Then
                    strBasePageURL = "http://" & strServerName
                End If
                wfv = AppInfoSettings.Current.GetFrameworkFromString()

                ' For 2.0 and 3.5 applications outside the default site, the whole base URL is
                ' lower-cased and the server name in it replaced by "localhost".
                If wfv = DesignerSettings.WhichFrameworkVersion.DotNet_3_5 OrElse wfv = DesignerSettings.WhichFrameworkVersion.DotNet_2_0 Then
                    If DesignerMode.IsDefaultSite() = False Then
                        strBasePageURL = strBasePageURL.ToLower.Replace(strServerName.ToLower, "localhost")
                    End If
                End If

                strAppURL.Append(strBasePageURL)

                strPortNumber = DesignerMode.GetServerPortNumber(False)
                If Not (strPortNumber = "80") AndAlso strAppURL.ToString.Substring(strAppURL.ToString.IndexOf("://", StringComparison.InvariantCulture) + 3).IndexOf(":", StringComparison.InvariantCulture) < 0 Then
                    strAppURL.Append(":")
                    strAppURL.Append(strPortNumber)
                End If

                ' A navigation path starting with "/" is taken as rooted at the site, so neither a
                ' slash nor the virtual directory is inserted before it.
                If Not (strNavigationPath.StartsWith("/")) Then
                    If Not strAppURL.ToString.EndsWith("/") Then
                        strAppURL.Append("/")
                    End If
                    If wfv <> DesignerSettings.WhichFrameworkVersion.DotNet_3_5 AndAlso wfv <> DesignerSettings.WhichFrameworkVersion.DotNet_2_0 Then
                        strAppURL.Append(GetAppVirtualDirectory())
                        strAppURL.Append("/")
                    ElseIf DesignerMode.IsDefaultSite() Then
                        strAppURL.Append(GetAppVirtualDirectory())
                        strAppURL.Append("/")
                    End If
                End If
                strAppURL.Append(strNavigationPath)
                ' Backslashes from the stored path become slashes in the finished URL.
                strAppURL = strAppURL.Replace("\", "/")
            End If

            Return strAppURL.ToString

        End Function

        ''' <summary>
        ''' Gets the application url of the given file path
        ''' </summary>
        ''' <param name="filepath">the file path to convert to a url</param>
        ''' <returns>String</returns>
        Friend Shared Function BuildPageUrl(ByVal filepath As String, Optional ByVal bHttpNavigation As Boolean = False) As String
            Dim sAppUrl As String = ""
            Dim isNotRunTimePage As Boolean = StringUtils.InvariantUCase(filepath).EndsWith("." & StringUtils.InvariantUCase(DesignerUtilities.GetProjectExtension(GetCodeLanguage()))) Or _
                               StringUtils.InvariantUCase(filepath).EndsWith(".HTML") Or _
                               StringUtils.InvariantUCase(filepath).EndsWith(".HTM") Or _
                               StringUtils.InvariantUCase(filepath).EndsWith(".ASPX")
            Dim isAUserControl As Integer
            If (bHttpNavigation) AndAlso (StringUtils.InvariantUCase(filepath).EndsWith(".ASCX")) Then
                isAUserControl = 1
            Else
                isAUserControl = 0
            End If

            ' isAUserControl holds 0 or 1 and is used here as a Boolean.
            If isNotRunTimePage Or (isAUserControl) Then
                Dim strAppLocation As String = SharedUtils.GetApplicationDirectory()
                Dim strPageFileName As String
                Dim strInputFileSub As String
                Dim bFramework1 As DesignerSettings.WhichFrameworkVersion
                Dim iLength As Integer
                Dim sPortNumber As String
                Dim strServerName As String
                Dim strAppName1 As String
                Dim strAppName As String = GetAppVirtualDirectory()
                strInputFileSub = ""
                strPageFileName = filepath
                iLength = filepath.LastIndexOf("\", StringComparison.InvariantCulture)
                If iLength >= 0 Then
                    strPageFileName = filepath.Substring(iLength + "\".Length)
                End If
                strInputFileSub = filepath

                strAppName1 = GetHttpBaseUrl()
                strServerName = DesignerMode.GetServerName()
                If IsNothing(strAppName1) Then
                    strAppName1 = "http://" & strServerName
                End If
                bFramework1 = AppInfoSettings.Current.GetFrameworkFromString()
                If bFramework1 = DesignerSettings.WhichFrameworkVersion.DotNet_3_5 OrElse bFramework1 = DesignerSettings.WhichFrameworkVersion.DotNet_2_0 Then
                    If DesignerMode.IsDefaultSite() = False Then
                        strAppName1 = strAppName1.ToLower.Replace(strServerName.ToLower, "localhost")
                    End If
                End If
                ' Default Port number is 80.
                sPortNumber = DesignerMode.GetServerPortNumber(False)
                If Not (sPortNumber = "80") AndAlso strAppName1.Substring(strAppName1.IndexOf("://", StringComparison.InvariantCulture) + 3).IndexOf(":", StringComparison.InvariantCulture) < 0 Then
                    strAppName1 = strAppName1 & ":" & sPortNumber
                End If
                ' The project file itself opens the application's default page.
                If filepath.ToUpper(System.Globalization.CultureInfo.InvariantCulture).EndsWith("." & StringUtils.InvariantUCase(DesignerUtilities.GetProjectExtension(GetCodeLanguage()))) Then
                    Dim defaultPage As String = GetDefaultPage()
                    sAppUrl = strAppName1 & "/" & defaultPage
                    sAppUrl = sAppUrl.Replace("\", "/")
                Else
                    ' Removing the application folder text leaves a path with a leading backslash.
                    ' Only 2.0 and 3.5 applications outside the default site leave out the virtual
                    ' directory.
                    If bFramework1 = DesignerSettings.WhichFrameworkVersion.DotNet_3_5 OrElse bFramework1 = DesignerSettings.WhichFrameworkVersion.DotNet_2_0 Then
                        If Not DesignerMode.IsDefaultSite() Then
                            sAppUrl = strAppName1 & filepath.Replace(strAppLocation, "")
                        Else
                            sAppUrl = strAppName1 & "/" & strAppName & filepath.Replace(strAppLocation, "")
                        End If
                    Else
                        sAppUrl = strAppName1 & "/" & strAppName & filepath.Replace(strAppLocation, "")
                    End If

                    ' An .html layout with a same-named .xml definition beside it is a generated
                    ' page, so its URL ends in .aspx instead. Example: C:\App\Shared\Home.html
                    ' with Home.xml beside it and virtual directory "App" gives the base followed
                    ' by "/App/Shared/Home.aspx" once slashes are fixed. This .html test is
                    ' case-sensitive.
                    If filepath.EndsWith(".html") AndAlso System.IO.File.Exists(filepath.Replace(".html", ".xml")) Then
                        Dim filepos As Integer = -1
                        filepos = sAppUrl.LastIndexOf(".", StringComparison.InvariantCulture)
                        If filepos >= 0 Then
                            sAppUrl = sAppUrl.Substring(0, filepos) & ".aspx"
                        End If
                    End If
                    sAppUrl = sAppUrl.Replace("\", "/")
                End If
                ' Encoding runs on the whole URL after the slashes are fixed.
                sAppUrl = DesignerUtilities.EncodeUrlPath(sAppUrl)
            End If
            Return sAppUrl
        End Function

        ''' <summary>
        ''' Base URL plus the virtual directory, by the same rules as BuildApplicationUrl. 2.0 and
        ''' 3.5 applications outside the default site get only the host and port.
        ''' </summary>
        Friend Shared Function BuildApplicationRootUrl() As String

            Dim wfv As DesignerSettings.WhichFrameworkVersion
            Dim strPortNumber As String
            Dim strServerName As String
            Dim strBasePageURL As String = GetHttpBaseUrl()
            strServerName = DesignerMode.GetServerName()

            If IsNothing(strBasePageURL) Then
                strBasePageURL = "http://" & strServerName
            End If
            wfv = AppInfoSettings.Current.GetFrameworkFromString()
            If wfv = DesignerSettings.WhichFrameworkVersion.DotNet_3_5 OrElse wfv = DesignerSettings.WhichFrameworkVersion.DotNet_2_0 Then
                If DesignerMode.IsDefaultSite() = False Then
                    strBasePageURL = strBasePageURL.ToLower.Replace(strServerName.ToLower, "localhost")
                End If
            End If

            strPortNumber = DesignerMode.GetServerPortNumber(False)
            If Not (strPortNumber = "80") AndAlso strBasePageURL.Substring(strBasePageURL.IndexOf("://", StringComparison.InvariantCulture) + 3).IndexOf(":", StringComparison.InvariantCulture) < 0 Then
                strBasePageURL = strBasePageURL & ":" & strPortNumber
            End If
            Dim strAppName As String = GetAppVirtualDirectory()

            Dim strAppURL As String = ""
            If wfv = DesignerSettings.WhichFrameworkVersion.DotNet_3_5 OrElse wfv = DesignerSettings.WhichFrameworkVersion.DotNet_2_0 Then
                If Not DesignerMode.IsDefaultSite() Then
                    strAppURL = strBasePageURL
                Else
                    strAppURL = strBasePageURL & "/" & strAppName
                End If
            Else
                strAppURL = strBasePageURL & "/" & strAppName
            End If

            strAppURL = strAppURL.Replace("\", "/")
            strAppURL = DesignerUtilities.EncodeUrlPath(strAppURL)
            Return strAppURL
        End Function

        ''' <summary>
        ''' For 2.0 and 3.5 applications, looks in the Shared folder for the first .html file with a
        ''' same-named .xml and returns whether that component has an .aspx or .ascx file. Later
        ''' files are not examined, and when no such pair exists the result is False. Other
        ''' frameworks check for bin\&lt;short name&gt;.dll.
        ''' </summary>
        Friend Shared Function HasGeneratedPages() As Boolean
            Dim wfv As DesignerSettings.WhichFrameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()
            Dim sharedFolder As DirectoryInfo
            Dim htmlFile As FileInfo
            Dim htmlFiles() As FileInfo
            Dim sharedPath, xmlFileName, ascxFileName, aspxFileName, assemblyPath As String

            If wfv = DesignerSettings.WhichFrameworkVersion.DotNet_3_5 OrElse wfv = DesignerSettings.WhichFrameworkVersion.DotNet_2_0 Then
                sharedPath = GetSharedDirectory()
                sharedFolder = New DirectoryInfo(sharedPath)
                htmlFiles = FileUtils.FindFiles(sharedFolder, "*.html", False)
                For Each htmlFile In htmlFiles
                    ' The extension is replaced by name: "Home.html" gives "Home.xml", "Home.aspx"
                    ' and "Home.ascx".
                    xmlFileName = htmlFile.Name.Replace(htmlFile.Extension, ".xml")
                    If File.Exists(sharedPath & "\" & xmlFileName) Then
                        aspxFileName = htmlFile.Name.Replace(htmlFile.Extension, ".aspx")
                        ascxFileName = htmlFile.Name.Replace(htmlFile.Extension, ".ascx")
                        If File.Exists(sharedPath & "\" & aspxFileName) Then
                            Return True
                        End If
                        If File.Exists(sharedPath & "\" & ascxFileName) Then
                            Return True
                        End If
                        Return False
                    End If
                Next
                Return False
            End If
            assemblyPath = SharedUtils.GetApplicationPath("bin", GetApplicationShortName() & ".dll")
            Return File.Exists(assemblyPath)
        End Function

        ''' <summary>
        ''' Searches the Bin folder with the pattern "&lt;short name&gt;.*.resx", so for "Orders"
        ''' the pattern is "Orders.*.resx".
        ''' </summary>
        Friend Shared Function GetResourceFiles() As FileInfo()
            Dim binFolder As DirectoryInfo
            Dim binPath As String = SharedUtils.GetApplicationPath("Bin", "")
            Dim resourceFiles() As FileInfo
            Dim searchPattern As String = GetApplicationShortName() & ".*.resx"
            binFolder = New DirectoryInfo(binPath)
            resourceFiles = FileUtils.FindFiles(binFolder, searchPattern, False)
            Return resourceFiles
        End Function

        Friend Shared Function GetXmlFiles() As FileInfo()
            Dim dataAccessFolder As DirectoryInfo
            Dim dataAccessPath As String = DesignerUtilities.GetDataAccessPath("", "")
            Dim xmlFiles() As FileInfo
            Dim searchPattern As String = "*.xml"
            dataAccessFolder = New DirectoryInfo(dataAccessPath)
            xmlFiles = FileUtils.FindFiles(dataAccessFolder, searchPattern, False)
            Return xmlFiles
        End Function

        Friend Shared Function GetSetLanguagePagePath() As String
            Return SharedUtils.GetApplicationDirectory() & "\Language\SetLanguagePage.xml"
        End Function

        ''' <summary>
        ''' Returns True when some component has a generated file missing or older than its layout
        ''' or definition, caching that file's path and time. A cached result is reused when the
        ''' file still exists and the cached time is later than its current write time, or when the
        ''' file was and still is missing. An equal or earlier time, a file that appeared or
        ''' vanished, or reset clears the cache and starts a new scan. A scan that finds nothing
        ''' returns False with the cache empty.
        ''' </summary>
        Friend Shared Function IsAppInfoCurrent(Optional ByVal reset As Boolean = False) As Boolean
            If reset Then
                AppInfoFilePath = Nothing
            ElseIf Not IsNothing(AppInfoFilePath) Then
                Dim emptyDate As DateTime = Nothing
                If File.Exists(AppInfoFilePath) Then
                    If Not IsNothing(AppInfoFileTimestamp) AndAlso AppInfoFileTimestamp <> emptyDate AndAlso AppInfoFileTimestamp > File.GetLastWriteTime(AppInfoFilePath) Then
                        Return True
                    End If
                    AppInfoFilePath = Nothing
                Else
                    If IsNothing(AppInfoFileTimestamp) OrElse AppInfoFileTimestamp = emptyDate Then
                        Return True
                    End If
                    AppInfoFilePath = Nothing
                End If
            End If
            ' The timestamp stays at its default when the found file does not exist, which marks
            ' the cached path as a missing file.
            AppInfoFileTimestamp = Nothing
            AppInfoFilePath = FindFirstOutdatedComponentFile()
            If IsNothing(AppInfoFilePath) Then
                Return False
            End If
            If File.Exists(AppInfoFilePath) Then
                AppInfoFileTimestamp = File.GetLastWriteTime(AppInfoFilePath)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Forces the next IsAppInfoCurrent call to scan again.
        ''' </summary>
        Friend Shared Sub ResetAppInfoCache()
            AppInfoFilePath = Nothing
            AppInfoFileTimestamp = Nothing
        End Sub

        ''' <summary>
        ''' Walks the component table row by row and returns the first generated file
        ''' GetOutdatedFileForComponent reports. Folder rows and rows without a definition path are
        ''' skipped, and an empty table returns Nothing at once.
        ''' </summary>
        Private Shared Function FindFirstOutdatedComponentFile() As String
            Dim rows() As DataRow
            Dim componentTable As DataTable = Nothing
            componentTable = ComponentTableBuilder.BuildComponentTable()
            If componentTable.Rows.Count <> 0 Then
                rows = componentTable.Select()
            Else
                Return Nothing
            End If
            ' Must be set before the loop, because the file-name helpers read SelectedCodeLanguage
            ' while each component is checked.
            SelectedCodeLanguage = GetCodeLanguage()
            Dim row As DataRow
            Dim cdfPath, outdatedFile As String
            For Each row In rows
                If CStr(row("Type")) <> "(folder)" Then
                    cdfPath = CStr(row("CDFPath"))
                    If cdfPath.Length <> 0 Then
                        outdatedFile = GetOutdatedFileForComponent(cdfPath)
                        If outdatedFile IsNot Nothing Then
                            Return outdatedFile
                        End If
                    End If
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Loads the component's definition and layout, records its name, folders and generated
        ''' file types in the shared fields, then compares file times. A missing layout file skips
        ''' the component. The shared fields are overwritten for each component checked.
        ''' </summary>
        Private Shared Function GetOutdatedFileForComponent(ByVal cdfPath As String) As String
            Dim generator As CodeGenerator.ComponentCodeGenerator
            Dim layoutElement As XmlElement
            Dim layoutPath As String
            Dim lastChanged, regenerateBefore As DateTime
            Dim definition As ComponentDefinitions.ComponentDefinition = ComponentDefinitionCache.GetComponentDefinition(cdfPath, False)
            ' The Layout attribute is a path relative to the application folder.
            layoutPath = SharedUtils.GetApplicationPath(definition.GetSelfAttribute("Layout"), "")
            If Not File.Exists(layoutPath) Then
                Return Nothing
            End If
            GenerateDirectory = SharedUtils.GetApplicationPath(definition.GetSelfAttribute("GenerateDirectory"), "")
            ComponentName = definition.GetSelfAttribute("Name")
            GenerateDirectoryName = definition.GetSelfAttribute("GenerateDirectory")
            layoutElement = CodeGenerator.ComponentLoader.LoadLayoutXml(layoutPath, False)
            ' The generator is created to ask for this component's file types.
            generator = CType(CodeGenerator.ComponentLoader.CreateComponent(layoutElement, definition, False), CodeGenerator.ComponentCodeGenerator)
            PrimaryFileType = generator.GetComponentFileType()
            SecondaryFileType = generator.GetSafeClassFileType()
            TertiaryFileType = generator.GetGeneratedClassFileType()
            ' Without the RegenerateFilesOlderThan option the limit is DateTime.MinValue, so any
            ' existing layout and definition pass this test. Example: with the option at noon and
            ' the newer of the two files written at 11:00, the component is skipped; written at
            ' 13:00, its outputs are compared with 13:00.
            regenerateBefore = AppInfoSettings.Current.GetOptionDate("RegenerateFilesOlderThan", Nothing, DateTime.MinValue)
            lastChanged = MiscUtils.Max(File.GetLastWriteTime(layoutPath), File.GetLastWriteTime(cdfPath))
            If lastChanged > regenerateBefore Then
                Return FindFileOlderThan(lastChanged)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Checks the component's generated files in order. The page file and the user control file
        ''' count as outdated when missing or older than changedTime; the controls code file counts
        ''' only when it exists and is older. The first hit is returned.
        ''' </summary>
        Private Shared Function FindFileOlderThan(ByVal changedTime As DateTime) As String
            Dim strCodeFile As String
            Dim strAspxFile As String = GetWebFormFilePath()
            If Not File.Exists(strAspxFile) OrElse File.GetLastWriteTime(strAspxFile) < changedTime Then
                Return strAspxFile
            End If

            Dim strUCFile As String = GetUserControlFilePath()
            If Not File.Exists(strUCFile) OrElse File.GetLastWriteTime(strUCFile) < changedTime Then
                Return strUCFile
            End If

            strCodeFile = GetControlsCodeFilePath()
            If File.Exists(strCodeFile) AndAlso File.GetLastWriteTime(strCodeFile) < changedTime Then
                Return strCodeFile
            End If
            Return Nothing
        End Function

        Private Shared Function GetWebFormFilePath() As String
            Return SharedUtils.GetApplicationPath(GenerateDirectory, GetWebFormFileName())
        End Function

        Private Shared Function GetUserControlFilePath() As String
            Return SharedUtils.GetApplicationPath(GenerateDirectory, GetUserControlFileName())
        End Function

        ''' <summary>
        ''' 1.1 keeps the controls file beside the page, while 2.0 and 3.5 place it under App_Code
        ''' in a folder with the same generate folder name. Any other framework value leaves an
        ''' empty path, which FindFileOlderThan does not report because File.Exists is False for it.
        ''' </summary>
        Private Shared Function GetControlsCodeFilePath() As String
            Dim wfv As DesignerSettings.WhichFrameworkVersion
            Dim codeFilePath As String = ""
            wfv = AppInfoSettings.Current.GetFrameworkFromString()
            Select Case wfv
                Case DesignerSettings.WhichFrameworkVersion.DotNet_1_1
                    codeFilePath = SharedUtils.GetApplicationPath(GenerateDirectory, GetControlsCodeFileName())
                Case DesignerSettings.WhichFrameworkVersion.DotNet_2_0
                    codeFilePath = SharedUtils.GetApplicationPath("App_Code\" & GenerateDirectoryName, GetControlsCodeFileName())
                Case DesignerSettings.WhichFrameworkVersion.DotNet_3_5
                    codeFilePath = SharedUtils.GetApplicationPath("App_Code\" & GenerateDirectoryName, GetControlsCodeFileName())
            End Select
            Return codeFilePath
        End Function

        ''' <summary>
        ''' The extension comes from the primary file type and the captured language and is joined
        ''' after a dot: component "Orders" with extension "aspx" gives "Orders.aspx".
        ''' </summary>
        Private Shared Function GetWebFormFileName() As String
            Dim fileName As String
            Dim extension As String = NameFormatter.GetFileExtension(PrimaryFileType, SelectedCodeLanguage)
            fileName = ComponentName & "." & extension
            Return fileName
        End Function

        Private Shared Function GetUserControlFileName() As String
            Dim fileName As String
            Dim extension As String = NameFormatter.GetFileExtension(SecondaryFileType, SelectedCodeLanguage)
            fileName = ComponentName & "." & extension
            Return fileName
        End Function

        ''' <summary>
        ''' Component "Orders" gives "Orders.Controls." followed by the captured language's
        ''' extension.
        ''' </summary>
        Private Shared Function GetControlsCodeFileName() As String
            Return ComponentName & ".Controls." & DesignerUtilities.GetCodeLanguageExtension(SelectedCodeLanguage)
        End Function

#End Region

#Region "Culture data"

        ''' <summary>
        ''' 2.0 and 3.5 accept any culture name; for other frameworks the listed names return False.
        ''' The comparison is exact and case-sensitive, so under 1.1 "cy-GB" is rejected while
        ''' "CY-GB" or "en-US" is accepted.
        ''' </summary>
        Friend Shared Function IsCultureSupportedByFramework(ByVal strCultureName As String, ByVal frameworkVersion As DesignerSettings.WhichFrameworkVersion) As Boolean
            If frameworkVersion.Equals(DesignerSettings.WhichFrameworkVersion.DotNet_3_5) OrElse frameworkVersion.Equals(DesignerSettings.WhichFrameworkVersion.DotNet_2_0) Then
                Return True
            End If

            ' The following cultures are not supported by the older framework.
            If (strCultureName = "az-Cyrl-AZ") OrElse _
                (strCultureName = "az-Latn-AZ") OrElse _
                (strCultureName = "bs-Latn-BA") OrElse _
                (strCultureName = "cy-GB") OrElse _
                (strCultureName = "dv-MV") OrElse _
                (strCultureName = "dv") OrElse _
                (strCultureName = "en-029") OrElse _
                (strCultureName = "hr-BA") OrElse _
                (strCultureName = "ky-KG") OrElse _
                (strCultureName = "mi-NZ") OrElse _
                (strCultureName = "mt-MT") OrElse _
                (strCultureName = "ns-ZA") OrElse _
                (strCultureName = "quz-BO") OrElse _
                (strCultureName = "quz-EC") OrElse _
                (strCultureName = "quz-PE") OrElse _
                (strCultureName = "se-FI") OrElse _
                (strCultureName = "se-NO") OrElse _
                (strCultureName = "se-SE") OrElse _
                (strCultureName = "sma-NO") OrElse _
                (strCultureName = "sma-SE") OrElse _
                (strCultureName = "smj-NO") OrElse _
                (strCultureName = "smj-SE") OrElse _
                (strCultureName = "smn-FI") OrElse _
                (strCultureName = "sms-FI") OrElse _
                (strCultureName = "sr-Cyrl-BA") OrElse _
                (strCultureName = "sr-Cyrl-CS") OrElse _
                (strCultureName = "sr-Latn-BA") OrElse _
                (strCultureName = "sr-Latn-CS") OrElse _
                (strCultureName = "tn-ZA") OrElse _
                (strCultureName = "uz-Cyrl-UZ") OrElse _
                (strCultureName = "uz-Latn-UZ") OrElse _
                (strCultureName = "xh-ZA") OrElse _
                (strCultureName = "zu-ZA") OrElse _
                (strCultureName = "az-Cyrl-AZ") OrElse _
                (strCultureName = "az-Latn-AZ") OrElse _
                (strCultureName = "bs-Latn-BA") OrElse _
                (strCultureName = "cy-GB") OrElse _
                (strCultureName = "dv-MV") OrElse _
                (strCultureName = "dv") OrElse _
                (strCultureName = "en-029") OrElse _
                (strCultureName = "hr-BA") OrElse _
                (strCultureName = "ky-KG") OrElse _
                (strCultureName = "mi-NZ") OrElse _
                (strCultureName = "mt-MT") OrElse _
                (strCultureName = "ns-ZA") OrElse _
                (strCultureName = "quz-BO") OrElse _
                (strCultureName = "quz-EC") OrElse _
                (strCultureName = "quz-PE") OrElse _
                (strCultureName = "se-FI") OrElse _
                (strCultureName = "se-NO") OrElse _
                (strCultureName = "se-SE") OrElse _
                (strCultureName = "sma-NO") OrElse _
                (strCultureName = "sma-SE") OrElse _
                (strCultureName = "smj-NO") OrElse _
                (strCultureName = "smj-SE") OrElse _
                (strCultureName = "smn-FI") OrElse _
                (strCultureName = "sms-FI") OrElse _
                (strCultureName = "sr-Cyrl-BA") OrElse _
                (strCultureName = "sr-Cyrl-CS") OrElse _
                (strCultureName = "sr-Latn-BA") OrElse _
                (strCultureName = "sr-Latn-CS") OrElse _
                (strCultureName = "tn-ZA") OrElse _
                (strCultureName = "uz-Cyrl-UZ") OrElse _
                (strCultureName = "uz-Latn-UZ") OrElse _
                (strCultureName = "xh-ZA") OrElse _
                (strCultureName = "zu-ZA") Then

                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Reads a session flag that ResetSessionState does not clear.
        ''' </summary>
        Friend Shared Function HasCultureSettingsChanged() As Boolean
            Return SessionState.ItemAsBoolean("CULTURE_SETTINGS_CHANGED")
        End Function

#End Region

#Region "Table definition files"

        ''' <summary>
        ''' Wraps LoadApplicationDefinition in the try pattern. On success fInfo receives the
        ''' definition and sFileName its FullName; otherwise fInfo is Nothing and sFileName is
        ''' empty.
        ''' </summary>
        Friend Shared Function TryLoadApplicationDefinition(ByVal tableName As String, ByRef fInfo As Schema.TableDefinition2, ByRef sFileName As String) As Boolean
            Dim bIsPresent As Boolean
            Dim tableDefinition As Schema.TableDefinition2 = LoadApplicationDefinition(tableName, False)

            If IsNothing(tableDefinition) Then
                fInfo = Nothing
                sFileName = ""
                bIsPresent = False
            Else
                fInfo = tableDefinition
                sFileName = tableDefinition.FullName
                bIsPresent = True
            End If

            Return bIsPresent
        End Function

        Friend Shared Function TryReadApplicationXml(ByVal tableName As String, ByRef content As String) As Boolean
            ' The text for the table's definition file in the data access folder comes from
            ' ToDisplayPath. Text that is empty after trimming counts as absent and leaves content
            ' empty.
            Dim fileContent As String = DesignerUtilities.ToDisplayPath(DesignerUtilities.GetDataAccessPath("", NameFormatter.GetTableFileName(tableName)))
            Dim bIsPresent As Boolean

            If fileContent.Trim().Length < 1 Then
                content = ""
                bIsPresent = False
            Else
                content = fileContent
                bIsPresent = True
            End If

            Return bIsPresent
        End Function

        ''' <summary>
        ''' Validates the table's definition file at its data access path. Any exception, including
        ''' a failed cast of the table to DefinitionDocument, gives False.
        ''' </summary>
        Friend Shared Function TryValidateFile(ByVal table As TableDefinition2) As Boolean
            Dim isValid As Boolean = True
            Try
                Dim filePath As String = DesignerUtilities.GetDataAccessPath("", NameFormatter.GetTableFileName(table.GetTableName()))
                isValid = CType(table, DefinitionDocument).ValidateFile(filePath)
            Catch ex As Exception
                isValid = False
            End Try
            Return isValid
        End Function

        ''' <summary>
        ''' With no connection name, or no stored definition file for the table, the table is built
        ''' through ApplicationDataCache with refresh passed on; otherwise the stored file is
        ''' loaded.
        ''' </summary>
        Friend Shared Function ResolveDesignerApplication(ByVal tableName As String, ByVal strConnectionName As String, Optional ByVal refresh As Boolean = False) As Schema.TableDefinition2
            If strConnectionName = "" OrElse Not SchemaHelpers.TableFileExists(tableName, strConnectionName) Then
                Return Schema.ApplicationDataCache.CreateTable(tableName, strConnectionName, Nothing, refresh)
            End If
            Return LoadApplicationDefinition(tableName, False)
        End Function

        ''' <summary>
        ''' Same choice, keyed on the connection's own name; when no stored file exists, the table
        ''' is built from the database connection.
        ''' </summary>
        Friend Shared Function ResolveDatabaseDesigner(ByVal tableName As String, ByVal dbConnection As DatabaseConnection, Optional ByVal refresh As Boolean = False) As Schema.TableDefinition2
            If dbConnection.ConnectionName = "" OrElse Not SchemaHelpers.TableFileExists(tableName, dbConnection.ConnectionName) Then
                Return CreateDatabaseDesigner(tableName, dbConnection, refresh)
            End If
            Return LoadApplicationDefinition(tableName, False)
        End Function

        ''' <summary>
        ''' Returns Nothing for a Nothing table name or connection; otherwise the definition comes
        ''' from ApplicationDataCache.CreateTable with the connection passed along.
        ''' </summary>
        Friend Shared Function CreateDatabaseDesigner(ByVal tableName As String, ByVal dbConnection As DatabaseConnection, Optional ByVal refresh As Boolean = False) As Schema.TableDefinition2
            If IsNothing(tableName) OrElse IsNothing(dbConnection) Then
                Return Nothing
            End If
            Return Schema.ApplicationDataCache.CreateTable(tableName, dbConnection.ConnectionName, dbConnection, refresh)
        End Function

        ''' <summary>
        ''' Any exception from Validate counts as invalid.
        ''' </summary>
        Friend Shared Function TryRunValidation(ByVal tableDefinition As Schema.TableDefinition2) As Boolean
            Dim isValid As Boolean = True
            Try
                isValid = tableDefinition.Validate()
            Catch ex As Exception
                isValid = False
            End Try
            Return isValid
        End Function

        ''' <summary>
        ''' Template names with the Blank templates left out.
        ''' </summary>
        Friend Shared Function GetPageTemplateNames() As String()
            Return GetPageTemplates(False)
        End Function

        ''' <summary>
        ''' Chooses a horizontal or vertical menu from the MenuStyle option: "Vertical" forces
        ''' vertical, "DefaultToTheme" follows Menu.html in the given folder, and any other value
        ''' means horizontal. The choice is written into Language\SetLanguagePage.xml by swapping
        ''' the text of the Name element.
        ''' </summary>
        Friend Shared Sub ApplyMenuStyle(ByVal appDirectory As String)
            Dim isVertical As Boolean
            Dim menuStyle As String
            Dim languagePagePath As String = appDirectory & "\Language\SetLanguagePage.xml"
            isVertical = False
            menuStyle = CStr(AppInfoSettings.Current.GetOptionValue("MenuStyle", "NewAppOptions/MenuControls"))
            If menuStyle = "Vertical" Then
                isVertical = True
            ElseIf menuStyle = "DefaultToTheme" Then
                isVertical = IsThemeMenuVertical(appDirectory)
            End If
            ' The file is rewritten only when it exists and the save check passes, and it is
            ' written even when the swap changes nothing.
            If File.Exists(languagePagePath) AndAlso MigrationHelpers.CheckIfSaveSuccess(languagePagePath, False, True, "saved") Then
                Dim content As String = DesignerUtilities.ToDisplayPath(languagePagePath)
                If isVertical Then
                    ' Only the exact text "<Name>Menu</Name>" is replaced, so calling again with
                    ' the same choice leaves the file text as it is.
                    content = content.Replace("<Name>Menu</Name>", "<Name>MenuV</Name>")
                    SharedUtils.WriteTextFile(languagePagePath, content, False, True)
                Else
                    content = content.Replace("<Name>MenuV</Name>", "<Name>Menu</Name>")
                    SharedUtils.WriteTextFile(languagePagePath, content, False, True)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Searches Menu Panels\Menu.html case-insensitively for ORIENTATION="Vertical"; a missing
        ''' file means horizontal.
        ''' </summary>
        Friend Shared Function IsThemeMenuVertical(ByVal appDirectory As String) As Boolean
            Dim menuFilePath As String = appDirectory & "\Menu Panels\Menu.html"
            If File.Exists(menuFilePath) Then
                Dim content As String = DesignerUtilities.ToDisplayPath(menuFilePath)
                If StringUtils.InvariantLCase(content).IndexOf(StringUtils.InvariantLCase("ORIENTATION=""Vertical"""), StringComparison.InvariantCulture) > -1 Then
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Looks the connection up in the schema cache by its name.
        ''' </summary>
        Friend Shared Function IsProjectNameValid(ByVal connectionName As String) As Boolean
            Return SchemaLookup.IsConnectionCachedByName(connectionName)
        End Function

        Friend Shared Function IsConnectionValid(ByVal dbConnection As DatabaseConnection) As Boolean
            Return SchemaLookup.IsConnectionCached(dbConnection)
        End Function

#End Region

#Region "Column formats"

        ''' <summary>
        ''' Finds the currency symbol text a currency column shows in the designer culture by
        ''' formatting 1234.56 and cutting away the digits. Non-currency or Nothing columns give an
        ''' empty string. The format comes from the DataFormat property when present, otherwise from
        ''' the column's own display format.
        ''' </summary>
        Friend Shared Function FormatColumnDisplay(ByVal bsComponentAttributeGroup As ComponentDefinitions.ComponentAttributeGroup, ByVal column As BaseColumn) As String

            If Not (IsNothing(column)) AndAlso column.ColumnType = BaseColumn.ColumnTypes.Currency Then
                Dim isDateDouble As Double = 1234.56
                Dim formatString As String = ""
                If bsComponentAttributeGroup.IsPropertyExists("DataFormat", False) Then
                    formatString = bsComponentAttributeGroup.GetPropertyString("DataFormat", False)
                Else
                    formatString = column.ToDisplayStringFormat
                End If
                ' Remember the thread's culture
                Dim originalCulture As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

                'change the thread culture temporarily. 
                System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(CType(SessionState.Item("DesignerCulture"), String))

                Dim formattedString As String = ""
                ' Formatting runs under the culture named in SessionState "DesignerCulture".
                ' Finally restores the thread culture even when formatting throws, and a failure
                ' leaves the result empty.
                Try
                    formattedString = column.ToDisplayString(New ColumnValue(isDateDouble), formatString)
                Catch ex As Exception

                Finally
                    'reset back the thread's original culture
                    System.Threading.Thread.CurrentThread.CurrentCulture = originalCulture
                End Try
                Dim returnList As String = ""
                If formattedString.Length = 0 Then
                    Return returnList
                End If
                ' When the text starts with the first character of 1234.56, the symbol follows the
                ' amount and is everything after the last "6"; otherwise it precedes the amount
                ' and is everything before the first "1". Example: "$1,234.56" gives "$", and "1
                ' 234,56 €" gives " €".
                If (StringUtils.InvariantUCase(formattedString.Substring(0, 1)).Equals(StringUtils.InvariantUCase(isDateDouble.ToString.Substring(0, 1)))) Then
                    returnList = formattedString.Substring(StringUtils.InvariantUCase(formattedString).LastIndexOf(StringUtils.InvariantUCase("6"), StringComparison.InvariantCulture) + 1)
                Else
                    returnList = formattedString.Substring(0, StringUtils.InvariantUCase(formattedString).IndexOf(StringUtils.InvariantUCase("1"), StringComparison.InvariantCulture))
                End If
                Return returnList
            End If
            Return ""
        End Function

        ''' <summary>
        ''' True for non-currency columns, and for currency columns whose formatted 1234.56 starts
        ''' with the same character as the plain number, meaning the symbol follows the amount. A
        ''' failed or empty format gives False. "1 234,56 €" gives True and "$1,234.56" gives False.
        ''' </summary>
        Friend Shared Function IsColumnFormatMatching(ByVal bsComponentAttributeGroup As ComponentDefinitions.ComponentAttributeGroup, ByVal column As BaseColumn) As Boolean

            If Not (IsNothing(column)) AndAlso column.ColumnType = BaseColumn.ColumnTypes.Currency Then
                Dim isDateDouble As Double = 1234.56
                Dim formatString As String = ""
                If bsComponentAttributeGroup.IsPropertyExists("DataFormat", False) Then
                    formatString = bsComponentAttributeGroup.GetPropertyString("DataFormat", False)
                Else
                    formatString = column.ToDisplayStringFormat
                End If
                Dim formattedString As String = ""
                ' Remember the thread's culture
                Dim originalCulture As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

                'change the thread culture temporarily. 
                System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(CType(SessionState.Item("DesignerCulture"), String))

                Try
                    formattedString = column.ToDisplayString(New ColumnValue(isDateDouble), formatString)
                Catch ex As Exception

                Finally
                    'reset back the thread's original culture
                    System.Threading.Thread.CurrentThread.CurrentCulture = originalCulture
                End Try
                Dim returnList As String = ""
                If formattedString.Length > 0 AndAlso (StringUtils.InvariantUCase(formattedString.Substring(0, 1)).Equals(StringUtils.InvariantUCase(isDateDouble.ToString.Substring(0, 1)))) Then
                    Return True
                End If
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Returns the decimal separator of the currency format: the text between the first "4" and
        ''' the first "5" of the formatted 1234.56. "$1,234.56" gives "." and "1.234,56 €" gives
        ''' ",". When there is no gap, or formatting failed, both searches yield a length of 0 or
        ''' less and the result is empty.
        ''' </summary>
        Friend Shared Function GetColumnFormatPattern(ByVal bsComponentAttributeGroup As ComponentDefinitions.ComponentAttributeGroup, ByVal column As BaseColumn) As String

            If Not (IsNothing(column)) AndAlso column.ColumnType = BaseColumn.ColumnTypes.Currency Then
                Dim isDateDouble As Double = 1234.56
                Dim formatString As String = ""
                If bsComponentAttributeGroup.IsPropertyExists("DataFormat", False) Then
                    formatString = bsComponentAttributeGroup.GetPropertyString("DataFormat", False)
                Else
                    formatString = column.ToDisplayStringFormat
                End If
                ' Remember the thread's culture
                Dim originalCulture As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

                'change the thread culture temporarily. 
                System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(CType(SessionState.Item("DesignerCulture"), String))

                Dim formattedString As String = ""
                Try
                    formattedString = column.ToDisplayString(New ColumnValue(isDateDouble), formatString)
                Catch ex As Exception

                Finally
                    'reset back the thread's original culture
                    System.Threading.Thread.CurrentThread.CurrentCulture = originalCulture
                End Try
                Dim returnPattern As String = ""
                Dim pos As Integer = StringUtils.InvariantUCase(formattedString).IndexOf(StringUtils.InvariantUCase("4"), StringComparison.InvariantCulture) + 1
                Dim length As Integer = StringUtils.InvariantUCase(formattedString).IndexOf(StringUtils.InvariantUCase("5"), StringComparison.InvariantCulture) - pos
                If (length > 0) Then
                    returnPattern = formattedString.Substring(pos, length)
                End If
                Return returnPattern
            End If
            Return ""
        End Function

        ''' <summary>
        ''' For date and datetime columns, formats 23 October 4567 in the designer culture and turns
        ''' the digits back into placeholders. 4567 is replaced before 67 so that the two-digit year
        ''' does not consume the four-digit one. "10/23/4567" becomes "mm/dd/yyyy" and "23.10.4567"
        ''' becomes "dd.mm.yyyy". Other columns give an empty string.
        ''' </summary>
        Friend Shared Function GetDateFormatPattern(ByVal column As BaseColumn, ByVal dateFormatString As String) As String
            If (Not (IsNothing(column))) Then
                If (column.ColumnType = BaseColumn.ColumnTypes.DateTime OrElse column.ColumnType = BaseColumn.ColumnTypes.Date) Then

                    Dim formattedString As String
                    ' Remember the thread's culture
                    Dim originalCulture As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

                    'change the thread culture temporarily. 
                    System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(CType(SessionState.Item("DesignerCulture"), String))

                    Dim Val456 As System.DateTime = New DateTime(4567, 10, 23)

                    formattedString = ""

                    Try
                        ' The short date text is produced while the designer culture is active,
                        ' then passed through the column's Format with the caller's format string.
                        formattedString = column.Format(Val456.ToShortDateString(), dateFormatString)
                    Catch ex As Exception

                    Finally
                        'reset back the thread's original culture
                        System.Threading.Thread.CurrentThread.CurrentCulture = originalCulture
                    End Try

                    Return formattedString.Replace("4567", "yyyy").Replace("67", "yy").Replace("10", "mm").Replace("23", "dd")
                End If
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Off when the IncrementDecrementButton option, default True, is off. Otherwise an empty
        ''' or Nothing argument means on, and other text goes through Boolean.Parse, which accepts
        ''' "True" or "False" in any case and throws FormatException for anything else.
        ''' </summary>
        Friend Shared Function IsIncrementButtonEnabled(ByVal strIncrementDecrementButton As String) As Boolean
            If AppInfoSettings.Current.GetOptionBoolean("IncrementDecrementButton", "GeneralAppOptions/PageControls", True) Then
                If IsNothing(strIncrementDecrementButton) OrElse (strIncrementDecrementButton = "") Then
                    Return True
                End If
                Return Boolean.Parse(strIncrementDecrementButton)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Same rule for a component: the option must be on, and an EnableIncrementDecrementButtons
        ''' property, when present, must parse as True.
        ''' </summary>
        Friend Shared Function IsIncrementDecrementEnabled(ByVal bsComponentAttributeGroup As ComponentDefinitions.ComponentAttributeGroup) As Boolean
            Return AppInfoSettings.Current.GetOptionBoolean("IncrementDecrementButton", "GeneralAppOptions/PageControls", True) AndAlso _
                (Not bsComponentAttributeGroup.IsPropertyExists("EnableIncrementDecrementButtons", False) OrElse Boolean.Parse(bsComponentAttributeGroup.GetPropertyString("EnableIncrementDecrementButtons", False)))
        End Function

#End Region

#Region "Database Methods"

        Friend Shared Function TryFindDatabaseFile(ByVal strApplicationName As String, ByVal dbConnection As DatabaseConnection, ByRef returnNonCompliantString As String) As Boolean
            ' Returns what SchemaHelpers.FindDatabaseFile reports, which also fills
            ' returnNonCompliantString.
            If SchemaHelpers.FindDatabaseFile(strApplicationName, dbConnection, returnNonCompliantString) Then
                Return True
            End If
            Return False
        End Function

        Friend Shared Function TryFindFile(ByVal strApplicationName As String, ByVal strConnectionName As String, ByRef returnNonCompliantString As String) As Boolean
            ' Same lookup by connection name instead of a connection object.
            If SchemaHelpers.FindDatabaseFile(strApplicationName, strConnectionName, returnNonCompliantString) Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' True only for a connection with a non-empty name that has a stored definition file for
        ''' the table under that name.
        ''' </summary>
        Friend Shared Function IsConnectionDefined(ByVal tableName As String, ByVal dbConnection As DatabaseConnection) As Boolean
            If Not IsNothing(dbConnection) AndAlso dbConnection.ConnectionName <> "" AndAlso SchemaHelpers.TableFileExists(tableName, dbConnection.ConnectionName) Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Checks that the table can be read through the connection by building its definition
        ''' (read again from the database when refresh is set). A failure adds its message to
        ''' errorMessages, which is created when needed.
        ''' </summary>
        Friend Shared Sub ValidateConnectionLink(ByVal tableName As String, ByVal dbConnection As DatabaseConnection, ByVal refresh As Boolean, ByRef errorMessages As ArrayList)
            Dim message As String = Nothing
            Try
                ' A Nothing result and an exception are both recorded as a message rather than
                ' thrown.
                If CreateDatabaseDesigner(tableName, dbConnection, refresh) Is Nothing Then
                    message = "The table " & tableName & " could not be read through its connection."
                End If
            Catch ex As Exception
                message = ex.Message
            End Try

            If message IsNot Nothing Then
                ' Because the list is passed ByRef, a list created here reaches the caller; a
                ' caller that passed Nothing still holds Nothing when the check succeeds.
                If errorMessages Is Nothing Then errorMessages = New ArrayList
                errorMessages.Add(message)
            End If
        End Sub

        ''' <summary>
        ''' Passes the connection to a manager bound to the application folder. Returns True
        ''' whenever a connection is given, whatever CheckConnection finds, and False for Nothing.
        ''' </summary>
        Friend Shared Function RegisterConnection(ByVal dbConnection As DatabaseConnection) As Boolean
            If Not IsNothing(dbConnection) Then
                Dim databaseManager As New DatabaseConnectionManager(SharedUtils.GetApplicationDirectory(), DatabaseConnectionManager.RetrievalType.ByDirectory)
                databaseManager.CheckConnection(dbConnection)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Returns the first stored connection whose server and database names both match
        ''' case-insensitively; connections missing either name are skipped.
        ''' </summary>
        Friend Shared Function FindDatabaseConnection(ByVal strServerName As String, ByVal strDatabaseName As String) As DatabaseConnection
            Dim databaseManager As New DatabaseConnectionManager()
            Dim dbConnection As DatabaseConnection

            For Each dbConnection In databaseManager.GetConnections()
                If Not (IsNothing(dbConnection.DatabaseServer)) AndAlso StringUtils.InvariantUCase(dbConnection.DatabaseServer).Equals(StringUtils.InvariantUCase(strServerName)) Then
                    If Not (IsNothing(dbConnection.DatabaseName)) AndAlso StringUtils.InvariantUCase(dbConnection.DatabaseName).Equals(StringUtils.InvariantUCase(strDatabaseName)) Then
                        Return dbConnection
                    End If
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Value of the AppInfoAdminRoles setting, or the literal "ProprietoryRoles" when that
        ''' setting is absent.
        ''' </summary>
        Friend Shared Function GetRoleSecurityProvider() As String
            Dim item As AppSettingsItem
            Dim appSettings As New WebConfigEditor()
            item = appSettings.GetSetting(ApplicationSettings.ConfigurationKey.AppInfoAdminRoles.ToString())
            If (IsNothing(item)) Then
                Return "ProprietoryRoles"
            End If
            Return item.Value
        End Function

        ''' <summary>
        ''' Looks for the AdminRoles key, not the AppInfoAdminRoles key read by
        ''' GetRoleSecurityProvider.
        ''' </summary>
        Friend Shared Function HasSecurityProviderSetting() As Boolean
            Dim item As AppSettingsItem
            Dim appSettings As New WebConfigEditor()
            item = appSettings.GetSetting(ApplicationSettings.ConfigurationKey.AdminRoles.ToString())
            If (IsNothing(item)) Then
                Return False
            End If
            Return True
        End Function

        Friend Shared Function IsSecurityEnabled() As Boolean
            Dim proprietaryRoles As AppSettingsItem
            Dim appSettings As New WebConfigEditor()
            proprietaryRoles = appSettings.GetSetting(ApplicationSettings.ConfigurationKey.AppInfoAdminRoles)
            Dim item As AppSettingsItem = appSettings.GetSetting(ApplicationSettings.ConfigurationKey.AdminRoles.ToString())

            ' Security counts as off when neither admin role setting exists, or when
            ' AppInfoAdminRoles is exactly "None". Any other combination counts as on, for example
            ' AdminRoles present while AppInfoAdminRoles is absent.
            If (IsNothing(item)) AndAlso (IsNothing(proprietaryRoles)) Then
                Return False
            End If
            If Not (proprietaryRoles Is Nothing) AndAlso (proprietaryRoles.Value = "None") Then
                ' Proprietary Admin role has explicitly been set to "None"
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Determines whether the given table has a primary key
        ''' </summary>
        ''' <param name="tableName">Name of the table</param>
        Friend Shared Function HasPrimaryKeyTable(ByVal tableName As String) As Boolean
            Dim isException As Boolean
            Dim tableDefinition As TableDefinition = Nothing
            ' Uses the cached loader named "primary"; a lookup that throws gives False instead of
            ' an error.
            Dim tableLoader As TableDefinitionLoader = DesignerCache.GetTableLoader("primary")
            isException = False
            Try
                tableDefinition = tableLoader.GetTableDefinition(tableName)
            Catch e As Exception
                isException = True
            End Try

            If isException Then
                Return False
            End If

            Return tableDefinition.IsHasPrimaryKey
        End Function

        Friend Shared Function HasRolesTableOption(ByVal roles As String) As Boolean
            ' Check if the roles table is set
            Dim rolesTable As Object = AppInfoSettings.Current.GetOptionValue("RolesTable", Nothing)
            ' True only when the RolesTable option is a non-empty string.
            If IsNothing(rolesTable) Then
                Return False
            End If
            If CType(rolesTable, String) <> "" Then
                Return True
            End If
            Return False
        End Function

#End Region

#Region "Code behind and html file helper methods"

        ''' <summary>
        ''' Maps an existing .html file to its code-behind by removing the first ".html" found in
        ''' any case and appending ".aspx.cs" or ".aspx.vb". "C:\App\Orders.html" in a VB
        ''' application gives "C:\App\Orders.aspx.vb". A missing file or a path without ".html"
        ''' gives an empty string.
        ''' </summary>
        Friend Shared Function GetCodeBehindFileName(ByVal behindFile As String) As String
            ' Given an html file path, get back the corresponding code behind file path.
            If behindFile <> "" AndAlso File.Exists(behindFile) Then
                Dim responseExtension As String = ".aspx."
                If GetCodeLanguage() = System.Management.CodeLanguage.CSharp Then
                    responseExtension = responseExtension & "cs"
                Else
                    responseExtension = responseExtension & "vb"
                End If

                Dim pos As Integer
                Dim requestExtension As String = ".html"
                pos = StringUtils.InvariantUCase(behindFile).IndexOf(StringUtils.InvariantUCase(requestExtension), StringComparison.InvariantCulture)
                If pos >= 0 Then
                    Dim htmlFilePath As String = behindFile.Remove(pos, StringUtils.InvariantUCase(requestExtension).Length)
                    htmlFilePath = htmlFilePath & responseExtension
                    Return htmlFilePath
                End If
                Return ""
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Maps back by suffix: page code-behinds and .aspx files map to .html in the same folder.
        ''' Controls files are first turned into their page code-behind by GetAspxFromControlPath
        ''' and then mapped again, so in a 2.0 VB application
        ''' "C:\App\App_Code\Shared\Orders.Controls.vb" gives "C:\App\Shared\Orders.html". The .aspx
        ''' tests are case-sensitive, the Controls tests are not, and other paths give an empty
        ''' string.
        ''' </summary>
        Friend Shared Function GetHtmlFromCodeBehind(ByVal strCodeBehindPath As String) As String

            If Not IsNothing(strCodeBehindPath) Then
                ' This method returns an .html path from the codebehind
                If strCodeBehindPath.EndsWith(".aspx.vb") Then
                    Return strCodeBehindPath.Replace(".aspx.vb", ".html")
                End If
                If strCodeBehindPath.EndsWith(".aspx.cs") Then
                    Return strCodeBehindPath.Replace(".aspx.cs", ".html")
                End If
                If strCodeBehindPath.EndsWith(".aspx") Then
                    Return strCodeBehindPath.Replace(".aspx", ".html")
                End If
                If StringUtils.InvariantUCase(strCodeBehindPath).EndsWith(StringUtils.InvariantUCase("CONTROLS.VB")) Then
                    Return GetHtmlFromCodeBehind(GetAspxFromControlPath(strCodeBehindPath))
                End If
                If StringUtils.InvariantUCase(strCodeBehindPath).EndsWith(StringUtils.InvariantUCase("CONTROLS.CS")) Then
                    Return GetHtmlFromCodeBehind(GetAspxFromControlPath(strCodeBehindPath))
                End If
                Return ""
            End If
            Return ""

        End Function

        ''' <summary>
        ''' Lists files that match the pattern in the folder and, when asked, in its subfolders
        ''' depth-first, with a folder's own files ahead of those of its subfolders. A Nothing or
        ''' missing folder gives Nothing rather than an empty list. An exception in a subfolder
        ''' makes that call return Nothing, and the outer call then fails on Count and also returns
        ''' Nothing.
        ''' </summary>
        Friend Shared Function ListFilesRecursive(ByVal folderPath As String, _
                                          ByVal fileName As String, _
                                ByVal searchAllSubFolders As Boolean) As ArrayList
            Dim result As ArrayList
            Dim fileList As ArrayList = Nothing
            Try
                If (Not (IsNothing(folderPath))) AndAlso (System.IO.Directory.Exists(folderPath)) Then

                    'create the file list and get all the files that match the pattern from the given dir
                    fileList = New ArrayList

                    Dim fileNames() As String = System.IO.Directory.GetFiles(folderPath, fileName)
                    Dim foundFile As String
                    For Each foundFile In fileNames
                        fileList.Add(foundFile)
                    Next

                    If searchAllSubFolders Then
                        'recursively add all subdirectories looking for files.
                        Dim strSubDirectory As String
                        For Each strSubDirectory In System.IO.Directory.GetDirectories(folderPath)
                            Dim subDirectoryFileList As ArrayList = ListFilesRecursive(strSubDirectory, fileName, searchAllSubFolders)
                            Dim subDirectoryFileListLength As Integer = subDirectoryFileList.Count
                            Dim index As Integer
                            For index = 0 To subDirectoryFileListLength - 1
                                fileList.Add(subDirectoryFileList(index))
                            Next
                        Next
                    End If
                End If
                result = fileList
            Catch e As Exception
                result = Nothing
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Case-insensitive suffix test, so any path ending in AssemblyInfo.vb or AssemblyInfo.cs
        ''' matches, including names with a prefix before AssemblyInfo.
        ''' </summary>
        Friend Shared Function IsAssemblyInfoFile(ByVal fpath As String) As Boolean
            Dim assemblyInfoCSFileName As String
            Dim assemblyInfoVBFileName As String = "AssemblyInfo.vb"
            assemblyInfoCSFileName = "AssemblyInfo.cs"
            If StringUtils.InvariantUCase(fpath).EndsWith(StringUtils.InvariantUCase(assemblyInfoVBFileName)) OrElse StringUtils.InvariantUCase(fpath).EndsWith(StringUtils.InvariantUCase(assemblyInfoCSFileName)) Then
                Return True
            End If
            Return False
        End Function

#End Region

#Region "methods to figure out the type of a given application"

        Friend Shared Function IsFrameworkVersionOne() As Boolean
            Dim wfv As DesignerSettings.WhichFrameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()
            Return wfv = DesignerSettings.WhichFrameworkVersion.DotNet_1_1
        End Function

        Friend Shared Function IsFrameworkVersionTwo() As Boolean
            Dim wfv As DesignerSettings.WhichFrameworkVersion
            Dim isVersionTwo As Boolean = False
            wfv = AppInfoSettings.Current.GetFrameworkFromString()
            If wfv = DesignerSettings.WhichFrameworkVersion.DotNet_2_0 Then
                isVersionTwo = True
            End If
            Return isVersionTwo
        End Function

        ''' <summary>
        ''' True for 3.5 applications.
        ''' </summary>
        Friend Shared Function FrameworkInfo() As Boolean
            Dim wfv As DesignerSettings.WhichFrameworkVersion
            Dim isVersionThree As Boolean = False
            wfv = AppInfoSettings.Current.GetFrameworkFromString()
            If wfv = DesignerSettings.WhichFrameworkVersion.DotNet_3_5 Then
                isVersionThree = True
            End If
            Return isVersionThree
        End Function

        ''' <summary>
        ''' Turns a Controls file into its page code-behind and then into an .html path; Nothing
        ''' when the mapping fails or does not end in .html.
        ''' </summary>
        Friend Shared Function GetHtmlPathFromAspx(ByVal strControlFileName As String) As String
            Dim aspxFileName As String = GetAspxFromControlPath(strControlFileName)
            Dim htmlFileName As String = Nothing
            If GetCodeLanguage() = System.Management.CodeLanguage.CSharp Then
                htmlFileName = StringUtils.InvariantReplace(aspxFileName, ".aspx.cs", ".html")
            Else
                htmlFileName = StringUtils.InvariantReplace(aspxFileName, ".aspx.vb", ".html")
            End If
            If StringUtils.InvariantUCase(htmlFileName).EndsWith(StringUtils.InvariantUCase(".html")) Then
                Return htmlFileName
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Maps a Controls code file to its page code-behind. For 2.0 and 3.5 it removes the first
        ''' App_Code segment, then replaces ".Controls.vb" or ".Controls.cs" with the page code
        ''' extension. "C:\App\App_Code\Shared\Orders.Controls.vb" becomes
        ''' "C:\App\Shared\Orders.aspx.vb". A path with no App_Code segment or no Controls part
        ''' gives an empty string.
        ''' </summary>
        Friend Shared Function GetAspxFromControlPath(ByVal strControlFileName As String) As String
            If IsNothing(strControlFileName) OrElse strControlFileName = "" Then
                Return ""
            End If

            Dim appCodeFolder As String
            Dim pos As Integer
            Dim appDirectory As String = SharedUtils.GetApplicationDirectory()
            If IsFrameworkVersionTwo() OrElse FrameworkInfo() Then
                appCodeFolder = "\App_Code"
            Else
                appCodeFolder = ""
            End If
            Dim aspxFileName As String = ""
            ' For 1.1 the folder text is empty: IndexOf of an empty string returns 0 and Remove(0,
            ' 0) leaves the path unchanged, so only the Controls test applies.
            pos = StringUtils.InvariantUCase(strControlFileName).IndexOf(StringUtils.InvariantUCase(appCodeFolder), StringComparison.InvariantCulture)
            If pos >= 0 Then
                aspxFileName = strControlFileName.Remove(pos, StringUtils.InvariantUCase(appCodeFolder).Length)
                Dim aspxExtension As String
                Dim controlsExtension As String = ""
                aspxExtension = ""
                Select Case GetCodeLanguage()
                    Case System.Management.CodeLanguage.CSharp
                        aspxExtension = ".aspx.cs"
                        controlsExtension = ".Controls.cs"
                    Case System.Management.CodeLanguage.VB
                        aspxExtension = ".aspx.vb"
                        controlsExtension = ".Controls.vb"
                End Select
                ' This search is case-sensitive, unlike the App_Code search.
                Dim controlsPos As Integer = aspxFileName.IndexOf(controlsExtension, StringComparison.InvariantCulture)
                If controlsPos >= 0 Then
                    aspxFileName = aspxFileName.Remove(controlsPos, controlsExtension.Length)
                    aspxFileName = aspxFileName & aspxExtension
                Else
                    aspxFileName = ""
                End If
            Else
                aspxFileName = ""
            End If
            Return aspxFileName
        End Function

        ''' <summary>
        ''' Data access folder, the first prefix IsBaseCodeFile tests.
        ''' </summary>
        Friend Shared Function GetBaseDirectory() As String
            Return DesignerUtilities.GetDataAccessPath("", "")
        End Function

        ''' <summary>
        ''' Business layer folder, the second prefix IsBaseCodeFile tests.
        ''' </summary>
        Friend Shared Function GetTemplateDirectory() As String
            Return DesignerUtilities.GetBusinessLayerPath("", "")
        End Function

        ''' <summary>
        ''' Maps a page or user control code file to its .aspx or .ascx code-behind path. It goes
        ''' through the Controls file, swaps the Controls extension for the page extension, drops
        ''' App_Code, and reads the component definition from the same-named .xml to check its Type.
        ''' Components whose Type is not "Page" get .ascx.
        ''' </summary>
        Friend Shared Function GetPageControlsPath(ByVal filePath As String) As String
            If IsNothing(filePath) OrElse filePath = "" Then
                Return ""
            End If

            Dim componentDefinition As ComponentDefinitions.ComponentDefinition
            Dim pagePath, controlsPath, aspxExtension As String
            Dim controlsExtension As String = ""
            aspxExtension = ""
            pagePath = ""
            controlsPath = GetTargetControlsPath(filePath)
            If controlsPath = "" Then
                Return ""
            End If
            pagePath = controlsPath
            Select Case GetCodeLanguage()
                Case System.Management.CodeLanguage.CSharp
                    controlsExtension = ".Controls.cs"
                    aspxExtension = ".aspx.cs"
                Case System.Management.CodeLanguage.VB
                    controlsExtension = ".Controls.vb"
                    aspxExtension = ".aspx.vb"
            End Select
            pagePath = StringUtils.InvariantReplace(StringUtils.InvariantReplace(pagePath, controlsExtension, aspxExtension), "\App_Code", "")
            ' The definition file is the page path with its code extension swapped for .xml:
            ' "C:\App\Shared\Orders.aspx.vb" gives "C:\App\Shared\Orders.xml".
            componentDefinition = DesignerCache.SetCurrentComponentDefinition(StringUtils.InvariantReplace(StringUtils.InvariantReplace(pagePath, ".aspx.cs", ".xml"), ".aspx.vb", ".xml"))
            Dim componentType As String = componentDefinition.GetSelfAttribute("Type")
            If componentType <> "Page" Then
                pagePath = StringUtils.InvariantReplace(pagePath, ".aspx", ".ascx")
            End If
            Return pagePath
        End Function

        ''' <summary>
        ''' Maps a file of the application to its Controls code file. A path already ending in
        ''' .Controls.cs or .Controls.vb is returned unchanged. Otherwise App_Code is inserted right
        ''' after the application folder for 2.0 and 3.5, so the path must begin with that folder,
        ''' and page, user control or class code extensions become the Controls extension.
        ''' </summary>
        Friend Shared Function GetTargetControlsPath(ByVal filePath As String) As String
            If IsNothing(filePath) OrElse filePath = "" Then
                Return ""
            End If
            If StringUtils.InvariantUCase(filePath).EndsWith(StringUtils.InvariantUCase(".Controls.cs")) OrElse StringUtils.InvariantUCase(filePath).EndsWith(StringUtils.InvariantUCase(".Controls.vb")) Then
                Return filePath
            End If

            Dim appCodeFolder As String
            Dim appDirectory As String = SharedUtils.GetApplicationDirectory()
            If IsFrameworkVersionTwo() OrElse FrameworkInfo() Then
                appCodeFolder = "\App_Code"
            Else
                appCodeFolder = ""
            End If
            Dim controlsPath As String = filePath.Insert(appDirectory.Length, appCodeFolder)
            Dim fileName, controlsExtension, aspxCodeExtension, ascxCodeExtension, classFileName As String
            Dim upperControlsPath As String = StringUtils.InvariantUCase(controlsPath)
            aspxCodeExtension = ""
            ascxCodeExtension = ""
            classFileName = ""
            controlsExtension = ""
            fileName = Path.GetFileNameWithoutExtension(filePath)
            Select Case GetCodeLanguage()
                Case System.Management.CodeLanguage.CSharp
                    aspxCodeExtension = ".aspx.cs"
                    ascxCodeExtension = ".ascx.cs"
                    classFileName = fileName & ".cs"
                    controlsExtension = ".Controls.cs"
                Case System.Management.CodeLanguage.VB
                    aspxCodeExtension = ".aspx.vb"
                    ascxCodeExtension = ".ascx.vb"
                    classFileName = fileName & ".vb"
                    controlsExtension = ".Controls.vb"
            End Select
            ' Example for a 2.0 VB application: "C:\App\Shared\Orders.aspx.vb" becomes
            ' "C:\App\App_Code\Shared\Orders.Controls.vb", and a class file "Orders.vb" becomes
            ' "Orders.Controls.vb".
            controlsPath = StringUtils.InvariantReplace(StringUtils.InvariantReplace(StringUtils.InvariantReplace(controlsPath, aspxCodeExtension, controlsExtension), ascxCodeExtension, controlsExtension), classFileName, fileName & controlsExtension)
            Return controlsPath
        End Function

#End Region

#Region "Stored procedures"

        ''' <summary>
        ''' True when the stored procedure feature is on and at least one stored connection answers
        ''' True through the shared delegate; the loop stops at the first such connection.
        ''' </summary>
        Friend Shared Function ShouldGenerateAnyStoredProcedures() As Boolean
            Dim shouldGenerate As Boolean = False
            If IsStoredProcedureFeatureEnabled() Then
                Dim index As Integer
                Dim connectionManager As New DatabaseConnectionManager()
                Dim connections As ArrayList = connectionManager.GetConnections()
                Dim found As Boolean = False
                index = 0
                While index <= connections.Count - 1 And Not found
                    Dim connection As DatabaseConnection = CType(connections(index), DatabaseConnection)
                    If Not IsNothing(connection) Then
                        If connection.ShouldGenerateStoreProcedures(StoredProcedureDelegate) Then
                            shouldGenerate = True
                            found = True
                        End If
                    End If
                    index += 1
                End While
            Else
                shouldGenerate = False
            End If
            Return shouldGenerate
        End Function

        Friend Shared Function IsStoredProcedureFeatureEnabled() As Boolean
            ' Needs both the GenerateStoredProcedures option and the edition feature; a missing
            ' option converts to False through CBool(Nothing).
            Dim generateOption As Boolean = CBool(AppInfoSettings.Current.GetOptionValue("GenerateStoredProcedures", Nothing))
            Dim isEnabled As Boolean
            Dim isAvailable As Boolean = EditionManager.IsFeatureAvailable(EditionManager.Features.StoredProcedure)
            isEnabled = generateOption And isAvailable
            Return isEnabled
        End Function

        ''' <summary>
        ''' The same delegate instance is returned on every read after the first.
        ''' </summary>
        Friend Shared ReadOnly Property StoredProcedureDelegate() As DatabaseConnection.ShouldGenerateStoreProceduresDelegate
            Get
                If IsNothing(StoredProcedureDelegateInstance) Then
                    StoredProcedureDelegateInstance = New DatabaseConnection.ShouldGenerateStoreProceduresDelegate(AddressOf ShouldGenerateForConnection)
                End If
                Return StoredProcedureDelegateInstance
            End Get
        End Property

        ''' <summary>
        ''' For a single connection, True only when the feature is on, the server type is SqlServer
        ''' or Oracle, SchemaLookup.IsDatabaseReady returns False and SchemaLookup.HasSchemaObjects
        ''' returns True. Other server types give False.
        ''' </summary>
        Private Shared Function ShouldGenerateForConnection(ByVal dbConnection As DatabaseConnection) As Boolean
            Dim isEnabled As Boolean = IsStoredProcedureFeatureEnabled()
            Dim isSupported As Boolean = False
            If isEnabled Then
                Select Case dbConnection.TypeOfServer
                    Case DatabaseConnection.ServerType.SqlServer, DatabaseConnection.ServerType.Oracle
                        If Not SchemaLookup.IsDatabaseReady(dbConnection) AndAlso SchemaLookup.HasSchemaObjects(dbConnection) Then
                            isSupported = True
                        End If
                End Select
            End If
            If Not isEnabled OrElse Not isSupported Then
                Return False
            End If
            Return True
        End Function

#End Region

#Region "Get the current theme on the app"

        ''' <summary>
        ''' Picks the newest .css file in the folder by last write time, with ties keeping the first
        ''' found. It returns that file's name minus its first five characters (the length of
        ''' "Style") and everything from the first dot on: "StyleBlue.css" gives "Blue". A folder
        ''' with no .css files gives the literal "Kilimanjaro".
        ''' </summary>
        Friend Shared Function GetLatestStyleName(ByVal styleDirectory As String) As String
            Dim firstFoundFile As System.IO.FileInfo
            Dim rootDir As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(styleDirectory)
            firstFoundFile = Nothing
            For Each fsi As System.IO.FileInfo In rootDir.GetFiles()
                If fsi.Name.EndsWith(".css") Then
                    If (firstFoundFile Is Nothing) Then
                        firstFoundFile = fsi
                    ElseIf (fsi.LastWriteTime > firstFoundFile.LastWriteTime) Then
                        firstFoundFile = fsi
                    End If
                End If
            Next

            If (firstFoundFile Is Nothing) Then
                Return "Kilimanjaro" ' its a new application
            End If

            Dim start As Integer = "Style".Length
            Dim [end] As Integer = firstFoundFile.Name.IndexOf(".", StringComparison.InvariantCulture)
            Return firstFoundFile.Name.Substring(start, [end] - start)
        End Function

#End Region

#Region "Application tables"

        ''' <summary>
        ''' Reads one table's definition file into a TableDefinition2. When Source\AppInfo.xml
        ''' exists the files are in Source\DataAccess, otherwise in the usual data access folder;
        ''' GetApplicationTables uses the same rule. A missing file returns Nothing.
        ''' </summary>
        Friend Shared Function LoadApplicationDefinition(ByVal tableName As String, ByVal useCache As Boolean) As Schema.TableDefinition2
            Dim appInfoPath As String = SharedUtils.GetApplicationPath("Source", "AppInfo.xml")
            Dim dataAccessFolder As DirectoryInfo
            Dim tableFilePath, dataAccessFolderName, dataAccessPath As String
            If File.Exists(appInfoPath) Then
                dataAccessPath = SharedUtils.GetApplicationPath("Source", "DataAccess")
            Else
                dataAccessPath = DesignerUtilities.GetDataAccessPath("", "")
            End If
            dataAccessFolder = New DirectoryInfo(dataAccessPath)
            dataAccessFolderName = dataAccessFolder.Name
            ' The file name comes from NameFormatter for the table name.
            tableFilePath = Path.Combine(dataAccessPath, NameFormatter.GetTableFileName(tableName))
            If File.Exists(tableFilePath) Then
                Dim content As String = FileUtils.ReadTextFile(tableFilePath, False)
                Dim tableDefinition As New Schema.TableDefinition2(content)
                Return tableDefinition
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The column is looked up by any of its names and formatted by NameFormatter; a Nothing
        ''' definition gives an empty string.
        ''' </summary>
        Friend Shared Function GetColumnFormatForTable(ByVal tableDefinition As TableDefinition, ByVal strColumnName As String) As String
            If Not IsNothing(tableDefinition) Then
                Dim column As BaseColumn = tableDefinition.ColumnList.GetByAnyName(strColumnName)
                Return NameFormatter.GetColumnFormat(column)
            End If
            Return ""
        End Function

        Friend Shared Function GetColumnFormatForConnection(ByVal strTableName As String, ByVal strColumnName As String, ByVal dbConnection As DatabaseConnection) As String
            ' dbConnection only guards the call; the table is read through a new default
            ' TableDefinitionLoader.
            If strTableName <> "" AndAlso strColumnName <> "" AndAlso Not IsNothing(dbConnection) Then
                Dim tableLoader As New TableDefinitionLoader()
                Dim tableDefinition As TableDefinition = tableLoader.GetTableDefinition(strTableName)
                Return GetColumnFormatForTable(tableDefinition, strColumnName)
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Tables whose type text equals VIRTUAL, optionally without those marked TO_BE_UNLINKED.
        ''' The list is always created, so callers get an empty array rather than Nothing when
        ''' nothing matches.
        ''' </summary>
        Friend Shared Function GetVirtualTables(ByVal excludeUnlinked As Boolean) As Schema.TableDefinition2()
            Dim table As Schema.TableDefinition2
            Dim allTables As ArrayList = GetApplicationTables(True)
            Dim virtualTables As New ArrayList

            If allTables IsNot Nothing Then
                For Each table In allTables
                    If table.GetTableType() = TableDefinition2.TABLETYPES.VIRTUAL.ToString() Then
                        If excludeUnlinked Then
                            If table.LinkStatus <> "TO_BE_UNLINKED" Then
                                virtualTables.Add(table)
                            End If
                        Else
                            virtualTables.Add(table)
                        End If
                    End If
                Next
            End If

            If virtualTables IsNot Nothing Then
                Return CType(virtualTables.ToArray(GetType(Schema.TableDefinition2)), Schema.TableDefinition2())
            End If
            Return Nothing
        End Function

        Friend Shared Function GetNonLinkedTables() As Schema.TableDefinition2()
            Dim table As Schema.TableDefinition2
            Dim allTables As ArrayList = GetApplicationTables(True)
            Dim nonLinkedTables As New ArrayList

            If allTables IsNot Nothing Then
                For Each table In allTables
                    ' Keeps tables whose LinkStatus is Nothing or empty, since VB string
                    ' comparison treats Nothing as equal to an empty string.
                    If Not (table.LinkStatus = "TO_BE_UNLINKED") And table.LinkStatus = Nothing Then
                        nonLinkedTables.Add(table)
                    End If
                Next
            End If

            If nonLinkedTables IsNot Nothing Then
                Return CType(nonLinkedTables.ToArray(GetType(Schema.TableDefinition2)), Schema.TableDefinition2())
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' With mapped, tables marked TO_BE_UNLINKED are left out; without it, every table is
        ''' returned.
        ''' </summary>
        Friend Shared Function GetLinkedTables(Optional ByVal mapped As Boolean = True) As Schema.TableDefinition2()
            Dim table As Schema.TableDefinition2
            Dim allTables As ArrayList
            Dim linkedTables As New ArrayList
            allTables = GetApplicationTables(True)

            If allTables IsNot Nothing Then
                For Each table In allTables
                    If mapped Then
                        If table.LinkStatus <> "TO_BE_UNLINKED" Then
                            linkedTables.Add(table)
                        End If
                    Else
                        linkedTables.Add(table)
                    End If
                Next
            End If

            If linkedTables IsNot Nothing Then
                Return CType(linkedTables.ToArray(GetType(Schema.TableDefinition2)), Schema.TableDefinition2())
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Only the tables marked TO_BE_UNLINKED.
        ''' </summary>
        Friend Shared Function GetUnlinkedTables() As Schema.TableDefinition2()
            Dim table As Schema.TableDefinition2
            Dim allTables As ArrayList
            Dim unlinkedTables As New ArrayList
            allTables = GetApplicationTables(True)

            If allTables IsNot Nothing Then
                For Each table In allTables
                    If table.LinkStatus = "TO_BE_UNLINKED" Then
                        unlinkedTables.Add(table)
                    End If
                Next
            End If

            If unlinkedTables IsNot Nothing Then
                Return CType(unlinkedTables.ToArray(GetType(Schema.TableDefinition2)), Schema.TableDefinition2())
            End If
            Return Nothing
        End Function

#End Region

#Region "Support scripts"

        ''' <summary>
        ''' Keeps the application's support folders in step with the designer. A TestConfiguration
        ''' folder is deleted when none of its files are read-only, and errors there are ignored.
        ''' The Troubleshooting folder is deleted when its OnlineHelp.js does not carry the current
        ''' major.minor.build version and nothing in it is read-only; a missing folder is copied
        ''' from the project templates. UpdateIsdVersion runs on OnlineHelp.js except when the
        ''' version already matches.
        ''' </summary>
        Friend Shared Sub CleanupTroubleshootingFiles()
            Dim content, helpFilePath As String
            Dim matches As ArrayList
            Dim troubleshootingDir As String
            Try
                Dim testConfigurationDir As String = SharedUtils.GetApplicationDirectory() & "\TestConfiguration"
                If Directory.Exists(testConfigurationDir) Then
                    Dim readOnlyFiles As List(Of String) = MigrationHelpers.CollectReadOnlyFiles(testConfigurationDir, True, False, True, "save")
                    If readOnlyFiles Is Nothing OrElse readOnlyFiles.Count = 0 Then
                        FileUtils.SetDirectoryReadOnly(testConfigurationDir, False)
                        Directory.Delete(testConfigurationDir, True)
                    End If
                End If
            Catch ex As Exception
            End Try

            troubleshootingDir = SharedUtils.GetApplicationDirectory() & "\Troubleshooting"
            helpFilePath = troubleshootingDir & "\OnlineHelp.js"
            If File.Exists(helpFilePath) Then
                content = DesignerUtilities.ToDisplayPath(helpFilePath)
                ' The version is read only when the marker occurs exactly once: the text from
                ' after the marker up to the next double quote, so a file holding version =
                ' "1.2.3" yields 1.2.3. A matching version returns at once and leaves the folder
                ' as it is.
                matches = FindTextMatches("version = """, content)
                Dim lockedFiles As List(Of String)
                If matches.Count = 1 Then
                    Dim match As GalvaVik.DesignerUI.CodeDocument.TextMatch = CType(matches(0), GalvaVik.DesignerUI.CodeDocument.TextMatch)
                    Dim fileVersion, currentVersion As String
                    Dim startIndex As Integer = match.StartIndex
                    Dim endIndex As Integer = match.EndIndex
                    Dim quoteIndex As Integer = content.IndexOf("""", endIndex, StringComparison.InvariantCulture)
                    fileVersion = content.Substring(endIndex, quoteIndex - endIndex)
                    currentVersion = SharedUtils.GetVersionMajorMinorBuild()
                    If fileVersion = currentVersion Then
                        Return
                    End If
                End If
                ' A differing version, or zero or several markers, leads here. After deleting, the
                ' method returns, and the template copy is made on a later call, when the folder
                ' is missing. When read-only files are present the folder is kept and only
                ' UpdateIsdVersion runs.
                lockedFiles = MigrationHelpers.CollectReadOnlyFiles(troubleshootingDir, True, False, True, "save")
                If lockedFiles Is Nothing OrElse lockedFiles.Count = 0 Then
                    FileUtils.SetDirectoryReadOnly(troubleshootingDir, False)
                    Directory.Delete(troubleshootingDir, True)
                    ApplicationProjectBuilder.UpdateIsdVersion(helpFilePath)
                    Return
                End If
            End If
            If Not Directory.Exists(troubleshootingDir) Then
                ' The template folder is the project template path with \Troubleshooting appended.
                Dim templateDir As String = GetProjectFileName() & "\Troubleshooting"
                If Directory.Exists(templateDir) Then
                    Dim readOnlyFiles As List(Of String) = MigrationHelpers.CollectReadOnlyFiles(troubleshootingDir, True, False, True, "save")
                    If readOnlyFiles Is Nothing OrElse readOnlyFiles.Count = 0 Then
                        FileUtils.CopyDirectory(templateDir, troubleshootingDir)
                    End If
                End If
            End If
            ApplicationProjectBuilder.UpdateIsdVersion(helpFilePath)
        End Sub

        ''' <summary>
        ''' Makes ApplicationWebForm.js carry the edition's Section 508 state in its justDoIt
        ''' declaration. A file that cannot be saved is left alone. A missing file, or one with
        ''' fewer than eight occurrences of the justDoIt test, is replaced from the project
        ''' templates, and a template that still has fewer than eight throws.
        ''' </summary>
        Friend Shared Sub UpdateSection508Setting()
            Dim match As GalvaVik.DesignerUI.CodeDocument.TextMatch
            Dim isEnabled As Boolean
            Dim currentValue As String
            Dim scriptFile As FileInfo
            Dim scriptFileName As String = "ApplicationWebForm.js"
            Dim declaration, replacement As String
            Dim startIndex, endIndex, semicolonIndex As Integer
            Dim appDirectory As String = SharedUtils.GetApplicationDirectory()
            scriptFile = New FileInfo(appDirectory & "\" & scriptFileName)
            If Not MigrationHelpers.CheckIfSaveSuccess(scriptFile.FullName, False, True, "saved") Then
                Return
            End If
            If Not scriptFile.Exists Then
                RestoreFromTemplate(scriptFile)
            End If
            Dim matches As ArrayList
            Dim content As String = SharedUtils.GetFileContent(scriptFile.FullName)
            matches = FindTextMatches("(justDoIt == true)", content)
            If matches.Count < 8 Then
                RestoreFromTemplate(scriptFile)
                content = SharedUtils.GetFileContent(scriptFile.FullName)
                matches = FindTextMatches("(justDoIt == true)", content)
                If matches.Count < 8 Then
                    Throw New Exception("'Section508' restrictions have been removed from the configuration template")
                End If
            End If
            declaration = "var justDoIt = "
            matches = FindTextMatches(declaration, content)
            match = CType(matches(0), GalvaVik.DesignerUI.CodeDocument.TextMatch)
            startIndex = match.StartIndex
            endIndex = match.EndIndex
            semicolonIndex = content.IndexOf(";", endIndex, StringComparison.InvariantCulture)
            ' The current value is the text between the first declaration and the next semicolon,
            ' compared after trimming and upper-casing, so " True" counts as enabled.
            currentValue = content.Substring(endIndex, semicolonIndex - endIndex)
            Dim isCurrentlyEnabled As Boolean
            Dim upperValue As String = currentValue.Trim().ToUpper(CultureInfo.InvariantCulture)
            If upperValue = "TRUE" Then
                isCurrentlyEnabled = True
            Else
                isCurrentlyEnabled = False
            End If
            isEnabled = EditionManager.IsFeatureAvailable(EditionManager.Features.Section508)
            ' Nothing is written when there is a single declaration that already matches the
            ' edition setting.
            If matches.Count = 1 And isEnabled = isCurrentlyEnabled Then
                Return
            End If
            replacement = declaration & isEnabled.ToString().ToLower(CultureInfo.InvariantCulture) & ";"
            Dim offset As Integer = 0
            ' Only the declaration text spans are replaced, and the text after each span stays.
            ' The first span becomes the declaration plus the new value and a semicolon; later
            ' spans become empty. offset carries the length change: with "true" the first
            ' replacement is 20 characters for a 15-character span, so later positions move by 5,
            ' and emptying a second span moves them by a further -15.
            For Each match In matches
                startIndex = match.StartIndex + offset
                endIndex = match.EndIndex + offset
                content = content.Substring(0, startIndex) & replacement & content.Substring(endIndex)
                offset = offset + replacement.Length - (endIndex - startIndex)
                replacement = ""
            Next
            ' The file is deleted and written anew with the changed text.
            scriptFile.Delete()
            SharedUtils.WriteTextFile(scriptFile.FullName, content, False, True)
        End Sub

        ''' <summary>
        ''' Finds occurrences left to right without overlap, resuming at the end of each match: "aa"
        ''' in "aaaa" gives spans 0-2 and 2-4. Each TextMatch holds a start and an end position,
        ''' with the end exclusive.
        ''' </summary>
        Private Shared Function FindTextMatches(ByVal searchText As String, ByVal content As String) As ArrayList
            Dim matchLength, position As Integer
            Dim matches As New ArrayList
            position = content.IndexOf(searchText, 0, StringComparison.InvariantCulture)
            matchLength = searchText.Length
            While position >= 0
                Dim match As New GalvaVik.DesignerUI.CodeDocument.TextMatch(position, position + matchLength)
                matches.Add(match)
                position = content.IndexOf(searchText, match.EndIndex, StringComparison.InvariantCulture)
            End While
            Return matches
        End Function

        ''' <summary>
        ''' Finds sections shaped as startText, startEndText, inner text, closeText, closeEndText.
        ''' The outer span runs from startText to the end of closeEndText, and the inner span from
        ''' after startEndText to the start of closeText. Example: start "&lt;div", "&gt;" and close
        ''' "&lt;/div", "&gt;" on "&lt;div a&gt;x&lt;/div&gt;" give outer 0-14 and inner 7-8.
        ''' Scanning stops at the first incomplete section.
        ''' </summary>
        Private Shared Function FindDelimitedSections(ByVal startText As String, ByVal startEndText As String, ByVal closeText As String, ByVal closeEndText As String, ByVal content As String) As ArrayList
            Dim position, startLength, startEndLength, closeLength, closeEndLength As Integer
            Dim sections As New ArrayList
            startLength = startText.Length
            startEndLength = startEndText.Length
            closeLength = closeText.Length
            closeEndLength = closeEndText.Length
            position = content.IndexOf(startText, 0, StringComparison.InvariantCulture)
            While position >= 0
                Dim innerStart As Integer = content.IndexOf(startEndText, position + startLength, StringComparison.InvariantCulture)
                If innerStart = -1 Then
                    Exit While
                End If
                innerStart = innerStart + startEndLength
                Dim section As GalvaVik.DesignerUI.CodeDocument.TextSection
                Dim innerEnd As Integer = content.IndexOf(closeText, innerStart, StringComparison.InvariantCulture)
                If innerEnd = -1 Then
                    Exit While
                End If
                Dim outerEnd As Integer = content.IndexOf(closeEndText, innerEnd + closeLength, StringComparison.InvariantCulture)
                If outerEnd = -1 Then
                    Exit While
                End If
                outerEnd = outerEnd + closeEndLength
                Dim innerMatch As GalvaVik.DesignerUI.CodeDocument.TextMatch
                Dim outerMatch As New GalvaVik.DesignerUI.CodeDocument.TextMatch(position, outerEnd)
                innerMatch = New GalvaVik.DesignerUI.CodeDocument.TextMatch(innerStart, innerEnd)
                section = New GalvaVik.DesignerUI.CodeDocument.TextSection("", outerMatch, innerMatch)
                sections.Add(section)
                position = content.IndexOf(startText, section.EndIndex, StringComparison.InvariantCulture)
            End While
            Return sections
        End Function

        ''' <summary>
        ''' Replaces a file with the same-named file from the project template folder. The read-only
        ''' flag is cleared first so Delete succeeds, and a missing template throws before the
        ''' target is touched.
        ''' </summary>
        Private Shared Sub RestoreFromTemplate(ByVal targetFile As FileInfo)
            Dim templateFile As FileInfo
            Dim templateDirectory As String = GetProjectFileName()
            templateFile = New FileInfo(templateDirectory & "\" & targetFile.Name)
            If Not templateFile.Exists Then
                Throw New Exception(targetFile.Name & " is not in the application templates.")
            End If
            FileUtils.SetFileReadOnly(targetFile.FullName, False)
            targetFile.Delete()
            templateFile.CopyTo(targetFile.FullName)
        End Sub

#End Region

#Region "Application version"

        ''' <summary>
        ''' True for application versions up to and including 2.0.0; a version that cannot be read
        ''' counts as not legacy.
        ''' </summary>
        Friend Shared Function IsLegacyAppVersion() As Boolean
            Dim isLegacy As Boolean
            Try
                Dim legacyVersion As Version
                Dim appVersion As Version = AppInfoSettings.Current.GetVersionAsVersion()
                legacyVersion = New Version(2, 0, 0)
                If appVersion <= legacyVersion Then
                    isLegacy = True
                Else
                    isLegacy = False
                End If
            Catch ex As Exception
                isLegacy = False
            End Try
            Return isLegacy
        End Function

        ''' <summary>
        ''' Legacy applications get "&lt;namespace&gt;.Business." as a prefix, for example
        ''' "Orders.Business."; others get an empty string.
        ''' </summary>
        Friend Shared Function GetBusinessNamespace() As String
            If Not IsLegacyAppVersion() Then
                Return ""
            End If
            Return GetAppNamespace() & ".Business."
        End Function

#End Region


#Region "Members the context's callers use"

        ''' <summary>
        ''' The dialog shown while an application opens, closed by CloseAppStartDialog when the open
        ''' stops; Nothing when none is shown.
        ''' </summary>
        Friend Shared AppStartDialog As Form

        ''' <summary>
        ''' The field is cleared before closing, so a second call finds Nothing and returns. A
        ''' disposed dialog is skipped, and when the call comes from a thread other than the
        ''' dialog's UI thread, Close is marshalled through Invoke.
        ''' </summary>
        Friend Shared Sub CloseAppStartDialog()
            Dim dialog As Form = AppStartDialog
            AppStartDialog = Nothing
            If dialog Is Nothing OrElse dialog.IsDisposed Then Return
            If dialog.InvokeRequired Then
                dialog.Invoke(New MethodInvoker(AddressOf dialog.Close))
            Else
                dialog.Close()
            End If
        End Sub

        ''' <summary>
        ''' The version an older application (one whose AppInfo.xml has no Version option) records
        ''' on the root element of AppInfo.xml (its Version attribute). Nothing when the file or the
        ''' attribute is missing or is no version number.
        ''' </summary>
        Friend Shared Function GetVersionFromServiceStart(ByVal strApplicationDirectory As String) As Version
            Dim appInfoPath As String = AppInfoSettings.GetFilePath(strApplicationDirectory)
            If Not File.Exists(appInfoPath) Then Return Nothing
            Dim doc As New XmlDocument()
            doc.Load(appInfoPath)
            Dim result As Version = Nothing
            ' The attribute text is trimmed before parsing, and a missing attribute reads as an
            ' empty string that fails TryParse. A file that is not well-formed XML makes Load
            ' throw.
            If doc.DocumentElement Is Nothing OrElse Not Version.TryParse(doc.DocumentElement.GetAttribute("Version").Trim(), result) Then Return Nothing
            Return result
        End Function

        ''' <summary>
        ''' The names of the page templates (file names without extension) in the designer's page
        ''' templates folder, sorted; the blank templates (names starting "Blank") only with
        ''' includeBlank.
        ''' </summary>
        Friend Shared Function GetPageTemplates(ByVal includeBlank As Boolean) As String()
            Dim folder As String = DesignerUtilities.GetPageTemplatesPath("")
            Dim names As New ArrayList()
            If Directory.Exists(folder) Then
                For Each templateFile As String In Directory.GetFiles(folder)
                    Dim name As String = Path.GetFileNameWithoutExtension(templateFile)
                    ' Files that share a name, such as a template's .html and .xml, collapse to
                    ' one entry; the list is sorted with the default comparer.
                    If Not includeBlank AndAlso name.StartsWith("Blank", StringComparison.OrdinalIgnoreCase) Then Continue For
                    If Not names.Contains(name) Then names.Add(name)
                Next
            End If
            names.Sort()
            Return CType(names.ToArray(GetType(String)), String())
        End Function

        ''' <summary>
        ''' Every table definition of the open application: one per definition file in the folder
        ''' LoadApplicationDefinition reads from. Other XML files there are skipped.
        ''' </summary>
        Friend Shared Function GetApplicationTables(ByVal useCache As Boolean) As ArrayList
            Dim dataAccessPath As String
            If File.Exists(SharedUtils.GetApplicationPath("Source", "AppInfo.xml")) Then
                dataAccessPath = SharedUtils.GetApplicationPath("Source", "DataAccess")
            Else
                dataAccessPath = DesignerUtilities.GetDataAccessPath("", "")
            End If
            Dim tables As New ArrayList()
            If Not Directory.Exists(dataAccessPath) Then Return tables
            For Each tableFile As String In Directory.GetFiles(dataAccessPath, "*.xml")
                Dim content As String = FileUtils.ReadTextFile(tableFile, False)
                ' Files without the "<XMLDefinition" marker, matched case-sensitively, are
                ' skipped, as are files read as Nothing.
                If content Is Nothing OrElse content.IndexOf("<XMLDefinition", StringComparison.Ordinal) < 0 Then Continue For
                tables.Add(New Schema.TableDefinition2(content))
            Next
            Return tables
        End Function

        ''' <summary>
        ''' The recently opened applications, most recent first: those of File > Recent
        ''' Applications, which begin with the last opened one the settings keep
        ''' (DesignerSettings.LastOpenApplication). Unless includeMissing, a folder that no longer
        ''' exists is left out.
        ''' </summary>
        Friend Shared Function GetMruList(ByVal includeMissing As Boolean) As ArrayList
            Dim list As New ArrayList()
            Dim recent As ArrayList = DesignerUI.FileMenuHandler._recentApplications
            ' Without a recent list from the file menu, the single last opened application stands
            ' in. Empty and Nothing entries are skipped, since VB comparison treats Nothing as an
            ' empty string.
            If recent Is Nothing Then recent = New ArrayList(New String() {DesignerSettings.Current.LastOpenApplication})
            For Each opened As String In recent
                If opened <> "" AndAlso (includeMissing OrElse Directory.Exists(opened)) Then list.Add(opened)
            Next
            Return list
        End Function

        ''' <summary>
        ''' Opens the application ApplicationBuildTask has converted; False when it cannot be
        ''' opened.
        ''' </summary>
        Friend Shared Function IsModelConverted(ByVal applicationDirectory As String, ByVal backupDirectory As String) As Boolean
            Return OpenApplicationDirectory(applicationDirectory, Nothing)
        End Function

#End Region

    End Class
End Namespace
