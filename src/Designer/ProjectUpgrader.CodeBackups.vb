' Upgrades a designer project's files. XPath helpers read GEN-prefixed elements, and a
' caller-supplied XmlNamespaceManager must map the GEN prefix. Other routines copy template
' resource and shared files into ProjectPath, then gather code and .back backup files and work out
' the file each backup maps back to. RewriteLegacySource renames older identifiers in code text.
' The language and framework read from AppInfoSettings.Current choose the file extensions and
' folders used throughout, so every routine depends on those settings being loaded first.
Option Explicit On

#Region "Imports statements"

Imports System.Globalization
Imports System.IO
Imports System.Management
Imports System.Text.RegularExpressions
Imports System.Xml
Imports BaseClasses.Utils
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.DesignerUI

#End Region 'Imports statements

Namespace Designer
	Partial Friend Class ProjectUpgrader
#Region "Instance data - Regular expressions"

#End Region

		Private Function SelectGenElement2(ByVal parent As XmlNode, ByVal tagName As String, ByVal name As String, ByVal nsManager As XmlNamespaceManager) As XmlElement
			Dim xpath As String = "./GEN:" & tagName.ToUpper(CultureInfo.InvariantCulture)
			If name IsNot Nothing AndAlso name.Trim() <> "" Then
				xpath = xpath & "[@GEN:NAME='" & name & "']"
			End If
			Return CType(parent.SelectSingleNode(xpath, nsManager), XmlElement)
		End Function

		''' <summary>
		''' The leading "//" makes the query run over the whole document that owns parent, not just
		''' below parent, so every GEN element in that document comes back in document order.
		''' </summary>
		Private Function SelectRootGenElements(ByVal parent As XmlNode, ByVal nsManager As XmlNamespaceManager) As XmlElement()
			Dim node As XmlNode
			Dim nodes As New ArrayList(100)
			Dim xpath As String = "//GEN:*"
			For Each node In parent.SelectNodes(xpath, nsManager)
				nodes.Add(node)
			Next
			Return CType(nodes.ToArray(GetType(XmlElement)), XmlElement())
		End Function

		''' <summary>
		''' Unlike SelectRootGenElements, this relative "GEN:*" path matches only the direct GEN
		''' children of parent; an empty array comes back when there are none.
		''' </summary>
		Private Function SelectGenElements(ByVal parent As XmlNode, ByVal nsManager As XmlNamespaceManager) As XmlElement()
			Dim node As XmlNode
			Dim nodes As New ArrayList(100)
			Dim xpath As String = "GEN:*"
			For Each node In parent.SelectNodes(xpath, nsManager)
				nodes.Add(node)
			Next
			Return CType(nodes.ToArray(GetType(XmlElement)), XmlElement())
		End Function

		''' <summary>
		''' Walks every GEN descendant of element and gathers its GEN:NAME values, upper-cased
		''' invariantly. The Hashtable is used only as a set, so "city" and "City" become one key
		''' "CITY" with an empty value. The finished set is then passed with definition to
		''' CompositorHelper.KeepOnlyCompositors.
		''' </summary>
		Friend Shared Sub CollectGenNames(ByVal element As XmlElement, ByVal definition As ComponentDefinition, ByVal nsManager As XmlNamespaceManager)
			Dim nodes As XmlNodeList
			Dim xpath As String = ".//GEN:*"
			nodes = element.SelectNodes(xpath, nsManager)
			Dim child As XmlElement
			Dim names As New Hashtable(100)
			Dim name As String
			For Each child In nodes
				If child.HasAttribute("GEN:NAME") Then
					name = StringUtils.InvariantUCase(child.GetAttribute("GEN:NAME"))
					If Not names.Contains(name) Then
						names.Add(name, "")
					End If
				End If
			Next
			Global.GalvaVik.CompositorHelper.KeepOnlyCompositors(names, definition)
		End Sub

		''' <summary>
		''' Returns True on the first FieldValue whose GEN:NAME is a compositor in definition with a
		''' FieldDisplayStyle of CheckBox, DropDownList, FileUpload or ListBox. Fields without a
		''' name, or with a missing compositor or attribute, are skipped, and False is returned when
		''' none qualify.
		''' </summary>
		Private Function HasListFieldStyle(ByVal element As XmlElement, ByVal definition As ComponentDefinition, ByVal nsManager As XmlNamespaceManager) As Boolean
			Dim field As XmlElement
			For Each field In Me.SelectGenNodes(element, "FieldValue", nsManager, True)
				If field.HasAttribute("GEN:NAME") Then
					Dim fieldName As String = field.GetAttribute("GEN:NAME")
					If definition.IsCompositorExisting(fieldName) AndAlso definition.IsCompositorAttributeExisting(fieldName, "FieldDisplayStyle") Then
						Dim displayStyle As String = definition.GetCompositorAttribute(fieldName, "FieldDisplayStyle")
						Select Case displayStyle
							Case "CheckBox", "DropDownList", "FileUpload", "ListBox"
								Return True
						End Select
					End If
				End If
			Next
			Return False
		End Function

		''' <summary>
		''' HasChanges acts as a run-once flag: it is set before any copying, so a second call does
		''' nothing until something resets it to False.
		''' </summary>
		Private Sub ProcessResourceFiles()
			If Not HasChanges Then
				HasChanges = True
				Dim appName As String = DesignerContext.GetApplicationShortName()
				Dim resourceFolder As String
				Dim framework As DesignerSettings.WhichFrameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()
				resourceFolder = ""
				' Net35 and Net20 projects keep the application's resource files in
				' App_GlobalResources, and all other frameworks keep them in bin.
				If framework = DesignerSettings.WhichFrameworkVersion.Net35 OrElse framework = DesignerSettings.WhichFrameworkVersion.Net20 Then
					resourceFolder = "\App_GlobalResources"
				Else
					resourceFolder = "\bin"
				End If
				Dim baseFiles As FileInfo()
				Dim folder As New DirectoryInfo(ProjectPath & resourceFolder)
				Dim item As GalvaVik.Designer.X.DesignerItem
				Dim resourceFile As FileInfo
				Dim appFiles As FileInfo() = FileUtils.FindFiles(folder, appName & ".*.resx", False)
				Dim templateName, templateFolder, baseTemplateName, baseTemplateFolder, templatePath, baseTemplatePath As String
				' Each culture-specific file named like the application (appName.*.resx) is
				' overwritten with its template, and the same template also overwrites the neutral
				' appName.resx in that folder, so the neutral file ends up as a copy of the last
				' template processed.
				For Each resourceFile In appFiles
					templateFolder = "\ProjectTemplates\Resources"
					templateName = "ProjectTemplate"
					item = New GalvaVik.Designer.X.DesignerItem(resourceFile.FullName, True)
					templatePath = GalvaVik.Designer.X.ResourceHelper.GetTemplateResourcePath(item, templateName, templateFolder)
					Me.CopyFileForce(templatePath, resourceFile.FullName, True)
					Me.LogCopy(templatePath, resourceFile.FullName)
					Me.CopyFileForce(templatePath, resourceFile.DirectoryName & "\" & appName & ".resx", True)
				Next
				' BaseClasses resources are always looked for in bin, whatever the framework, and
				' are refreshed the same way, with BaseClasses.resx overwritten by the last
				' template copied.
				folder = New DirectoryInfo(ProjectPath & "\bin")
				baseFiles = FileUtils.FindFiles(folder, "BaseClasses.*.resx", False)
				For Each resourceFile In baseFiles
					baseTemplateFolder = "\BaseClasses\Bin"
					baseTemplateName = "BaseClasses"
					item = New GalvaVik.Designer.X.DesignerItem(resourceFile.FullName, True)
					baseTemplatePath = GalvaVik.Designer.X.ResourceHelper.GetTemplateResourcePath(item, baseTemplateName, baseTemplateFolder)
					Me.CopyFileForce(baseTemplatePath, resourceFile.FullName, True)
					Me.LogCopy(baseTemplatePath, resourceFile.FullName)
					Me.CopyFileForce(baseTemplatePath, resourceFile.DirectoryName & "\BaseClasses.resx", True)
				Next
			End If
		End Sub

		''' <summary>
		''' Copies the DateSelector page and XML from the project template folder into Shared. It
		''' refreshes FvDsHyperlink from the code folder when that file exists, and removes leftover
		''' safe-page backups and the SignOut page for the current code extension.
		''' </summary>
		Private Sub ProcessSharedTemplates()
			Dim language As CodeLanguage
			Dim extension, codeExtension, xmlTarget, xmlSource, htmlTarget, htmlSource, dateSelectorBack, listSelectorBack, hyperlinkSource As String
			Dim sharedFolder As String = ProjectPath & "\Shared\"
			extension = DesignerUtilities.GetCodeLanguageExtension(DesignerContext.GetCodeLanguage())
			htmlSource = DesignerUtilities.GetProjectTemplateFolderName() & "\Shared\DateSelector.html"
			htmlTarget = sharedFolder & "DateSelector.html"
			Me.CopyFileIfExists(htmlSource, htmlTarget)
			xmlSource = DesignerUtilities.GetProjectTemplateFolderName() & "\Shared\DateSelector.xml"
			xmlTarget = sharedFolder & "DateSelector.xml"
			Me.CopyFileIfExists(xmlSource, xmlTarget)
			Me.LogCopy(xmlSource, xmlTarget)
			' The hyperlink file's extension comes from the stored language setting and is "vb"
			' only for VB; any other setting, including JScript, falls back to "cs".
			codeExtension = "cs"
			language = AppInfoSettings.Current.GetCodeLanguageFromString()
			If language = CodeLanguage.VB Then
				codeExtension = "vb"
			End If
			Dim codeFolder As String = DesignerContext.GetProjectFileName()
			' For framework-two or FrameworkInfo projects the source code sits under App_Code, so
			' the hyperlink is read from there. After copying, ReplaceTemplateTokens runs on the
			' copy in Shared, not on the source.
			If DesignerContext.IsFrameworkVersionTwo() OrElse DesignerContext.FrameworkInfo() Then
				codeFolder &= "\App_Code"
			End If
			hyperlinkSource = codeFolder & "\Shared\FvDsHyperlink." & codeExtension
			Dim signOutFile As String
			If File.Exists(hyperlinkSource) Then
				Dim hyperlinkTarget As String = ProjectPath & "\Shared\FvDsHyperlink." & codeExtension
				Me.CopyFileForce(hyperlinkSource, hyperlinkTarget, True)
				Me.ReplaceTemplateTokens(hyperlinkTarget)
				Me.LogCopy(hyperlinkSource, hyperlinkTarget)
			End If
			' Each File.Exists check guards a delete of a name built from the page-code extension.
			' A missing file is simply skipped.
			listSelectorBack = sharedFolder & "LargeListSelector.safe.aspx." & extension & ".back"
			If File.Exists(listSelectorBack) Then
				Me.DeleteFileIfExists(listSelectorBack, True)
			End If
			dateSelectorBack = sharedFolder & "DateSelector.safe.aspx." & extension & ".back"
			If File.Exists(dateSelectorBack) Then
				Me.DeleteFileIfExists(dateSelectorBack, True)
			End If
			signOutFile = sharedFolder & "SignOut.aspx." & extension
			If File.Exists(signOutFile) Then
				Me.DeleteFileIfExists(signOutFile, True)
			End If
		End Sub

		''' <summary>
		''' Compares the code language by its numeric value. 2 returns the path of the application's
		''' .vbproj and 0 the path of its .csproj, and any other value returns Nothing.
		''' </summary>
		Private Function GetProjectFilePath() As String
			Dim languageValue As String = CStr(DesignerContext.GetCodeLanguage())
			If CDbl(languageValue) = 2 Then
				Return SharedUtils.GetApplicationPath("", DesignerContext.GetApplicationShortName() & ".vbproj")
			End If
			If CDbl(languageValue) = 0 Then
				Return SharedUtils.GetApplicationPath("", DesignerContext.GetApplicationShortName() & ".csproj")
			End If
			Return Nothing
		End Function

		''' <summary>
		''' Only names ending in "RecordControl" (checked case-insensitively) are candidates. For
		''' example, "OrdersRecordControl" looks up record "Orders", and if the document has it the
		''' result is "OrdersRow". Otherwise, and for every other name, the input comes back
		''' unchanged.
		''' </summary>
		Private Function ApplyRecordControlRename(ByVal controlName As String, ByVal document As CodeDocument) As String
			Dim recordName As String
			Dim result As String = ""
			If StringUtils.InvariantUCase(controlName).EndsWith("RECORDCONTROL", StringComparison.InvariantCulture) Then
				recordName = controlName.Replace("RecordControl", "")
				Dim info As CodeDocument.RecordControlInfo = document.FindRecordControl(recordName)
				If info IsNot Nothing Then
					result = controlName.Replace("RecordControl", "Row")
				Else
					result = controlName
				End If
			Else
				result = controlName
			End If
			Return result
		End Function

		''' <summary>
		''' True exactly when document.FindRecordControl returns an entry for recordName.
		''' </summary>
		Private Function RecordExists(ByVal recordName As String, ByVal document As CodeDocument) As Boolean
			Dim info As CodeDocument.RecordControlInfo = document.FindRecordControl(recordName)
			If info IsNot Nothing Then
				Return True
			End If
			Return False
		End Function

		''' <summary>
		''' Gives ".cs" for C# and ".vb" for VB. JScript and any other language fall through to
		''' Nothing, which callers that append it with &amp; treat as an empty string.
		''' </summary>
		Private Shared Function GetCodeFileExtension() As String
			Dim language As CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
			Dim extension As String = Nothing
			Select Case language
				Case CodeLanguage.CSharp
					Return ".cs"
				Case CodeLanguage.VB
					Return ".vb"
				Case CodeLanguage.JScript
			End Select
			Return extension
		End Function

		''' <summary>
		''' Removes VB comment lines, then VB and C# region markers and C# comment lines, each pass
		''' working line by line in Multiline mode. True means nothing else was left in source.
		''' </summary>
		Private Function IsCommentOnlySource(ByVal source As String) As Boolean
			source = Regex.Replace(source, "^\s*'.*$", "", RegexOptions.Multiline)
			source = Regex.Replace(source, "^\s*#Region.*$", "", RegexOptions.Multiline)
			source = Regex.Replace(source, "^\s*#End\s+Region.*$", "", RegexOptions.Multiline)
			' Because \s also matches line breaks, this pass collapses text that is all whitespace
			' into an empty string. So a file holding only comments, region lines and blank lines
			' ends with length 0.
			source = Regex.Replace(source, "^\s*$", "", RegexOptions.Multiline)
			source = Regex.Replace(source, "^\s*//.*$", "", RegexOptions.Multiline)
			source = Regex.Replace(source, "^\s*#region.*$", "", RegexOptions.Multiline)
			source = Regex.Replace(source, "^\s*#endregion.*$", "", RegexOptions.Multiline)
			source = Regex.Replace(source, "^\s*$", "", RegexOptions.Multiline)
			If source.Length = 0 Then
				Return True
			End If
			Return False
		End Function

		''' <summary>
		''' Maps a backup path to the file it would restore, keeping the same folder. The result is
		''' Nothing when a template backup's name fits none of the known suffixes. Whether the path
		''' counts as a template is decided by IsMatchingPattern on the whole path.
		''' </summary>
		Private Function GetBackupTargetPath(ByVal backupPath As String) As String
			Dim isTemplate As Boolean
			Dim extension As String
			Dim fileName As String = Nothing
			extension = GetCodeFileExtension()
			isTemplate = CBool(Me.IsMatchingPattern(backupPath))
			' Splits after the last "\" or "/". With no separator the index is -1 + 1 = 0, so
			' folder is empty and the whole path is treated as the file name.
			Dim separatorIndex As Integer = backupPath.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1
			Dim folder As String = backupPath.Substring(0, separatorIndex)
			fileName = backupPath.Substring(separatorIndex)
			' For template files, only the part before the first dot is looked at.
			' "OrdersSqlAccess.vb.back" becomes "OrdersSqlTable.vb", and "OrdersAccess.vb.back"
			' becomes "OrdersTable.vb". Names ending in Record, SqlTable, SqlView, Table or View
			' keep their name with the extension, and any other name gives Nothing.
			If isTemplate Then
				Dim baseName As String = fileName.Substring(0, fileName.IndexOf(".", StringComparison.InvariantCulture))
				fileName = baseName & extension
				If baseName.EndsWith("SqlAccess", StringComparison.InvariantCulture) Then
					fileName = baseName.Substring(0, baseName.LastIndexOf("SqlAccess", StringComparison.InvariantCulture)) & "SqlTable" & extension
				ElseIf Not baseName.EndsWith("SqlTable", StringComparison.InvariantCulture) AndAlso Not baseName.EndsWith("SqlView", StringComparison.InvariantCulture) Then
					If baseName.EndsWith("Access", StringComparison.InvariantCulture) Then
						fileName = baseName.Substring(0, baseName.LastIndexOf("Access", StringComparison.InvariantCulture)) & "Table" & extension
					ElseIf Not baseName.EndsWith("Table", StringComparison.InvariantCulture) AndAlso Not baseName.EndsWith("View", StringComparison.InvariantCulture) Then
						If baseName.EndsWith("Record", StringComparison.InvariantCulture) Then
							fileName = baseName & extension
						Else
							fileName = Nothing
						End If
					End If
				End If
			Else
				' For other files, "Edit.safe.aspx.vb.back" becomes "Edit.aspx.vb". Any other name
				' loses ".back", so "Default.aspx.vb.back" becomes "Default.aspx.vb".
				Dim lowerName As String = StringUtils.InvariantLCase(fileName)
				If lowerName.IndexOf(".safe", StringComparison.InvariantCulture) > -1 Then
					fileName = fileName.Substring(0, fileName.IndexOf(".", StringComparison.InvariantCulture)) & ".aspx" & extension
				Else
					fileName = fileName.Substring(0, lowerName.LastIndexOf(".back", StringComparison.InvariantCulture))
				End If
			End If
			' Nothing from the template branch is passed on unchanged, so callers must expect no
			' target path.
			If IsNothing(fileName) Then
				Return Nothing
			End If
			folder &= fileName
			Return folder
		End Function

		''' <summary>
		''' Gathers every file ending in the code extension plus ".back", searching the whole folder
		''' tree. A folder whose path ends in "DataAccess" (case-sensitive) is skipped along with
		''' all of its subfolders. Matches are appended to files in the order found.
		''' </summary>
		Friend Shared Sub CollectBackFiles(ByVal folder As String, ByVal files As ArrayList)
			If folder.EndsWith("DataAccess", StringComparison.InvariantCulture) Then
				Return
			End If
			Dim fileNames As String() = Directory.GetFiles(folder)
			Dim fileName, subFolder As String
			Dim subFolders As String()
			For Each fileName In fileNames
				' When GetCodeFileExtension returns Nothing, the suffix becomes just ".back", so
				' backups of any kind are collected.
				If fileName.EndsWith(GetCodeFileExtension() & ".back", StringComparison.InvariantCulture) Then
					files.Add(fileName)
				End If
			Next
			subFolders = Directory.GetDirectories(folder)
			For Each subFolder In subFolders
				CollectBackFiles(subFolder, files)
			Next
		End Sub

		''' <summary>
		''' Gathers code files (not .back files) that have no companion generated file. Folders
		''' ending in DataAccess, Data Access Layer or Business Layer are skipped
		''' case-insensitively, and so are their subfolders, because the recursion is inside the
		''' same If.
		''' </summary>
		Friend Shared Sub CollectBackFilesRecursive(ByVal folder As String, ByRef files As ArrayList)
			If Not folder.EndsWith("DataAccess", StringComparison.InvariantCultureIgnoreCase) Then
				If folder.EndsWith("Data Access Layer", StringComparison.InvariantCultureIgnoreCase) Then
					Return
				End If
				If folder.EndsWith("Business Layer", StringComparison.InvariantCultureIgnoreCase) Then
					Return
				End If
				Dim codeFiles As String()
				Dim extension As String = GetCodeFileExtension()
				codeFiles = Directory.GetFiles(folder, "*" & extension)
				Dim filePath, subFolder As String
				Dim subFolders As String()
				Dim htmlPath, originalPath, fileName, basePath, xmlPath, appCodeFreePath, htmlCandidate, htmlName As String
				For Each filePath In codeFiles
					xmlPath = Nothing
					htmlPath = Nothing
					basePath = Nothing
					' fileName keeps its original case for the prefix tests, while filePath is
					' lower-cased, so every derived companion path is in lower case.
					fileName = filePath.Substring(filePath.LastIndexOf("\", StringComparison.InvariantCulture) + 1)
					originalPath = filePath
					filePath = StringUtils.InvariantLCase(filePath)
					' Page and user-control code maps to an XML file beside it, for example
					' "c:\p\orders.aspx.vb" to "c:\p\orders.xml".
					If filePath.EndsWith(".aspx" & extension, StringComparison.InvariantCultureIgnoreCase) Then
						xmlPath = filePath.Replace(".aspx" & extension, ".xml")
					ElseIf filePath.EndsWith(".ascx" & extension, StringComparison.InvariantCultureIgnoreCase) Then
						xmlPath = filePath.Replace(".ascx" & extension, ".xml")
					ElseIf filePath.EndsWith(".controls" & extension, StringComparison.InvariantCultureIgnoreCase) Then
						' On framework-two or FrameworkInfo projects a ".controls" file gets an
						' XML companion only inside app_code, with that folder level removed.
						' Elsewhere xmlPath stays Nothing and the file goes to the name-list test
						' below instead.
						If DesignerContext.IsFrameworkVersionTwo() OrElse DesignerContext.FrameworkInfo() Then
							If filePath.IndexOf("\app_code\", StringComparison.InvariantCultureIgnoreCase) > -1 Then
								appCodeFreePath = filePath.Replace("\app_code\", "\")
								xmlPath = appCodeFreePath.Replace(".controls" & extension, ".xml")
							End If
						Else
							xmlPath = filePath.Replace(".controls" & extension, ".xml")
						End If
					ElseIf DesignerContext.IsFrameworkVersionTwo() OrElse DesignerContext.FrameworkInfo() Then
						If filePath.IndexOf("\app_code\", StringComparison.InvariantCultureIgnoreCase) > -1 Then
							If fileName.StartsWith("i", StringComparison.InvariantCultureIgnoreCase) Then
								htmlName = fileName.Substring(1)
								htmlName = htmlName.Replace(extension, ".html")
								htmlCandidate = filePath.Replace("\app_code\", "\")
								htmlCandidate = htmlCandidate.Replace(StringUtils.InvariantLCase(fileName), htmlName)
								htmlPath = htmlCandidate
							End If
						End If
					Else
						' On other frameworks, a "\base" folder or file prefix is dropped and the
						' extension turned into ".xml". For example, "c:\p\baseorders.vb" gives
						' "c:\p\orders.xml".
						basePath = filePath.Replace("\base", "\")
						basePath = basePath.Replace(extension, ".xml")
					End If
					' A file with an XML companion is collected only when that XML is missing and
					' the name does not start with one of four shared-page prefixes.
					If Not IsNothing(xmlPath) Then
						If Not File.Exists(xmlPath) AndAlso
						   Not fileName.StartsWith("exportfieldvalue", StringComparison.InvariantCultureIgnoreCase) AndAlso
						   Not fileName.StartsWith("largelistselector", StringComparison.InvariantCultureIgnoreCase) AndAlso
						   Not fileName.StartsWith("showcrystalreport", StringComparison.InvariantCultureIgnoreCase) AndAlso
						   Not fileName.StartsWith("signin_control", StringComparison.InvariantCultureIgnoreCase) Then
							files.Add(originalPath)
						End If
					ElseIf Not fileName.StartsWith("AccessParser", StringComparison.InvariantCultureIgnoreCase) Then
						If Not (fileName.StartsWith("assemblyinfo", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("baseapplicationmenucontrol", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("baseapplicationpage", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("baseapplicationrecordcontrol", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("baseapplicationtablecontrol", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("baseapplicationusercontrol", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("calendarextendarclass", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("crypto", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("csvparser", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.Equals("data" & extension, StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("ExcelParser", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("exportdata", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("exportfieldvalue", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("fvdshyperlink", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("fvllshyperlink", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("global.asax", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("importdataitems", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("largelistselector", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("menuxmlsitemapprovider", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("imenu", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("parser", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("signin_control", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("isignin_control", StringComparison.InvariantCultureIgnoreCase) OrElse
						        fileName.StartsWith("signinstate", StringComparison.InvariantCultureIgnoreCase) OrElse
						        (Not IsNothing(basePath) AndAlso File.Exists(basePath)) OrElse
						        (Not IsNothing(htmlPath) AndAlso File.Exists(htmlPath))) Then
							files.Add(originalPath)
						End If
					End If
				Next
				' Recursion happens only after the current folder's files are done, so files are
				' listed parent-first.
				subFolders = Directory.GetDirectories(folder)
				For Each subFolder In subFolders
					CollectBackFilesRecursive(subFolder, files)
				Next
			End If
		End Sub

		''' <summary>
		''' Adds every *.back file from the data-access folder: App_Code\Data Access Layer for Net35
		''' and Net20, otherwise DataAccess. For Net35 and Net20 it also adds those from
		''' App_Code\Business Layer. A folder that does not exist makes Directory.GetFiles throw,
		''' and that is not caught here.
		''' </summary>
		Friend Shared Sub CollectDataAccessBackups(ByVal projectFolder As String, ByVal files As ArrayList)
			Dim framework As DesignerSettings.WhichFrameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()
			Dim backFiles As String()
			Dim backFile As String
			Dim folder As String = ""
			If framework = DesignerSettings.WhichFrameworkVersion.Net35 OrElse framework = DesignerSettings.WhichFrameworkVersion.Net20 Then
				folder = projectFolder & "\App_Code\Data Access Layer"
			Else
				folder = projectFolder & "\DataAccess"
			End If
			backFiles = Directory.GetFiles(folder, "*.back")
			Dim businessFiles As String()
			For Each backFile In backFiles
				files.Add(backFile)
			Next
			If framework = DesignerSettings.WhichFrameworkVersion.Net35 OrElse framework = DesignerSettings.WhichFrameworkVersion.Net20 Then
				folder = projectFolder & "\App_Code\Business Layer"
				businessFiles = Directory.GetFiles(folder, "*.back")
				For Each backFile In businessFiles
					files.Add(backFile)
				Next
			End If
		End Sub

		''' <summary>
		''' Returns the Boolean from HtmlTagRegex.IsMatch boxed as Object, so callers convert it
		''' with CBool.
		''' </summary>
		Private Function IsMatchingPattern(ByVal text As String) As Object
			Return HtmlTagRegex.IsMatch(text)
		End Function

		''' <summary>
		''' The source with the matches of an older release's pattern replaced; a pattern that is
		''' not set leaves it as it is.
		''' </summary>
		Private Shared Function ReplaceLegacyName(ByVal pattern As Regex, ByVal source As String, ByVal replacement As String) As String
			If pattern Is Nothing Then
				Return source
			End If
			Return pattern.Replace(source, replacement)
		End Function

		''' <summary>
		''' Runs the replacements in a fixed order, each on the output of the one before. An unset
		''' pattern is skipped by ReplaceLegacyName. Then each key captured by ReplacementKeyPattern
		''' has its "Access" form renamed using the replacement table.
		''' </summary>
		Private Function RewriteLegacySource(ByVal source As String) As String
			source = ReplaceLegacyName(AspxControlRegex, source, "")
			source = ReplaceLegacyName(BaseClassesPattern, source, "BaseClasses")
			source = ReplaceLegacyName(ApplicationEventPattern, source, "ApplicationEvent")
			source = ReplaceLegacyName(FindControlPattern, source, "FindControlRecursively")
			source = ReplaceLegacyName(PostGetUiDataHandlerPattern, source, "Private Sub Rec_PostGetUIData(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PostGetUIData")
			source = ReplaceLegacyName(LinkTagRegex, source, "GetRecordList(")
			source = ReplaceLegacyName(EmptyStripPattern, source, "")
			source = ReplaceLegacyName(ButtonTagRegex, source, "Handles MyBase.PostCommitTransaction")
			source = ReplaceLegacyName(AuthorizeCallPattern, source, "Authorize(")
			source = ReplaceLegacyName(EnforceSslCallPattern, source, "EnforceSSL(")
			source = ReplaceLegacyName(ExportCallPattern, source, "Export(")
			source = ReplaceLegacyName(DeleteRecordControlCallPattern, source, "DeleteRecordControl(")
			source = ReplaceLegacyName(GetSelectedRecordControlCallPattern, source, "GetSelectedRecordControl(")
			source = ReplaceLegacyName(ComponentNameRegex, source, "ResetFilterControls(")
			source = ReplaceLegacyName(AttributeRegex, source, "ExportFieldData(")
			source = ReplaceLegacyName(GetRecordListCountCallPattern, source, "GetRecordListCount(")
			source = ReplaceLegacyName(GetColumnValuesCallPattern, source, "GetColumnValues(")
			source = ReplaceLegacyName(GetColumnStatisticsCallPattern, source, "GetColumnStatistics(")
			source = ReplaceLegacyName(ExportRecordDataCallPattern, source, "ExportRecordData(")
			source = ReplaceLegacyName(CompositorRegex, source, "DeleteRecordList(")
			source = ReplaceLegacyName(PassthroughRegex, source, "PreGetUIData(")
			source = ReplaceLegacyName(ImportRegex, source, "PostGetUIData(")
			source = ReplaceLegacyName(NamespaceRegex, source, "PreSetUIData(")
			source = ReplaceLegacyName(ClassDeclarationRegex, source, "PostSetUIData(")
			source = ReplaceLegacyName(MethodDeclarationRegex, source, "RecordControlAdded(")
			source = ReplaceLegacyName(EventHandlerRegex, source, "RecordControlDeleted(")
			source = ReplaceLegacyName(ControlIdRegex, source, "PreChangePageIndex(")
			source = ReplaceLegacyName(ModuleDirectiveRegex, source, "PostChangePageIndex(")
			source = ReplaceLegacyName(NavigationRegex, source, "PreChangePageSize(")
			source = ReplaceLegacyName(PostChangePageSizeCallPattern, source, "PostChangePageSize(")
			source = ReplaceLegacyName(ConnectionRegex, source, "PrimaryKeyTable")
			source = ReplaceLegacyName(KeylessTablePattern, source, "KeylessTable")
			source = ReplaceLegacyName(ParameterRegex, source, "VirtualTable")
			source = ReplaceLegacyName(PrimaryKeyRecordPattern, source, "PrimaryKeyRecord")
			source = ReplaceLegacyName(KeylessRecordPattern, source, "KeylessRecord")
			source = ReplaceLegacyName(KeylessVirtualRecordPattern, source, "KeylessVirtualRecord")
			source = ReplaceLegacyName(BaseTablePattern, source, "BaseClasses.Data.BaseTable")
			' The table must be filled before any lookup below; the matches are taken from source
			' as it stands after every pattern replacement.
			InitializeReplacementTable()
			Dim key As String
			Dim keyMatch As Match = ReplacementKeyPattern.Match(source)
			Dim names As New Hashtable()
			Dim newName As String
			Dim ex As Exception
			' Group 1 of each match is the lookup key. Only the first name formatted for a key is
			' kept, and a key whose lookup or formatting throws is skipped silently.
			Do While keyMatch.Success
				key = keyMatch.Groups(1).Value
				Try
					newName = NameFormatter.FormatName(CStr(ReplacementTable(key)))
					If Not names.Contains(key) Then
						names.Add(key, newName)
					End If
				Catch ex
				End Try
				keyMatch = keyMatch.NextMatch()
			Loop
			' Each key is used as a regular-expression pattern with "Access" appended. For
			' example, key "Orders" replaces every "OrdersAccess" with the formatted name stored
			' for it.
			For Each key In names.Keys
				source = Regex.Replace(source, key & "Access", names(key))
			Next
			Return source
		End Function

		''' <summary>
		''' Holds a rank, a position and a selection flag for an item that is sorted with
		''' RankDescendingComparer.
		''' </summary>
		Friend Class RankedItem
			Friend Rank As Integer
			Friend Position As Integer
			Friend IsSelected As Boolean
		End Class

		''' <summary>
		''' Orders RankedItem objects by Rank, highest first. Compare subtracts x's rank from y's,
		''' so ranks 3 and 7 give 7 - 3 = 4, and the rank-7 item sorts ahead.
		''' </summary>
		Friend Class RankDescendingComparer
			Implements IComparer

			Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
				Return CType(y, RankedItem).Rank - CType(x, RankedItem).Rank
			End Function
		End Class
	End Class

End Namespace
