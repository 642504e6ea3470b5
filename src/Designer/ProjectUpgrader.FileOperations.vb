' Upgrades an older generated web project to a newer folder layout by copying, moving, backing up
' and deleting files on disk. The migration routines work out source and target paths and then
' call a small set of file helpers to do the work. Those helpers all check DeferWrites first. When
' it is set, nothing on disk changes and any target that MigrationHelpers.CheckIfSaveSuccess
' rejects is added to PendingFiles; when it is clear, the operation runs and is logged through
' LogMessage. Other helpers collect project files, rewrite enter-key capture tags in .aspx pages,
' and build XPath queries for GEN-prefixed XML nodes.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Globalization
Imports System.Management
Imports System.Text
Imports System.Xml
Imports BaseClasses.Utils
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.DesignerUI.Editing

Namespace Designer
	Partial Class ProjectUpgrader

#Region "The Migration related codes"

		''' <summary>
		''' Copies the shared runtime pages, controls and base classes into the application folder.
		''' It applies ReplaceTemplateTokens to most of the copies, and for files that now belong
		''' under App_Code\Shared it deletes the older copies left in \Shared. The source root is
		''' the path from DesignerContext.GetProjectFileName; the target root is
		''' SharedUtils.GetApplicationDirectory.
		''' </summary>
		Private Sub CopyRuntimeFiles()
			' A trailing backslash is added here so that each source path below is a plain
			' concatenation, for example root & "Shared\" & "Forbidden.aspx".
			Dim systemsharedfilespath As String = DesignerContext.GetProjectFileName() & "\"
			Dim fileExt As String = "vb"
			' Selects the extension of the code-behind and class files that get copied: "vb" by
			' default and "cs" when the IDE language is C#. There is no leading dot, so each use
			' adds "." itself.
			Dim languageIDE As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
			If languageIDE = CodeLanguage.CSharp Then
				fileExt = "cs"
			End If

			Dim sharedfilepath As String = systemsharedfilespath & "Shared\"

			' The App_Code\Shared pair is for class files; precodefilepath is the old \Shared
			' target and precodefilepathcopy is the new App_Code\Shared target.
			Dim systemprecodepath As String = systemsharedfilespath & "App_Code\Shared\"
			Dim precodefilepath As String = SharedUtils.GetApplicationDirectory() & "\Shared\"
			Dim precodefilepathcopy As String = SharedUtils.GetApplicationDirectory() & "\App_Code\Shared\"

			' One variable holds each source path in turn, so every block reassigns it before use.
			Dim sharingu_fromFileAzAndDb As String

			' date selector xml
			sharingu_fromFileAzAndDb = sharedfilepath & "DateSelector.xml"
			Dim moveTo_dateSelectorXml As String = precodefilepath & "DateSelector.xml"
			If File.Exists(sharingu_fromFileAzAndDb) Then
				CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_dateSelectorXml)
			End If

			' large list selector aspx
			sharingu_fromFileAzAndDb = sharedfilepath & "LargeListSelector.aspx"
			Dim moveTo_largeListSelector_aspx As String = precodefilepath & "LargeListSelector.aspx"
			CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_largeListSelector_aspx)
			' ReplaceTemplateTokens runs on the target path even when the source was missing and
			' nothing was copied.
			ReplaceTemplateTokens(moveTo_largeListSelector_aspx)
			' Builds the code-behind name by appending the extension to the page name, for example
			' "LargeListSelector.aspx" becomes "LargeListSelector.aspx.vb".
			Dim moveTo_largeListSelector_aspxcs As String = moveTo_largeListSelector_aspx & "." & fileExt
			CopyFileIfExists(sharingu_fromFileAzAndDb & "." & fileExt, moveTo_largeListSelector_aspxcs)
			ReplaceTemplateTokens(moveTo_largeListSelector_aspxcs)

			sharingu_fromFileAzAndDb = systemprecodepath & "LargeListSelector.Controls." & fileExt
			Dim moveTo_largeListSelector_Controlscs As String = precodefilepathcopy & "LargeListSelector.Controls." & fileExt
			CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_largeListSelector_Controlscs)
			ReplaceTemplateTokens(moveTo_largeListSelector_Controlscs)
			' The .Controls class now lives under App_Code\Shared, so any copy left in the old
			' \Shared folder is deleted and only the new one remains.
			If File.Exists(precodefilepath & "LargeListSelector.Controls." & fileExt) Then
				DeleteFileIfExists(precodefilepath & "LargeListSelector.Controls." & fileExt)
			End If

			' show crystal report page aspx
			sharingu_fromFileAzAndDb = sharedfilepath & "ShowCrystalReport.aspx"
			Dim moveTo_showCrystalReport_aspx As String = precodefilepath & "ShowCrystalReport.aspx"
			If System.IO.File.Exists(sharingu_fromFileAzAndDb) Then
				CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_showCrystalReport_aspx)
				ReplaceTemplateTokens(moveTo_showCrystalReport_aspx)
			End If

			Dim showCrystalReport_aspxcs As String = sharingu_fromFileAzAndDb & "." & fileExt
			Dim moveTo_showCrystalReport_aspxcs As String = moveTo_showCrystalReport_aspx & "." & fileExt
			' Both the code-behind copy and its token replacement depend on whether the .aspx
			' source exists, not on whether the code-behind source exists.
			If System.IO.File.Exists(sharingu_fromFileAzAndDb) Then
				CopyFileIfExists(showCrystalReport_aspxcs, moveTo_showCrystalReport_aspxcs)
				ReplaceTemplateTokens(moveTo_showCrystalReport_aspxcs)
			End If

			' signin control ascx
			sharingu_fromFileAzAndDb = sharedfilepath & "SignIn_Control.ascx"
			Dim moveTo_signIn_Control_ascx As String = precodefilepath & "SignIn_Control.ascx"
			CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_signIn_Control_ascx)
			ReplaceTemplateTokens(moveTo_signIn_Control_ascx)
			Dim moveTo_signIn_Control_ascxcs As String = moveTo_signIn_Control_ascx & "." & fileExt
			CopyFileIfExists(sharingu_fromFileAzAndDb & "." & fileExt, moveTo_signIn_Control_ascxcs)
			ReplaceTemplateTokens(moveTo_signIn_Control_ascxcs)

			sharingu_fromFileAzAndDb = systemprecodepath & "SignIn_Control.Controls." & fileExt
			Dim moveTo_signIn_Control_Controlscs As String = precodefilepathcopy & "SignIn_Control.Controls." & fileExt
			CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_signIn_Control_Controlscs)
			ReplaceTemplateTokens(moveTo_signIn_Control_Controlscs)
			If File.Exists(precodefilepath & "SignIn_Control.Controls." & fileExt) Then
				DeleteFileIfExists(precodefilepath & "SignIn_Control.Controls." & fileExt)
			End If

			' export field value aspx
			sharingu_fromFileAzAndDb = sharedfilepath & "ExportFieldValue.aspx"
			Dim moveTo_ExportFieldValue_aspx As String = precodefilepath & "ExportFieldValue.aspx"
			CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_ExportFieldValue_aspx)
			ReplaceTemplateTokens(moveTo_ExportFieldValue_aspx)

			Dim moveTo_ExportFieldValue_aspxcs As String = moveTo_ExportFieldValue_aspx & "." & fileExt
			CopyFileIfExists(sharingu_fromFileAzAndDb & "." & fileExt, moveTo_ExportFieldValue_aspxcs)
			ReplaceTemplateTokens(moveTo_ExportFieldValue_aspxcs)

			Dim systemlanguagepath As String = systemsharedfilespath & "Language\"
			Dim languagepath As String = SharedUtils.GetApplicationDirectory() & "\Language\"

			' set language page xml
			sharingu_fromFileAzAndDb = systemlanguagepath & "SetLanguagePage.xml"
			Dim moveTo_setLanguagePage_xml As String = languagepath & "SetLanguagePage.xml"
			' hasMenu records whether the current SetLanguagePage.xml already has a "MenuV"
			' compositor. It is read before the copy below overwrites the file.
			Dim hasMenu As Boolean = False
			Dim xmlDoc As StringBuilder
			Dim def As ComponentDefinition
			If File.Exists(moveTo_setLanguagePage_xml) Then
				' The string returned by DesignerUtilities.ToDisplayPath is parsed as XML by
				' FromStrXml, so here it stands for the file's contents.
				xmlDoc = New StringBuilder(DesignerUtilities.ToDisplayPath(moveTo_setLanguagePage_xml))
				def = New ComponentDefinition
				def.FromStrXml(xmlDoc.ToString)
				If def.IsCompositorExisting("MenuV") Then
					hasMenu = True
				End If
			End If

			' SetLanguagePage.xml is only refreshed when the project already has one; no new copy
			' is created.
			If File.Exists(moveTo_setLanguagePage_xml) Then
				CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_setLanguagePage_xml)
				' In deferred mode the copy above never happened, so the file still holds its old
				' content and is left alone.
				If Not DeferWrites Then
					If hasMenu Then
						xmlDoc = New StringBuilder(DesignerUtilities.ToDisplayPath(moveTo_setLanguagePage_xml))
						def = New ComponentDefinition
						def.FromStrXml(xmlDoc.ToString)
						' The incoming file uses "Menu". If the old file had "MenuV", that name is
						' restored and the definition is written back with PrintToFile.
						If def.IsCompositorExisting("Menu") Then
							def.RenameCompositor("Menu", "MenuV")
							def.PrintToFile(moveTo_setLanguagePage_xml)
						End If
					End If
				End If
			End If

			' forbidden aspx
			sharingu_fromFileAzAndDb = sharedfilepath & "Forbidden.aspx"
			' Forbidden and the Configure*Record pages are copied as they are, with no token
			' replacement.
			Dim moveTo_forbidden_aspx As String = precodefilepath & "Forbidden.aspx"
			CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_forbidden_aspx)

			' configure add record aspx
			Dim shrg_ConfigureAddRecord_aspx As String = sharedfilepath & "ConfigureAddRecord.aspx"
			Dim moveTo_configureAddRecord_aspx As String = precodefilepath & "ConfigureAddRecord.aspx"
			CopyFileIfExists(shrg_ConfigureAddRecord_aspx, moveTo_configureAddRecord_aspx)

			' configure edit record aspx
			Dim shrg_ConfigureEditRecord_aspx As String = sharedfilepath & "ConfigureEditRecord.aspx"
			Dim moveTo_configureEditRecord_aspx As String = precodefilepath & "ConfigureEditRecord.aspx"
			CopyFileIfExists(shrg_ConfigureEditRecord_aspx, moveTo_configureEditRecord_aspx)

			' configure special edit record aspx
			Dim shrg_ConfigureSpecialEditRecord_aspx As String = sharedfilepath & "ConfigureSpecialEditRecord.aspx"
			Dim moveTo_configureSpecialEditRecord_aspx As String = precodefilepath & "ConfigureSpecialEditRecord.aspx"
			CopyFileIfExists(shrg_ConfigureSpecialEditRecord_aspx, moveTo_configureSpecialEditRecord_aspx)

			' configure special view record aspx
			Dim shrg_ConfigureSpecialViewRecord_aspx As String = sharedfilepath & "ConfigureSpecialViewRecord.aspx"
			Dim moveTo_configureSpecialViewRecord_aspx As String = precodefilepath & "ConfigureSpecialViewRecord.aspx"
			CopyFileIfExists(shrg_ConfigureSpecialViewRecord_aspx, moveTo_configureSpecialViewRecord_aspx)

			' configure view record aspx
			Dim shrg_ConfigureViewRecord_aspx As String = sharedfilepath & "ConfigureViewRecord.aspx"
			Dim moveTo_configureViewRecord_aspx As String = precodefilepath & "ConfigureViewRecord.aspx"
			CopyFileIfExists(shrg_ConfigureViewRecord_aspx, moveTo_configureViewRecord_aspx)

			' BaseApplicationPage.vb / .cs file
			sharingu_fromFileAzAndDb = systemprecodepath & "BaseApplicationPage." & fileExt
			Dim moveTo_BaseApplicationPage_VBCS As String = precodefilepathcopy & "BaseApplicationPage." & fileExt

			CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_BaseApplicationPage_VBCS)
			ReplaceTemplateTokens(moveTo_BaseApplicationPage_VBCS)
			Dim old_BaseApplicationPage_VBCS As String = precodefilepath & "BaseApplicationPage." & fileExt
			DeleteFileIfExists(old_BaseApplicationPage_VBCS)

			' BaseApplicationRecordControl.vb / .cs file 
			sharingu_fromFileAzAndDb = systemprecodepath & "BaseApplicationRecordControl." & fileExt
			Dim moveTo_BaseApplicationRecordControl_VBCS As String = precodefilepathcopy & "BaseApplicationRecordControl." & fileExt

			CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_BaseApplicationRecordControl_VBCS)
			ReplaceTemplateTokens(moveTo_BaseApplicationRecordControl_VBCS)
			Dim old_BaseApplicationRecordControl_VBCS As String = precodefilepath & "BaseApplicationRecordControl." & fileExt
			DeleteFileIfExists(old_BaseApplicationRecordControl_VBCS)

			' BaseApplicationTableControl.vb / .cs file
			sharingu_fromFileAzAndDb = systemprecodepath & "BaseApplicationTableControl." & fileExt
			Dim moveTo_BaseApplicationTableControl_VBCS As String = precodefilepathcopy & "BaseApplicationTableControl." & fileExt

			CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_BaseApplicationTableControl_VBCS)
			ReplaceTemplateTokens(moveTo_BaseApplicationTableControl_VBCS)
			Dim old_BaseApplicationTableControl_VBCS As String = precodefilepath & "BaseApplicationTableControl." & fileExt
			DeleteFileIfExists(old_BaseApplicationTableControl_VBCS)

			' BaseApplicationUserControl.vb / .cs file
			sharingu_fromFileAzAndDb = systemprecodepath & "BaseApplicationUserControl." & fileExt
			Dim moveTo_BaseApplicationUserControl_VBCS As String = precodefilepathcopy & "BaseApplicationUserControl." & fileExt

			CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_BaseApplicationUserControl_VBCS)
			ReplaceTemplateTokens(moveTo_BaseApplicationUserControl_VBCS)
			Dim old_BaseApplicationUserControl_VBCS As String = precodefilepath & "BaseApplicationUserControl." & fileExt
			DeleteFileIfExists(old_BaseApplicationUserControl_VBCS)

			' BaseApplicationMenuControl.vb / .cs file
			sharingu_fromFileAzAndDb = systemprecodepath & "BaseApplicationMenuControl." & fileExt
			Dim moveTo_BaseApplicationMenuControl_VBCS As String = precodefilepathcopy & "BaseApplicationMenuControl." & fileExt

			CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_BaseApplicationMenuControl_VBCS)
			ReplaceTemplateTokens(moveTo_BaseApplicationMenuControl_VBCS)
			Dim old_BaseApplicationMenuControl_VBCS As String = precodefilepath & "BaseApplicationMenuControl." & fileExt
			DeleteFileIfExists(old_BaseApplicationMenuControl_VBCS)

			' FvDsHyperLink.vb / .cs file
			sharingu_fromFileAzAndDb = systemprecodepath & "FvDsHyperLink." & fileExt
			Dim moveTo_FvDsHyperLink_VBCS As String = precodefilepathcopy & "FvDsHyperLink." & fileExt

			' FvDsHyperLink is copied only when its source exists, but the old \Shared copy is
			' deleted either way.
			If File.Exists(sharingu_fromFileAzAndDb) Then
				CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_FvDsHyperLink_VBCS)
				ReplaceTemplateTokens(moveTo_FvDsHyperLink_VBCS)
			End If
			Dim old_FvDsHyperLink_VBCS As String = precodefilepath & "FvDsHyperLink." & fileExt
			DeleteFileIfExists(old_FvDsHyperLink_VBCS)

			' FvLlsHyperLink.vb / .cs file
			sharingu_fromFileAzAndDb = systemprecodepath & "FvLlsHyperLink." & fileExt
			Dim moveTo_FvLlsHyperLink_VBCS As String = precodefilepathcopy & "FvLlsHyperLink." & fileExt

			CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_FvLlsHyperLink_VBCS)
			ReplaceTemplateTokens(moveTo_FvLlsHyperLink_VBCS)
			Dim old_FvLlsHyperLink_VBCS As String = precodefilepath & "FvLlsHyperLink." & fileExt
			DeleteFileIfExists(old_FvLlsHyperLink_VBCS)

			' Data.vb / .cs file
			sharingu_fromFileAzAndDb = systemprecodepath & "Data." & fileExt
			Dim moveTo_Data_VBCS As String = precodefilepathcopy & "Data." & fileExt

			CopyFileIfExists(sharingu_fromFileAzAndDb, moveTo_Data_VBCS)
			ReplaceTemplateTokens(moveTo_Data_VBCS)

			sharingu_fromFileAzAndDb = systemsharedfilespath & "Global.asax"
			Dim moveTo_Global_asax As String = SharedUtils.GetApplicationDirectory() & "\Global.asax"
			' Global.asax is copied straight from the project root through CopyFileForce with
			' overwrite set. It skips the existence check in CopyFileIfExists, so the copy is
			' logged separately.
			CopyFileForce(sharingu_fromFileAzAndDb, moveTo_Global_asax, True)
			LogCopy(sharingu_fromFileAzAndDb, moveTo_Global_asax)
			' The variable is reused to point at the Global.asax code-behind, which is then
			' deleted, leaving only the copied Global.asax.
			moveTo_Global_asax = SharedUtils.GetApplicationDirectory() & "\Global.asax." & fileExt
			DeleteFileIfExists(moveTo_Global_asax)
		End Sub

		''' <summary>
		''' Keeps one backup of Web.config as "Web.config.back". Any earlier backup is deleted
		''' first, so each run replaces it.
		''' </summary>
		Private Sub BackupWebConfig()
			Dim moveTo_WebConfig As String = ProjectPath & "\Web.config"
			Dim newWebConfig As String = moveTo_WebConfig & ".back"
			DeleteFileIfExists(newWebConfig)
			CopyFileForce(moveTo_WebConfig, newWebConfig)
		End Sub

		''' <summary>
		''' Deletes the project and solution files, three named assemblies in \bin, and
		''' AjaxControlToolkit satellite resource assemblies in the \bin subfolders. Subfolders left
		''' empty afterwards are removed.
		''' </summary>
		Private Sub RemoveBinaryDependencies()
			Dim fileExt As String = ".vb"
			Dim languageIDE As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
			If languageIDE = CodeLanguage.CSharp Then
				fileExt = ".cs"
			End If

			' The extension and the "proj" suffix are joined, so an application short name "Shop"
			' in C# gives "Shop.csproj" and in VB gives "Shop.vbproj".
			Dim projectfile As String = ProjectPath & "\" & DesignerContext.GetApplicationShortName() & fileExt & "proj"
			DeleteFileIfExists(projectfile)
			Dim solutionfile As String = ProjectPath & "\" & DesignerContext.GetApplicationShortName() & ".sln"
			DeleteFileIfExists(solutionfile)

			' Delete the dlls obsolete
			Dim obsoleteBindll As String = ProjectPath & "\bin\" & "AjaxControlToolkit.dll"
			DeleteFileIfExists(obsoleteBindll)

			obsoleteBindll = ProjectPath & "\bin\" & "System.Web.Extensions.dll"
			DeleteFileIfExists(obsoleteBindll)

			obsoleteBindll = ProjectPath & "\bin\" & "BaseClasses.dll"
			DeleteFileIfExists(obsoleteBindll)

			' Any exception while listing or deleting inside \bin ends this scan without a
			' message, and the method returns normally.
			Try

				' Other objsolete files in the \bin\ folder / language specific folders
				Dim strDirs As String() = Directory.GetDirectories(ProjectPath & "\bin")
				Dim dir As String
				For Each dir In strDirs
					Dim arrayOfFiles As String() = Directory.GetFiles(dir)
					For Each s As String In arrayOfFiles
						' Both sides are lower-cased, so the suffix match ignores case; for
						' example "fr\AjaxControlToolkit.Resources.DLL" matches.
						If StringUtils.InvariantLCase(s).EndsWith(StringUtils.InvariantLCase("AjaxControlToolkit.resources.dll")) Then
							DeleteFileIfExists(s)
						End If
					Next
					' The folder is listed again after the deletions. Only a folder with no files
					' left is passed to DeleteDirectory, which deletes non-recursively. In
					' deferred mode no files were removed, so most folders still hold files here.
					arrayOfFiles = Directory.GetFiles(dir)
					If arrayOfFiles.Length = 0 Then
						DeleteDirectory(dir)
					End If
				Next

			Catch e As Exception
			End Try
		End Sub

		''' <summary>
		''' Builds the App_Code layout: it moves DataAccess into "App_Code\Data Access Layer", adds
		''' Business Layer and Shared folders, and deletes the old project, solution, webinfo and
		''' vsdisco files. It also copies the application's .resx files from Bin into
		''' App_GlobalResources and deletes the compiled application assembly.
		''' </summary>
		Private Sub CreateProjectStructure()
			Dim newCODEinAZ As String = ProjectPath & "\App_Code"
			' Directory.CreateDirectory is called directly rather than through the deferral
			' helpers. It does nothing when the folder already exists.
			System.IO.Directory.CreateDirectory(newCODEinAZ)
			LogCreate(newCODEinAZ)

			Dim oldDataDirectory As String = ProjectPath & "\DataAccess"
			Dim newDataDirectory As String = newCODEinAZ & "\Data Access Layer"
			' MoveDirectoryTree returns without doing anything when DataAccess is missing, but the
			' move is logged regardless.
			MoveDirectoryTree(oldDataDirectory, newDataDirectory, True)
			LogMove(oldDataDirectory, newDataDirectory)

			' #  Add a Business Layer Folder under App_code
			Dim newBusinessDirectory As String = newCODEinAZ & "\Business Layer"
			System.IO.Directory.CreateDirectory(newBusinessDirectory)
			LogCreate(newBusinessDirectory)

			Dim newSharedDirectory As String = newCODEinAZ & "\Shared"
			System.IO.Directory.CreateDirectory(newSharedDirectory)
			LogCreate(newSharedDirectory)

			Dim projectFileExtension As String = ".vb"
			Dim languageIDE As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()

			If languageIDE = CodeLanguage.CSharp Then
				projectFileExtension = ".cs"
			End If

			Dim sourcePProjName As String = ProjectPath & "\" & DesignerContext.GetApplicationShortName() & projectFileExtension & "proj"
			DeleteFileIfExists(sourcePProjName)

			Dim sourceSlnName As String = ProjectPath & "\" & DesignerContext.GetApplicationShortName() & ".sln"
			DeleteFileIfExists(sourceSlnName)

			' The webinfo name is the project file name plus ".webinfo", for example
			' "Shop.vbproj.webinfo".
			Dim webInfoFile As String = sourcePProjName & ".webinfo"
			DeleteFileIfExists(webInfoFile)

			Dim vsDiscoFile As String = ProjectPath & "\" & DesignerContext.GetApplicationShortName() & ".vsdisco"
			DeleteFileIfExists(vsDiscoFile)

			Dim dirGlobalResources As String = ProjectPath & "\App_GlobalResources"
			System.IO.Directory.CreateDirectory(dirGlobalResources)
			LogCreate(dirGlobalResources)

			' copy the resource files to App_GlobalResources
			For Each resourceFile As FileInfo In FileUtils.FindFiles(New DirectoryInfo(ProjectPath & "\Bin"), DesignerContext.GetApplicationShortName() & "*.resx", False)
				Dim targetResourceFile As String = dirGlobalResources & "\" & resourceFile.Name
				CopyFileForce(resourceFile.FullName, targetResourceFile)
				LogCopy(resourceFile.FullName, targetResourceFile)
			Next

			Dim projectDllName As String = ProjectPath & "\Bin\" & DesignerContext.GetApplicationShortName() & ".dll"
			DeleteFileIfExists(projectDllName)
		End Sub
#End Region

#Region "Copy and setup the component agent folder"

		''' <summary>
		''' Copies only when the source exists; a missing source is skipped with no log entry. The
		''' copy itself and the deferred-mode check are done by CopyFileForce.
		''' </summary>
		Private Sub CopyFileIfExists(ByVal sourceFile As String, ByVal targetFile As String)
			If File.Exists(sourceFile) Then
				If DeferWrites AndAlso Not MigrationHelpers.CheckIfSaveSuccess(targetFile, False, False, "saved") Then
					PendingFiles.Add(targetFile)
				End If
				CopyFileForce(sourceFile, targetFile)
				LogCopy(sourceFile, targetFile)
			End If
		End Sub

		''' <summary>
		''' Returns without doing anything for Nothing or a blank path. recursive defaults to False,
		''' so outside deferred mode Directory.Delete needs an empty folder.
		''' </summary>
		Private Sub DeleteDirectory(ByVal sourceFolder As String, Optional ByVal recursive As Boolean = False)
			If sourceFolder IsNot Nothing Then
				If sourceFolder.Trim = "" Then
					Return
				End If
				' In deferred mode the folder is left in place, and the read-only files
				' MigrationHelpers.CollectReadOnlyFiles reports are added to PendingFiles.
				If DeferWrites Then
					PendingFiles.AddRange(CType(MigrationHelpers.CollectReadOnlyFiles(sourceFolder, True, False, False, "save"), IEnumerable(Of String)))
				Else
					Directory.Delete(sourceFolder, recursive)
				End If
			End If
		End Sub

#End Region

#Region "Pre-migration Processing"

		''' <summary>
		''' Copies a folder tree through FileUtils.CopyDirectory. It returns silently for Nothing,
		''' blank or missing sources, and in deferred mode it only records read-only files from the
		''' source.
		''' </summary>
		Private Sub CopyDirectoryTree(ByVal sourceFolder As String, ByVal targetFolder As String, ByVal noIDEFile As Boolean)
			If Not sourceFolder Is Nothing Then
				If sourceFolder.Trim = "" Then
					Return
				End If
				If Not Directory.Exists(sourceFolder) Then
					Return  ' Exit the subroutine
				End If

				If DeferWrites Then
					PendingFiles.AddRange(CType(MigrationHelpers.CollectReadOnlyFiles(sourceFolder, True, False, False, "save"), IEnumerable(Of String)))
				Else
					FileUtils.CopyDirectory(sourceFolder, targetFolder, noIDEFile)
				End If
			End If
		End Sub

		''' <summary>
		''' Moves a folder tree through FileUtils.MoveDirectory, with the same guards as
		''' CopyDirectoryTree.
		''' </summary>
		Private Sub MoveDirectoryTree(ByVal sourceFolder As String, ByVal targetFolder As String, ByVal noIDEFile As Boolean)
			If Not sourceFolder Is Nothing Then
				If sourceFolder.Trim = "" Then
					Return
				End If
				If Not Directory.Exists(sourceFolder) Then
					Return  ' Exit the subroutine
				End If

				If DeferWrites Then
					' In deferred mode, read-only files from both the source and the target tree
					' are recorded, since a real move would write to both.
					PendingFiles.AddRange(CType(MigrationHelpers.CollectReadOnlyFiles(sourceFolder, True, False, False, "save"), IEnumerable(Of String)))
					PendingFiles.AddRange(CType(MigrationHelpers.CollectReadOnlyFiles(targetFolder, True, False, False, "save"), IEnumerable(Of String)))
				Else
					FileUtils.MoveDirectory(sourceFolder, targetFolder, noIDEFile)
				End If
			End If
		End Sub

		''' <summary>
		''' Copies a file after clearing the target's read-only flag, so a read-only target can be
		''' overwritten. With overwrite False, File.Copy throws if the target already exists. In
		''' deferred mode it only checks the target.
		''' </summary>
		Private Sub CopyFileForce(ByVal sourceFile As String, ByVal targetFile As String, Optional ByVal overwrite As Boolean = True)
			If DeferWrites Then
				If Not MigrationHelpers.CheckIfSaveSuccess(targetFile, False, False, "saved") Then
					PendingFiles.Add(targetFile)
				End If
			Else
				FileUtils.SetFileReadOnly(targetFile, False)
				File.Copy(sourceFile, targetFile, overwrite)
			End If
		End Sub

		''' <summary>
		''' Moves sourceFile to targetFile by deleting any existing target, copying, then deleting
		''' the source. In deferred mode both paths are checked and the ones that fail are recorded.
		''' </summary>
		Private Sub ReplaceFile(ByVal sourceFile As String, ByVal targetFile As String, Optional ByVal overwrite As Boolean = True)
			If DeferWrites Then
				If Not MigrationHelpers.CheckIfSaveSuccess(targetFile, False, False, "saved") Then
					PendingFiles.Add(targetFile)
				End If
				If Not MigrationHelpers.CheckIfSaveSuccess(sourceFile, False, False, "saved") Then
					PendingFiles.Add(sourceFile)
				End If
			Else
				If File.Exists(targetFile) Then
					DeleteFileIfExists(targetFile)
				End If
				CopyFileForce(sourceFile, targetFile)
				DeleteFileIfExists(sourceFile, overwrite)
			End If
		End Sub

		''' <summary>
		''' Clears the read-only flag before File.Delete so read-only files can be removed. A
		''' missing file is ignored. logDelete set to False suppresses the log entry.
		''' </summary>
		Private Sub DeleteFileIfExists(ByVal sourceFile As String, Optional ByVal logDelete As Boolean = True)
			If File.Exists(sourceFile) Then
				If DeferWrites Then
					If Not MigrationHelpers.CheckIfSaveSuccess(sourceFile, False, False, "saved") Then
						PendingFiles.Add(sourceFile)
					End If
				Else
					FileUtils.SetFileReadOnly(sourceFile, False)
					File.Delete(sourceFile)
					If logDelete Then
						Me.LogDelete(sourceFile)
					End If
				End If
			End If
		End Sub

		''' <summary>
		''' Writes the contents through SharedUtils.WriteTextFile, with an optional byte-order mark.
		''' In deferred mode it only checks whether the target could be saved.
		''' </summary>
		Private Sub WriteFileText(ByVal targetFile As String, ByVal contents As String, Optional ByVal addBom As Boolean = False)
			If DeferWrites Then
				If Not MigrationHelpers.CheckIfSaveSuccess(targetFile, False, False, "saved") Then
					PendingFiles.Add(targetFile)
				End If
			Else
				SharedUtils.WriteTextFile(targetFile, contents, addBom, True)
			End If
		End Sub

		''' <summary>
		''' Renames each page's .controls file and its .aspx or .ascx code-behind by appending
		''' ".Backup2005". Each rename is done with ReplaceFile, so the original name no longer
		''' exists afterwards.
		''' </summary>
		Private Sub BackupLegacyPages(ByVal pages() As FileInfo)
			Dim fileExt As String = "vb"
			Dim languageIDE As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
			If languageIDE = CodeLanguage.CSharp Then
				fileExt = "cs"
			End If

			Dim page As FileInfo
			For Each page In pages
				' For a page "Orders.aspx", pageName is "Orders". The controls file is
				' "Orders.controls.vb" in VB, and it becomes "Orders.controls.vb.Backup2005".
				Dim pageName As String = Path.GetFileNameWithoutExtension(page.Name)

				Dim controlsFileName As String = pageName & ".controls." & fileExt
				Dim controlsFile As String = page.DirectoryName & "\" & controlsFileName
				Dim controlsBackupFile As String = page.DirectoryName & "\" & controlsFileName & ".Backup2005"
				If File.Exists(controlsFile) Then
					ReplaceFile(controlsFile, controlsBackupFile)
					' Only the bare file name is passed to LogDelete here, while the code-behind
					' renames below log the full paths.
					LogDelete(controlsFileName)
				End If

				' The code-behind names go through NameFormatter.ToIdentifier, but the controls
				' file name above uses pageName exactly as it is.
				Dim aspxCodeFileName As String = NameFormatter.ToIdentifier(pageName) & ".aspx." & fileExt
				Dim aspxCodeFile As String = page.DirectoryName & "\" & aspxCodeFileName
				Dim aspxCodeBackupFile As String = page.DirectoryName & "\" & aspxCodeFileName & ".Backup2005"
				If File.Exists(aspxCodeFile) Then
					ReplaceFile(aspxCodeFile, aspxCodeBackupFile)
					LogRename(aspxCodeFile, aspxCodeBackupFile)
				End If

				Dim ascxCodeFileName As String = NameFormatter.ToIdentifier(pageName) & ".ascx." & fileExt
				Dim ascxCodeFile As String = page.DirectoryName & "\" & ascxCodeFileName
				Dim ascxCodeBackupFile As String = page.DirectoryName & "\" & ascxCodeFileName & ".Backup2005"
				If File.Exists(ascxCodeFile) Then
					ReplaceFile(ascxCodeFile, ascxCodeBackupFile)
					LogRename(ascxCodeFile, ascxCodeBackupFile)
				End If
			Next
		End Sub

		''' <summary>
		''' Rewrites the enter-key capture tags in each .aspx so that colons in the control IDs
		''' become "$". A file is written and logged only when EscapeControlIdColons reports a
		''' change for the begin tag or the end tag.
		''' </summary>
		Private Sub FixEnterKeyCaptureTags(ByVal aspxs() As FileInfo)
			Dim aspF As FileInfo
			For Each aspF In aspxs
				Dim controlsPath As String = aspF.DirectoryName & "\" & Path.GetFileNameWithoutExtension(aspF.FullName) & ".xml"

				Dim isNotPage As Boolean = False
				If File.Exists(controlsPath) Then
					Dim xmlData As String
					xmlData = DesignerUtilities.ToDisplayPath(controlsPath)

					' isNotPage is True only when the companion .xml exists and its first <Type>
					' is not "Page". Without an .xml the file counts as a page.
					isNotPage = Not IsPageType("Page", xmlData)
				End If


				Dim fileText As String
				' The page text is taken from DesignerUtilities.ToDisplayPath and copied into a
				' StringBuilder. Both calls search the original text but make their edits in the
				' same builder, so the second call sees the first call's edits.
				fileText = DesignerUtilities.ToDisplayPath(aspF.FullName)
				Dim ft As StringBuilder = New StringBuilder(fileText)

				Dim r1 As Boolean
				Dim ReplaceAspxCode As Boolean = False

				' The Boolean is passed as the string "True" or "False", and EscapeControlIdColons
				' turns it back with CBool.
				r1 = EscapeControlIdColons(fileText, ft, "<%= SystemUtils.GenerateEnterKeyCaptureBeginTag(FindControl(""", "%>", CStr(isNotPage))
				If r1 Then
					ReplaceAspxCode = True
				End If

				Dim r2 As Boolean
				r2 = EscapeControlIdColons(fileText, ft, "<%= SystemUtils.GenerateEnterKeyCaptureEndTag(FindControl(""", "%>", CStr(isNotPage))
				If r2 Then
					ReplaceAspxCode = True
				End If

				If ReplaceAspxCode Then
					WriteFileText(aspF.FullName, ft.ToString, False)

					LogFileChanged(aspF.FullName)
				End If
			Next
		End Sub

		''' <summary>
		''' For each beginText…endText span in fileText, this replaces the colons from the first
		''' colon up to endText with "$", working in ft. It returns True if any span changed or a
		''' "_" was appended to beginText.
		''' </summary>
		Private Function EscapeControlIdColons(ByVal fileText As String, ByVal ft As StringBuilder, ByVal beginText As String, ByVal endText As String, ByVal doubleTagInFile As String) As Boolean
			Dim colonIndex As Integer
			Dim rtn As Boolean
			Dim beginCurrIndex As Integer, endCurrIndex As Integer
			rtn = False

			beginCurrIndex = fileText.IndexOf(beginText, StringComparison.InvariantCulture)
			Do While beginCurrIndex <> -1
				endCurrIndex = fileText.IndexOf(endText, beginCurrIndex, StringComparison.InvariantCulture)
				If endCurrIndex = -1 Then
					Exit Do
				End If

				' The colon is searched for from the tag start to the end of the whole text, so
				' the loop stops only when no colon is left anywhere after the tag.
				colonIndex = fileText.IndexOf(":", beginCurrIndex, StringComparison.InvariantCulture)
				If colonIndex = -1 Then
					Exit Do
				End If

				' A colon after endText belongs to later text, so this tag is skipped. For
				' FindControl("Panel:Button1")) %>, s is ":Button1"")) " and r is "$Button1"")) ".
				If endCurrIndex > colonIndex Then
					Dim s As String
					Dim r As String
					s = fileText.Substring(colonIndex, endCurrIndex - colonIndex)
					r = s.Replace(":", "$")
					' StringBuilder.Replace changes every occurrence of s in ft, not just the one
					' at this position.
					ft.Replace(s, r)
					rtn = True 'we DO want to replace this page
				End If

				' The next search starts at this tag's end marker, so overlapping tags are not
				' found twice.
				beginCurrIndex = fileText.IndexOf(beginText, endCurrIndex, StringComparison.InvariantCulture)
			Loop

			' When the flag is set, every remaining beginText gets a "_" appended, so the ID
			' inside starts with "_", as in FindControl("_Panel$Button1").
			If CBool(doubleTagInFile) AndAlso ft.ToString.IndexOf(beginText, StringComparison.InvariantCulture) >= 0 Then
				ft.Replace(beginText, beginText & "_")
				rtn = True
			End If

			' "$Button" becomes "$_Button", so "Panel$Button1" ends as "Panel$_Button1". This
			' change alone does not make the method return True.
			If ft.ToString.IndexOf("$Button", StringComparison.InvariantCulture) >= 0 Then
				ft.Replace("$Button", "$_Button")
			End If
			Return rtn
		End Function

		''' <summary>
		''' Each Log* helper logs only outside deferred mode. In deferred mode the details are not
		''' logged at all.
		''' </summary>
		Private Sub LogMove(ByVal sourceFile As String, ByVal targetFile As String)
			If Not DeferWrites Then
				LogMessage("Moved " & sourceFile & " to " & targetFile)
			End If
		End Sub

		Private Sub LogCopy(ByVal sourceFile As String, ByVal targetFile As String)
			If Not DeferWrites Then
				LogMessage("Copied " & sourceFile & " to " & targetFile)
			End If
		End Sub

		Private Sub LogMoveAndRename(ByVal sourceFile As String, ByVal targetFile As String)
			If Not DeferWrites Then
				LogMessage("Moved and renamed " & sourceFile & " to " & targetFile)
			End If
		End Sub

		Private Sub LogRename(ByVal sourceFile As String, ByVal targetFile As String)
			If Not DeferWrites Then
				LogMessage("Renamed " & sourceFile & " to " & targetFile)
			End If
		End Sub

		Private Sub LogDelete(ByVal sourceFile As String)
			If Not DeferWrites Then
				LogMessage("Deleted " & sourceFile)
			End If
		End Sub

		Private Sub LogFileChanged(ByVal sourceFile As String)
			If Not DeferWrites Then
				LogMessage("Changed the file " & sourceFile)
			End If
		End Sub

		Private Sub LogCreate(ByVal file As String)
			If Not DeferWrites Then
				LogMessage("Created " & file)
			End If
		End Sub

		''' <summary>
		''' In a dry run every text is replaced by one fixed message, so callers that pass details
		''' still only show progress. Otherwise the text is also kept in the migration notes.
		''' </summary>
		Private Sub LogMessage(ByVal s As String)
			If DeferWrites Then
				s = "Preparing for migration: verifying files permission to be overwritten"
			Else
				MigrationNotes.AppendLine(s)
			End If
			' When the ContextValue delegate is set, status goes to it as a
			' StatusMessageEventArgs; otherwise it is posted to MessageHub at Information level.
			If ContextValue IsNot Nothing Then
				ContextValue.Invoke(Nothing, New StatusMessageEventArgs(s, MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Normal))
			Else
				MessageHub.PostMessage(MessageHub.MessageLevel.Information, s, MessageHub.MessagePriority.Normal, False)
			End If
		End Sub

#End Region

		''' <summary>
		''' Gathers every migration-relevant file under ProjectPath into changedFiles.
		''' </summary>
		Private Sub CollectMigrationFiles(ByVal changedFiles As ArrayList)
			CollectFilesRecursive(ProjectPath, changedFiles)
		End Sub

		''' <summary>
		''' Walks the folder tree depth first and adds full paths that match the filter. Matching is
		''' case-sensitive, so ".ASPX" is not matched.
		''' </summary>
		Friend Shared Sub CollectFilesRecursive(ByVal folder As String, ByVal changedFiles As ArrayList)
			Dim fileName As String
			Dim files As String() = Directory.GetFiles(folder)
			For Each fileName In files
				' An .xml file counts only if an .html with the same name exists. The "proj"
				' suffix matches both .vbproj and .csproj. Files whose name contains
				' "HyperLink.safe" past the first character are included whatever their extension.
				If (fileName.EndsWith(".xml", StringComparison.InvariantCulture) AndAlso File.Exists(fileName.Replace(".xml", ".html"))) _
					Or fileName.EndsWith(".html", StringComparison.InvariantCulture) _
					Or fileName.EndsWith("proj", StringComparison.InvariantCulture) _
					Or fileName.EndsWith(".aspx", StringComparison.InvariantCulture) _
					Or fileName.EndsWith(".ascx", StringComparison.InvariantCulture) _
					Or fileName.EndsWith(".vb", StringComparison.InvariantCulture) _
					Or fileName.EndsWith(".cs", StringComparison.InvariantCulture) _
					Or fileName.EndsWith(".config", StringComparison.InvariantCulture) _
					Or fileName.IndexOf("HyperLink.safe", StringComparison.InvariantCulture) > 0 Then
					changedFiles.Add(fileName)
				End If
			Next fileName
			Dim d As String
			Dim dirs As String() = Directory.GetDirectories(folder)
			For Each d In dirs
				CollectFilesRecursive(d, changedFiles)
			Next d
		End Sub

		Private Sub CollectHtmlNames(ByRef changedFiles As ArrayList)
			CollectHtmlNamesRecursive(ProjectPath, changedFiles)
		End Sub

		''' <summary>
		''' Adds only the file names of .html files found in the tree, so the same name from
		''' different folders appears more than once.
		''' </summary>
		Private Sub CollectHtmlNamesRecursive(ByVal folder As String, ByRef changedFiles As ArrayList)
			Dim fileName As String
			Dim files As String() = Directory.GetFiles(folder)
			For Each fileName In files
				If fileName.EndsWith(".html", StringComparison.InvariantCulture) Then
					' Takes the part after the last backslash, for example "C:\p\a\Orders.html"
					' gives "Orders.html".
					changedFiles.Add(fileName.Substring(fileName.LastIndexOf("\", StringComparison.InvariantCulture) + 1))
				End If
			Next fileName
			Dim d As String
			Dim dirs As String() = Directory.GetDirectories(folder)
			For Each d In dirs
				CollectHtmlNamesRecursive(d, changedFiles)
			Next d
		End Sub

		Private Sub CollectXmlFiles(ByRef changedFiles As ArrayList)
			CollectXmlFilesRecursive(ProjectPath, changedFiles)
		End Sub

		''' <summary>
		''' Adds the full path of every .xml file under the folder, searching subfolders
		''' recursively.
		''' </summary>
		Private Sub CollectXmlFilesRecursive(ByVal folder As String, ByRef changedFiles As ArrayList)
			Dim fileName As String
			Dim files As String() = Directory.GetFiles(folder)
			For Each fileName In files
				If fileName.EndsWith(".xml", StringComparison.InvariantCulture) Then
					changedFiles.Add(fileName)
				End If
			Next fileName
			Dim d As String
			Dim dirs As String() = Directory.GetDirectories(folder)
			For Each d In dirs
				CollectXmlFilesRecursive(d, changedFiles)
			Next d
		End Sub

		''' <summary>
		''' Returns the name unchanged when it is not already in files. Otherwise it puts a number
		''' before the dots, starting at 1, until the result is not in the list.
		''' </summary>
		Private Function MakeUniqueName(ByVal file As String, ByVal files As ArrayList) As String
			Dim currentRun As Integer = 1
			If files.IndexOf(file) < 0 Then
				Return file
			End If
			' For "Orders.html" with "Orders.html" and "Orders1.html" in the list, 1 is taken, so
			' the result is "Orders2.html". Every dot gets the number, so "a.b.html" becomes
			' "a1.b1.html".
			Do While files.IndexOf(file.Replace(".", currentRun.ToString & ".")) >= 0
				currentRun += 1
			Loop
			Return file.Replace(".", currentRun.ToString & ".")
		End Function

		''' <summary>
		''' Clears the read-only flag on every file in the tree. In deferred mode it does nothing,
		''' and it does not descend into subfolders.
		''' </summary>
		Private Sub ClearReadOnlyRecursive(ByVal folder As String)
			Dim fileName As String
			Dim files As String() = Directory.GetFiles(folder)
			For Each fileName In files
				If Not DeferWrites Then
					FileUtils.SetFileReadOnly(fileName, False)
				End If
			Next fileName
			Dim d As String
			Dim dirs As String() = Directory.GetDirectories(folder)
			For Each d In dirs
				If Not DeferWrites Then
					ClearReadOnlyRecursive(d)
				End If
			Next d
		End Sub

		' If the passed file code contents has the codefile page control of given type
		Private Function IsPageType(ByVal typeName As String, ByVal doc As String) As Boolean
			Dim pageTypeIndex As Integer
			Dim typeIndex As Integer
			' Only the first <Type> element counts. The method returns True only when that element
			' is exactly <Type>typeName</Type>. For example,
			' "<Type>Control</Type>…<Type>Page</Type>" gives False for "Page".
			pageTypeIndex = doc.IndexOf("<Type>", StringComparison.InvariantCulture)

			' pageTypeIndex not found return
			If pageTypeIndex < 0 Then
				Return False
			End If

			' type definition order is wrong, not valid, return
			typeIndex = doc.IndexOf("<Type>" & typeName & "</Type>", StringComparison.InvariantCulture)
			If typeIndex <> pageTypeIndex Then
				Return False
			End If

			Return True
		End Function

		' Gets 5 different variations of file names
		Private Function ResolveCompanionXml(ByVal filename As String, ByRef xmlFilePath As String, ByRef htmlFilePath As String, ByRef ascxFilePath As String, ByRef ascxGenFilePath As String, ByRef ascxSafeFilePath As String) As String
			' Stays Nothing unless the companion files exist. When they do, it holds the
			' DesignerUtilities.ToDisplayPath result for the .xml path. Files whose extension is
			' not recognised leave every ByRef path unchanged.
			Dim result As String = Nothing

			Dim fileExt As String = ".vb"
			Dim languageIDE As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
			If languageIDE = CodeLanguage.CSharp Then
				fileExt = ".cs"
			End If

			' The extension check is case-sensitive. "C:\p\Orders.html" gives "C:\p\Orders.xml",
			' "C:\p\Orders.ascx", "C:\p\Orders.gen.ascx.vb" and "C:\p\Orders.safe.ascx.vb" in VB.
			' String.Replace changes every match, not only the extension.
			If System.IO.Path.GetExtension(filename) = ".xml" Then
				xmlFilePath = filename
				htmlFilePath = filename.Replace(".xml", ".html")
				ascxFilePath = filename.Replace(".xml", ".ascx")
				ascxGenFilePath = filename.Replace(".xml", ".gen.ascx" & fileExt)
				ascxSafeFilePath = filename.Replace(".xml", ".safe.ascx" & fileExt)
				If File.Exists(htmlFilePath) Then
					result = DesignerUtilities.ToDisplayPath(xmlFilePath)
				End If
			ElseIf System.IO.Path.GetExtension(filename) = ".html" Then
				htmlFilePath = filename
				xmlFilePath = filename.Replace(".html", ".xml")
				ascxFilePath = filename.Replace(".html", ".ascx")
				ascxGenFilePath = filename.Replace(".html", ".gen.ascx" & fileExt)
				ascxSafeFilePath = filename.Replace(".html", ".safe.ascx" & fileExt)
				If File.Exists(xmlFilePath) Then
					result = DesignerUtilities.ToDisplayPath(xmlFilePath)
				End If
			ElseIf System.IO.Path.GetExtension(filename) = ".ascx" Then
				ascxFilePath = filename
				xmlFilePath = filename.Replace(".ascx", ".xml")
				htmlFilePath = filename.Replace(".ascx", ".html")
				ascxGenFilePath = filename.Replace(".ascx", ".gen.ascx" & fileExt)
				ascxSafeFilePath = filename.Replace(".ascx", ".safe.ascx" & fileExt)
				' An .ascx file needs both the .xml and the .html to exist before a result is
				' returned, whereas an .xml or .html file needs only its counterpart.
				If File.Exists(xmlFilePath) AndAlso File.Exists(htmlFilePath) Then
					result = DesignerUtilities.ToDisplayPath(xmlFilePath)
				End If
			Else
				' The .gen and .safe forms are recognised with either a .vb or a .cs ending. The
				' sibling paths they produce always use the IDE language's extension.
				If filename.EndsWith(".gen.ascx.vb", StringComparison.InvariantCulture) OrElse filename.EndsWith(".gen.ascx.cs", StringComparison.InvariantCulture) Then
					ascxGenFilePath = filename
					xmlFilePath = filename.Replace(".gen.ascx.vb", ".xml").Replace(".gen.ascx.cs", ".xml")
					htmlFilePath = filename.Replace(".gen.ascx.vb", ".html").Replace(".gen.ascx.cs", ".html")
					ascxFilePath = filename.Replace(".gen.ascx.vb", ".ascx").Replace(".gen.ascx.cs", ".ascx")
					ascxSafeFilePath = filename.Replace(".gen.ascx.vb", ".safe.ascx" & fileExt).Replace(".gen.ascx.cs", ".safe.ascx" & fileExt)
					If File.Exists(xmlFilePath) AndAlso File.Exists(htmlFilePath) Then
						result = DesignerUtilities.ToDisplayPath(xmlFilePath)
					End If
				ElseIf filename.EndsWith(".safe.ascx.vb", StringComparison.InvariantCulture) OrElse filename.EndsWith(".safe.ascx.cs", StringComparison.InvariantCulture) Then
					ascxSafeFilePath = filename
					xmlFilePath = filename.Replace(".safe.ascx.vb", ".xml").Replace(".safe.ascx.cs", ".xml")
					htmlFilePath = filename.Replace(".safe.ascx.vb", ".html").Replace(".safe.ascx.cs", ".html")
					ascxFilePath = filename.Replace(".safe.ascx.vb", ".ascx").Replace(".safe.ascx.cs", ".ascx")
					ascxGenFilePath = filename.Replace(".safe.ascx.vb", ".gen.ascx" & fileExt).Replace(".safe.ascx.cs", ".gen.ascx" & fileExt)
					If File.Exists(xmlFilePath) AndAlso File.Exists(htmlFilePath) Then
						result = DesignerUtilities.ToDisplayPath(xmlFilePath)
					End If
				End If
			End If
			Return result
		End Function

		' rename extension for ascx, html and xml
		Private Sub BackupAndReplaceFile(ByVal backupFile As String, ByVal newFile As String)
			' In deferred mode the ".back" name is the one checked, but the plain newFile path is
			' the one added to PendingFiles.
			If DeferWrites Then
				If Not MigrationHelpers.CheckIfSaveSuccess(newFile & ".back", False, False, "saved") Then
					PendingFiles.Add(newFile)
				End If
				If Not MigrationHelpers.CheckIfSaveSuccess(backupFile, False, False, "saved") Then
					PendingFiles.Add(backupFile)
				End If
			Else
				' When newFile already exists, it is kept and the copy goes to newFile & ".back"
				' instead. Any earlier .back is deleted first, and backupFile is deleted after the
				' copy.
				If File.Exists(newFile) Then
					newFile = newFile & ".back"
				End If
				If File.Exists(newFile) Then
					DeleteFileIfExists(newFile)
				End If
				CopyFileForce(backupFile, newFile)
				DeleteFileIfExists(backupFile)
			End If
		End Sub

#Region "Data Access Code Migration"

		''' <summary>
		''' Builds a GEN-prefixed XPath from the upper-cased entity name, for example "field" gives
		''' "GEN:FIELD". includeSelf True uses ".//" and matches descendants at any depth; False
		''' uses "./" and matches direct children only. nsmgr must define the GEN prefix.
		''' </summary>
		Private Function SelectGenNodes(ByVal nav As XmlElement, ByVal entityName As String, ByVal nsmgr As XmlNamespaceManager, ByVal includeSelf As Boolean) As XmlNodeList
			Dim xpath As String
			If includeSelf Then
				xpath = ".//GEN:" & entityName.ToUpper(CultureInfo.InvariantCulture)
			Else
				xpath = "./GEN:" & entityName.ToUpper(CultureInfo.InvariantCulture)
			End If
			Return nav.SelectNodes(xpath, nsmgr)
		End Function

		Private Function SelectGenElement(ByVal contextNode As XmlNode, ByVal entityName As String, ByVal entityKey As String, ByVal nsmgr As XmlNamespaceManager) As XmlElement
			Dim xpath As String = ".//GEN:" & entityName.ToUpper(CultureInfo.InvariantCulture)
			If entityKey IsNot Nothing AndAlso entityKey.Trim <> "" Then
				xpath &= "[@GEN:NAME='" & entityKey & "']"
			End If
			Return CType(contextNode.SelectSingleNode(xpath, nsmgr), XmlElement)
		End Function

#End Region

	End Class

End Namespace
