' Upgrades a designer project older than 3.2.0 by renaming shared files and folders, refreshing
' theme, script and resource files, and then rewriting every collected migration file in one pass.
' MigrateProject first builds an ordered list of old-to-new text pairs (the button and
' header/footer renames add their own pairs only when the old files or folder exist). Each
' collected file's text is then loaded into one StringBuilder that every rewrite step edits in
' turn, so later steps see earlier edits. A file is written back only when some step reports a
' change. When DeferWrites is set, the steps that would save a component XML add the file to
' PendingFiles instead.
#Region "Imports statements"

Imports System.IO
Imports System.Text
Imports System.ComponentModel
Imports System.Collections.Generic

Imports Microsoft.VisualBasic

Imports System.Management


Imports CustomDataGridView
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes
Imports GalvaVik.DesignerUI.Editing
Imports GalvaVik.Xsl
Imports GalvaVik.Designer.AppType

Imports GalvaVik.Designer.Util
Imports System.Xml

Imports BaseClasses.Utils
Imports BaseClasses.Utils.StringUtils

#End Region

Namespace Designer
	Partial Friend Class ProjectUpgrader
#Region "Private Member variables and constants"
#End Region

#Region "Adjust Version"

		''' <summary>
		''' Runs once per upgrade. It returns without doing anything when ProjectVersion is already
		''' 3.2.0 or later, so projects at or above that version are left untouched.
		''' </summary>
		Private Sub MigrateProject()
			Dim m_TargetVersion As New Version(3, 2, 0)
			If (Me.ProjectVersion < m_TargetVersion) Then
				' Ordered pairs of old text to new text, applied to every file after the per-file
				' steps. ArrayList keeps insertion order, so an earlier pair can consume text that
				' a later, more specific pair would otherwise have matched.
				Dim buttonMappings As ArrayList = New ArrayList(100)

				' Must run before the loop: it renames the Button files on disk and adds the
				' matching text pairs only when Shared\Button.html exists.
				Me.AddThemeButtonEntries(buttonMappings)

				'Add the Header and Footer mappings...
				Me.AddHeaderFooterEntries(buttonMappings)

				' The renamed template names contain "and" instead of "&", matching the folder
				' rename done by AddHeaderFooterEntries.
				buttonMappings.Add(New DictionaryEntry("Add Record & 1 Table.html", "Add Record and 1 Table.html"))
				buttonMappings.Add(New DictionaryEntry("Add Record & 2 Tables.html", "Add Record and 2 Tables.html"))
				buttonMappings.Add(New DictionaryEntry("Edit Record & 1 Table.html", "Edit Record and 1 Table.html"))
				buttonMappings.Add(New DictionaryEntry("Edit Record & 2 Tables.html", "Edit Record and 2 Tables.html"))
				buttonMappings.Add(New DictionaryEntry("Show Record & 1 Table.html", "Show Record and 1 Table.html"))
				buttonMappings.Add(New DictionaryEntry("Show Record & 2 Tables.html", "Show Record and 2 Tables.html"))

				Me.ProcessSharedTemplates()

				Dim selectedTheme As String = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))

				' Any file paths returned are queued in PendingFiles. A Nothing or empty result
				' adds nothing.
				Dim src As List(Of String) = WizardHelpers.CopyThemeFiles(Me.ProjectPath, selectedTheme, True, True, True, False, Me.ProjectVersion, False, DeferWrites)
				If src IsNot Nothing AndAlso src.Count > 0 Then
					PendingFiles.AddRange(src)
				End If

				' The flag is set before the script and resource files are refreshed, so it is
				' already set even if those later steps fail.
				Me.MigrationApplied = True
				Me.MigrateScriptFiles()
				Me.ProcessResourceFiles()

				'ok, our building blocks are created and we can go ahead and call our 
				'post fixing routine
				Dim adjustVersionFiles As ArrayList = New ArrayList(500)
				' Fills the list with the paths that the rewrite loop below visits, one at a time.
				Me.CollectMigrationFiles(adjustVersionFiles)

				For Each fileName As String In adjustVersionFiles
					Try
						Dim fileModified As Boolean = False
						' The builder is seeded with the text from DesignerUtilities.ToDisplayPath
						' for the file. Every step below edits this same builder, and its final
						' text is what gets written.
						Dim fileContentsStringBuilder As StringBuilder = New StringBuilder(DesignerUtilities.ToDisplayPath(fileName))

						'call the orig functions
						fileModified = Me.MigrateHtmlPage2(fileName, fileContentsStringBuilder)
						' The steps run in a fixed order that later steps rely on.
						' ReplaceHeaderCellClass turns header_cell_scrolling into header_cell
						' before AddSkipNavigationLink looks for header_cell cells.
						' RenameHeaderFooterNames produces name="PageHeader" before
						' AddSkipNavigationLink searches for it.
						If (Me.ReplaceHeaderCellClass(fileName, fileContentsStringBuilder)) Then fileModified = True
						If (Me.FixInputIdCase(fileName, fileContentsStringBuilder)) Then fileModified = True
						If (Me.RenameHeaderFooterNames(fileName, fileContentsStringBuilder)) Then fileModified = True
						If (Me.AddSkipNavigationLink(fileName, fileContentsStringBuilder)) Then fileModified = True
						' This may replace the builder's whole text with the reprinted XML, so the
						' filter and mapping renames below apply to the reprinted form.
						If (Me.RemoveEventBindings(fileName, fileContentsStringBuilder)) Then fileModified = True


						'Rename the filter operator
						If (fileContentsStringBuilder.ToString().IndexOf("<Name>Operator</Name>", StringComparison.InvariantCulture) >= 0) Then
							' Affects every file type that contains the exact element text, not
							' only XML files.
							fileContentsStringBuilder.Replace("<Name>Operator</Name>", "<Name>FilterOperator</Name>")
							fileModified = True
						End If

						'Apply the renaming mappings
						For Each versioningEntry As DictionaryEntry In buttonMappings
							' A pair is applied only when its key is present, so fileModified
							' stays False for files that contain none of the old names.
							If (fileContentsStringBuilder.ToString().IndexOf(versioningEntry.Key, StringComparison.InvariantCulture) >= 0) Then
								fileContentsStringBuilder.Replace(versioningEntry.Key, versioningEntry.Value)
								fileModified = True
							End If
						Next

						' Files that no step changed are not rewritten, which leaves their
						' timestamps and read-only state alone.
						If (fileModified = True) Then
							'the file is modified and we need to write to disk
							Me.WriteFileText(fileName, fileContentsStringBuilder.ToString(), False)
							Me.LogMessage("Changed the file " & fileName)
						End If
					Catch ex As Exception
						' A failure in one file is logged and the loop moves on to the next file.
						' Any edits that file's builder had already received are discarded.
						Me.LogMessage("Failed to migrate " & fileName & ". Reason: " & ex.Message)
					End Try
				Next

			End If
		End Sub

		''' <summary>
		''' Everything here depends on Shared\Button.html existing. Without it no file is renamed
		''' and no Button pairs are added, so pages keep referring to Button.
		''' </summary>
		Private Sub AddThemeButtonEntries(ByVal ButtonMappings As ArrayList)
			Dim controlHtmlFile As String = Me.ProjectPath & "\Shared\Button.html"

			Dim componentDataCodeLanguage As CodeLanguage
			Dim strCodeExtension As String

			If File.Exists(controlHtmlFile) Then
				Dim buttonHtmlFile As String = Me.ProjectPath & "\Shared\ThemeButton.html"
				' The XML and code files are renamed inside this block, so they are handled only
				' when the HTML layout was also present.
				Me.BackupAndReplaceFile(controlHtmlFile, buttonHtmlFile)
				Me.LogRename(controlHtmlFile, buttonHtmlFile)

				Dim buttonXmlFile As String = Me.ProjectPath & "\Shared\Button.xml"
				If File.Exists(buttonXmlFile) Then
					Dim buttonXMLFile2 As String = Me.ProjectPath & "\Shared\ThemeButton.xml"

					Me.BackupAndReplaceFile(buttonXmlFile, buttonXMLFile2)
					Me.LogRename(buttonXmlFile, buttonXMLFile2)

					Dim firstButtonXmlFileContent As String = DesignerUtilities.ToDisplayPath(buttonXMLFile2)

					' Keeps the text up to and including the first "<Name>" and appends
					' "ThemeButton" and everything from the first "</Name>" onwards. For example,
					' "<Name>Button</Name>" becomes "<Name>ThemeButton</Name>". Only the first
					' Name element is changed.
					firstButtonXmlFileContent = firstButtonXmlFileContent.Substring(0, firstButtonXmlFileContent.IndexOf("<Name>", StringComparison.InvariantCulture) + "<Name>".Length) & "ThemeButton" & firstButtonXmlFileContent.Substring(firstButtonXmlFileContent.IndexOf("</Name>", StringComparison.InvariantCulture))
					Me.WriteFileText(buttonXMLFile2, firstButtonXmlFileContent, False)
					Me.LogFileChanged(buttonXMLFile2)
				End If

				strCodeExtension = ".vb"
				' The code-behind extension follows the project's code language. C# projects use
				' ".cs", and every other language keeps ".vb".
				componentDataCodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()

				If (componentDataCodeLanguage = CodeLanguage.CSharp) Then
					strCodeExtension = ".cs"
				End If

				Dim buttonAscx As String = Me.ProjectPath & "\Shared\Button.ascx"
				If File.Exists(buttonAscx) Then

					Dim buttonASCX2 As String = Me.ProjectPath & "\Shared\ThemeButton.ascx"

					Me.BackupAndReplaceFile(buttonAscx, buttonASCX2)
					Me.LogCopy(buttonAscx, buttonASCX2)
				End If

				' Renames the code-behind next to the control, for example Button.ascx.vb to
				' ThemeButton.ascx.vb.
				Dim firstButtonAscx As String = Me.ProjectPath & "\Shared\Button.ascx" & strCodeExtension
				If File.Exists(firstButtonAscx) Then
					Dim secondButtonAsvx As String = Me.ProjectPath & "\Shared\ThemeButton.ascx" & strCodeExtension
					Me.BackupAndReplaceFile(firstButtonAscx, secondButtonAsvx)
					Me.LogCopy(firstButtonAscx, secondButtonAsvx)
				End If

				Dim baseButtonName As String = Me.ProjectPath & "\Shared\BaseButton" & strCodeExtension
				If File.Exists(baseButtonName) Then
					'Remove the old base button...
					Me.DeleteFileIfExists(baseButtonName, True)
					Me.LogDelete(baseButtonName)
				End If

				' This pair also matches the tail of "<Layout>..\Shared\Button.html</Layout>". The
				' more specific Layout pairs added below therefore usually find nothing left to
				' replace. Both slash forms map to a backslash path.
				ButtonMappings.Add(New DictionaryEntry("\Button.html</Layout>", "\ThemeButton.html</Layout>"))
				ButtonMappings.Add(New DictionaryEntry("/Button.html</Layout>", "\ThemeButton.html</Layout>"))
				ButtonMappings.Add(New DictionaryEntry("<DisplayName>Button</DisplayName>", "<DisplayName>ThemeButton</DisplayName>"))

				ButtonMappings.Add(New DictionaryEntry("file=""Button.html""", "file=""ThemeButton.html"""))
				ButtonMappings.Add(New DictionaryEntry("<Layout>..\Shared\Button.html</Layout>", "<Layout>..\Shared\ThemeButton.html</Layout>"))
				ButtonMappings.Add(New DictionaryEntry("<Layout>../Shared/Button.html</Layout>", "<Layout>..\Shared\ThemeButton.html</Layout>"))
				' The bare "<Layout>Button.html</Layout>" form has no path separator before
				' Button, so only this pair matches it.
				ButtonMappings.Add(New DictionaryEntry("<Layout>Button.html</Layout>", "<Layout>ThemeButton.html</Layout>"))

				ButtonMappings.Add(New DictionaryEntry("file=""../Shared/Button.html""", "file=""../Shared/ThemeButton.html"""))
				ButtonMappings.Add(New DictionaryEntry("file=""..\Shared\Button.html""", "file=""../Shared/ThemeButton.html"""))

				' These pairs rewrite class declarations in the code files that are collected for
				' the rewrite loop. The VB and C# forms are both listed because either language
				' may be present.
				ButtonMappings.Add(New DictionaryEntry("Public Class Button", "Public Class ThemeButton"))
				ButtonMappings.Add(New DictionaryEntry("Inherits BaseButton", "Inherits BaseThemeButton"))

				ButtonMappings.Add(New DictionaryEntry("public class Button : BaseButton", "public class ThemeButton : BaseThemeButton"))
				ButtonMappings.Add(New DictionaryEntry(".PanelControls.Button", ".PanelControls.ThemeButton"))
			End If
		End Sub

		''' <summary>
		''' Runs only when the old "Header &amp; Footer" folder exists. The whole tree is moved, and
		''' pairs are added so that references in both raw and XML-escaped form ("&amp;amp;") point
		''' to the new folder.
		''' </summary>
		Private Sub AddHeaderFooterEntries(ByVal ButtonMappings As ArrayList)
			Dim srcDirectoryName As String = Me.ProjectPath & "\Header & Footer"
			Dim destDirectoryName As String = Me.ProjectPath & "\Header and Footer"
			If (Directory.Exists(srcDirectoryName)) Then
				Me.MoveDirectoryTree(srcDirectoryName, destDirectoryName, True)
				Me.LogRename(srcDirectoryName, destDirectoryName)

				ButtonMappings.Add(New DictionaryEntry("Header & Footer", "Header and Footer"))
				ButtonMappings.Add(New DictionaryEntry("Header &amp; Footer", "Header and Footer"))

				'Change the Name="Footer" to Name="Copyright" in the Header and Footer/Footer.html file
				Dim copyrightHtmlFile As String = destDirectoryName & "\Footer.html"
				' Footer.xml is updated only when Footer.html also exists in the moved folder.
				If File.Exists(copyrightHtmlFile) Then
					Dim newCopyrightHtmlFileContent As String = DesignerUtilities.ToDisplayPath(copyrightHtmlFile)
					newCopyrightHtmlFileContent = newCopyrightHtmlFileContent.Replace("Name=""Footer""", "Name=""Copyright""")
					Me.WriteFileText(copyrightHtmlFile, newCopyrightHtmlFileContent, False)
					Me.LogFileChanged(copyrightHtmlFile)
					'Change the second <Name> in the Header and Footer/Footer.xml file to <Name>Copyright</Name>
					Dim copyrightXmlFile As String = destDirectoryName & "\Footer.xml"
					If File.Exists(copyrightXmlFile) Then
						Try
							Dim ContentString As String = DesignerUtilities.ToDisplayPath(copyrightXmlFile)
							ContentString = ContentString.Substring(0, ContentString.IndexOf("<Name>", ContentString.IndexOf("<Name>", StringComparison.InvariantCulture) + 1, StringComparison.InvariantCulture) + "<Name>".Length) & "Copyright" & ContentString.Substring(ContentString.IndexOf("</Name>", ContentString.IndexOf("</Name>", StringComparison.InvariantCulture) + 1, StringComparison.InvariantCulture))
							Me.WriteFileText(copyrightXmlFile, ContentString, False)
							Me.LogFileChanged(copyrightXmlFile)
						Catch ne As Exception
							'Do nothing...
						End Try

					End If
				End If

			End If
		End Sub

		''' <summary>
		''' Each script is copied from the project template folder only when the template has it, so
		''' a missing template script leaves the project's copy alone.
		''' </summary>
		Private Sub MigrateScriptFiles()

			Dim applicationFile As String = DesignerUtilities.GetProjectTemplateFolderName() & "\ApplicationWebForm.js"
			Dim ApplicationFileInTheme As String = Me.ProjectPath & "\ApplicationWebForm.js"
			' Overwrites the project copy with the template version every time (when the project
			' template has the script).
			If File.Exists(applicationFile) Then
				Me.CopyFileForce(applicationFile, ApplicationFileInTheme, True)
				' Clearing the read-only flag is skipped when writes are deferred, because the
				' copy may not be on disk yet.
				If Not DeferWrites Then
					BaseClasses.Utils.FileUtils.SetFileReadOnly(ApplicationFileInTheme, False)
				End If

				Me.LogCopy(applicationFile, ApplicationFileInTheme)
			End If

			Dim applicationUISpecificFile As String = DesignerUtilities.GetProjectTemplateFolderName() & "\ApplicationWebUIValidation.js"
			Dim applicationUISpecificFileInTheme As String = Me.ProjectPath & "\ApplicationWebUIValidation.js"
			If File.Exists(applicationUISpecificFile) Then
				Me.CopyFileForce(applicationUISpecificFile, applicationUISpecificFileInTheme, True)
				If Not DeferWrites Then
					BaseClasses.Utils.FileUtils.SetFileReadOnly(applicationUISpecificFileInTheme, False)
				End If

				Me.LogCopy(applicationUISpecificFile, applicationUISpecificFileInTheme)
			End If
		End Sub

		''' <summary>
		''' Handles only .html files that have an .xml file with the same base name next to them. It
		''' returns False for every other file, and for pages that already start with the XHTML
		''' doctype.
		''' </summary>
		Private Function MigrateHtmlPage2(ByVal fileName As String, ByVal fileContentsStringBuilder As StringBuilder) As Boolean
			Dim blnFileModified As Boolean = False

			Dim uiFileExtension As String = Path.GetExtension(fileName)
			Dim uiXMLFileName As String = Path.GetDirectoryName(fileName) & "\" & Path.GetFileNameWithoutExtension(fileName) & ".xml"

			If (InvariantUCase(uiFileExtension).Equals(InvariantUCase(".html"))) Then

				If (File.Exists(uiXMLFileName)) Then
					' In deferred mode the XML is not rewritten. If the save check fails it is
					' queued in PendingFiles, and the page is reported as changed without its text
					' being edited.
					If (DeferWrites) Then
						If Not MigrationHelpers.CheckIfSaveSuccess(uiXMLFileName, False, False, "saved") Then
							PendingFiles.Add(uiXMLFileName)
						End If
						Return True
					End If

					Dim uiXMLFileContent As String = DesignerUtilities.ToDisplayPath(uiXMLFileName)

					' Only components of page type "Page" get the full document wrapper. Other
					' components, such as controls, stay as fragments.
					If (Me.IsPageType("Page", uiXMLFileContent)) Then
						Dim docText2 As String
						Dim bodyText2 As String
						Dim uiComponentDefinition As ComponentDefinition

						' Header wrapper with two placeholders. <!--Title--> is filled from
						' DisplayName and <!--Security--> from LoginRequired below.
						docText2 = "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbNewLine & _
"<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbNewLine & _
"  <head id=""Head1"" runat=""server"">" & vbNewLine & _
"    <title><!--Title--></title>" & vbNewLine & _
"    <link rel=""stylesheet"" rev=""stylesheet"" type=""text/css"" href=""../Styles/Style.css"" />" & vbNewLine & _
"  </head>" & vbNewLine & _
"  <body id=""Body1"" runat=""server"" class=""pageBackground"">" & vbNewLine & _
"    <form id=""Form1"" method=""post"" runat=""server"">" & vbNewLine & _
"      <BaseClasses:BasePageSettings id=""PageSettings"" <!--Security--> runat=""server"" />" & vbNewLine

						bodyText2 = vbNewLine & "    </form>" & vbNewLine & _
										"  </body>" & vbNewLine & _
										"</html>"

						'Get the display name of the form... 
						uiComponentDefinition = New ComponentDefinition
						uiComponentDefinition.FromStrXml(DesignerUtilities.ToDisplayPath(uiXMLFileName))
						Dim displayName As String = ""
						If (uiComponentDefinition.IsSelfAttributeExisting("DisplayName")) Then
							displayName = uiComponentDefinition.GetSelfAttribute("DisplayName")
							' DisplayName is moved from the XML into the page title. The change
							' reaches the XML file only through the PrintToFile call in the
							' doctype branch.
							uiComponentDefinition.RemoveSelfAttribute("DisplayName")
						End If
						Dim doctypeRootString As String
						doctypeRootString = "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">"

						'Find if there is already a doctype in the file.. 
						If (InvariantLCase(fileContentsStringBuilder.ToString()).IndexOf(InvariantLCase(doctypeRootString), StringComparison.InvariantCulture) < 0) Then
							'First remove the old style sheet line...
							fileContentsStringBuilder.Replace("<link rel=""stylesheet"" rev=""stylesheet"" type=""text/css"" href=""../Styles/Style.css"">", "")
							'1. Add the text at the Top
							fileContentsStringBuilder.Insert(0, docText2)

							'2. Add the text at the end.
							fileContentsStringBuilder.Append(bodyText2)

							'3. We need to replace the <body class="holder_table">...
							fileContentsStringBuilder.Replace("class=""holder_table""", "")


							'4. We need to replace the <body class="master_table">...
							fileContentsStringBuilder.Replace("class=""master_table""", "")

							'5. Finally get the form's display name and assign it to the title
							fileContentsStringBuilder.Replace("<!--Title-->", displayName)

							'6. Replace the <!--Security--> with the security option
							Dim LoginRequiredOption As String = ""
							If (uiComponentDefinition.IsSelfAttributeExisting("LoginRequired")) Then
								LoginRequiredOption = uiComponentDefinition.GetSelfAttribute("LoginRequired")
								' Example: a LoginRequired value of True becomes the attribute
								' text LoginRequired="True" inside the BasePageSettings tag. If
								' the attribute is absent, the placeholder is replaced with an
								' empty string.
								LoginRequiredOption = "LoginRequired=""" & LoginRequiredOption & """"
								uiComponentDefinition.RemoveSelfAttribute("LoginRequired")
							End If

							fileContentsStringBuilder.Replace("<!--Security-->", LoginRequiredOption)

							' The XML is saved without the DisplayName and LoginRequired
							' attributes, because those values now live in the HTML page.
							uiComponentDefinition.PrintToFile(uiXMLFileName)

							Return True
						End If

					End If
				End If

			End If


			Return blnFileModified
		End Function

		''' <summary>
		''' Applies to every file type. It reports a change only when the old class name is present.
		''' Example: class="header_cell_scrolling" becomes class="header_cell".
		''' </summary>
		Private Function ReplaceHeaderCellClass(ByVal fileName As String, ByVal fileContentsStringBuilder As StringBuilder) As Boolean
			'Replace the "header_cell_scrolling" to "header_cell"
			Dim blnFileModified As Boolean = (fileContentsStringBuilder.ToString().IndexOf("header_cell_scrolling", StringComparison.InvariantCulture) >= 0)
			fileContentsStringBuilder.Replace("header_cell_scrolling", "header_cell")
			Return blnFileModified
		End Function

		Private Function FixInputIdCase(ByVal fileName As String, ByVal fileContentsStringBuilder As StringBuilder) As Boolean
			Dim uiFileExtension As String = Path.GetExtension(fileName)
			Dim blnFileModified As Boolean = False

			If (InvariantUCase(uiFileExtension).Equals(InvariantUCase(".html"))) Then
				Dim stringToTraverse As String = fileContentsStringBuilder.ToString()

				Dim validKeywords() As String

				' The presence checks use the text as it was on entry. The replacements only
				' change letter case, so the snapshot still locates them correctly.
				If (stringToTraverse.IndexOf("=""filter_input""", StringComparison.InvariantCulture) >= 0) Then
					fileContentsStringBuilder.Replace("=""filter_input""", "=""Filter_Input""")
					blnFileModified = True
				End If

				If (stringToTraverse.IndexOf("=""patination_input""", StringComparison.InvariantCulture) >= 0) Then
					fileContentsStringBuilder.Replace("=""patination_input""", "=""Patination_Input""")
					blnFileModified = True
				End If

				If (stringToTraverse.IndexOf("=""search_input""", StringComparison.InvariantCulture) >= 0) Then
					fileContentsStringBuilder.Replace("=""search_input""", "=""Search_Input""")
					blnFileModified = True
				End If

				' Every token returned is lowercased in place. The file counts as modified
				' whenever at least one token is returned, even if it was already lowercase.
				validKeywords = Me.ExtractTagTokens(fileContentsStringBuilder.ToString())

				For Each validKeyword As String In validKeywords
					fileContentsStringBuilder.Replace(validKeyword, InvariantLCase(validKeyword))
					blnFileModified = True
				Next

				' Adds an empty alt attribute to img tags, as the arguments "img", "alt" and ""
				' indicate.
				If (Me.InsertTagAttribute("img", "alt", "", fileContentsStringBuilder)) Then
					blnFileModified = True
				End If

				' Or, not OrElse: all four tag kinds are marked self-closing, in this order, whichever
				' of them changes the file.
				If Me.MarkTagsSelfClosing("img", fileContentsStringBuilder) Or _
					Me.MarkTagsSelfClosing("meta", fileContentsStringBuilder) Or _
					Me.MarkTagsSelfClosing("link", fileContentsStringBuilder) Or _
					Me.MarkTagsSelfClosing("br", fileContentsStringBuilder) Then
					blnFileModified = True
				End If

				If (stringToTraverse.IndexOf("<nobr>", StringComparison.InvariantCulture) >= 0) Then
					' Only the opening <nobr> tag is removed here.
					fileContentsStringBuilder.Replace("<nobr>", "")
					blnFileModified = True
				End If

				' The snapshot is refreshed so the width checks below see the edits made above.
				' The four width removals leave a trailing space, for example class="icon_cell"
				' width="48" becomes class="icon_cell" with a space after it.
				stringToTraverse = fileContentsStringBuilder.ToString()
				If (stringToTraverse.IndexOf("class=""icon_cell"" width=""1""", StringComparison.InvariantCulture) > 0) Then
					fileContentsStringBuilder.Replace("class=""icon_cell"" width=""1""", "class=""icon_cell"" ")
					blnFileModified = True
				End If

				If (stringToTraverse.IndexOf("class=""icon_cell"" width=""48""", StringComparison.InvariantCulture) > 0) Then
					fileContentsStringBuilder.Replace("class=""icon_cell"" width=""48""", "class=""icon_cell"" ")
					blnFileModified = True
				End If

				If (stringToTraverse.IndexOf("class=""totals_cell"" width=""1""", StringComparison.InvariantCulture) > 0) Then
					fileContentsStringBuilder.Replace("class=""totals_cell"" width=""1""", "class=""totals_cell"" ")
					blnFileModified = True
				End If

				If (stringToTraverse.IndexOf("class=""totals_cell"" width=""48""", StringComparison.InvariantCulture) > 0) Then
					fileContentsStringBuilder.Replace("class=""totals_cell"" width=""48""", "class=""totals_cell"" ")
					blnFileModified = True
				End If

			ElseIf (InvariantUCase(uiFileExtension).Equals(InvariantUCase(".xml"))) Then
				Dim stringToTraverse As String = fileContentsStringBuilder.ToString()
				' In XML files the names appear as element text between ">" and "<", so the match
				' includes those delimiters to avoid touching other occurrences.
				If (stringToTraverse.ToString().IndexOf(">filter_input<", StringComparison.InvariantCulture) >= 0) Then
					fileContentsStringBuilder.Replace(">filter_input<", ">Filter_Input<")
					blnFileModified = True
				End If

				If (stringToTraverse.ToString().IndexOf(">patination_input<", StringComparison.InvariantCulture) >= 0) Then
					fileContentsStringBuilder.Replace(">patination_input<", ">Patination_Input<")
					blnFileModified = True
				End If

				If (stringToTraverse.ToString().IndexOf(">search_input<", StringComparison.InvariantCulture) >= 0) Then
					fileContentsStringBuilder.Replace(">search_input<", ">Search_Input<")
					blnFileModified = True
				End If
			End If

			Return blnFileModified
		End Function

		''' <summary>
		''' Files whose base name is Footer or Header (compared without regard to case) are skipped,
		''' because they are the header and footer components themselves. Only the pages that use
		''' them are renamed.
		''' </summary>
		Private Function RenameHeaderFooterNames(ByVal fileName As String, ByVal fileContentsStringBuilder As StringBuilder) As Boolean
			Dim blnFileModified As Boolean = False
			Dim uiFileExtension As String = Path.GetExtension(fileName)
			Dim uiDesignerOnlyFileName As String = Path.GetFileNameWithoutExtension(fileName)

			If ((Not InvariantUCase(uiDesignerOnlyFileName).Equals(InvariantUCase("Footer"))) AndAlso (Not InvariantUCase(uiDesignerOnlyFileName).Equals(InvariantUCase("Header")))) Then
				If (InvariantUCase(uiFileExtension).Equals(InvariantUCase(".html"))) Then
					Dim stringToTraverse As String = fileContentsStringBuilder.ToString()
					' The HTML match is case-sensitive on the lowercase attribute name, so
					' Name="Footer" written with a capital N is not renamed here.
					If (stringToTraverse.IndexOf("name=""Footer""", StringComparison.InvariantCulture) >= 0 OrElse stringToTraverse.IndexOf("name=""Header""", StringComparison.InvariantCulture) >= 0) Then
						blnFileModified = True

						fileContentsStringBuilder.Replace("name=""Footer""", "name=""PageFooter""")
						fileContentsStringBuilder.Replace("name=""Header""", "name=""PageHeader""")
					End If
				End If

				If (InvariantUCase(uiFileExtension).Equals(InvariantUCase(".xml"))) Then
					Dim stringToTraverse As String = fileContentsStringBuilder.ToString()
					fileContentsStringBuilder.Replace("<Name>Footer</Name>", "<Name>PageFooter</Name>")
					fileContentsStringBuilder.Replace("<Name>Header</Name>", "<Name>PageHeader</Name>")
					' Every XML file that is not the header or footer component is reported as
					' modified, so each one is written back even when neither Name element was
					' present.
					blnFileModified = True
				End If
			End If

			Return blnFileModified
		End Function

		''' <summary>
		''' Turns header cells into th elements with column scope, gives icon cells row scope, and
		''' inserts a skip-navigation link table and its target anchor. The skip link is added only
		''' when the page has name="PageHeader" and no skipnavigationlinks hyperlink yet.
		''' </summary>
		Private Function AddSkipNavigationLink(ByVal fileName As String, ByVal fileContentsStringBuilder As StringBuilder) As Boolean
			Dim uiFileExtension As String = Path.GetExtension(fileName)
			Dim blnFileModified As Boolean = False

			If (InvariantUCase(uiFileExtension).Equals(InvariantUCase(".html"))) Then
				Dim stringToTraverse As String = fileContentsStringBuilder.ToString()
				If (stringToTraverse.IndexOf("<td class=""header_cell""", StringComparison.InvariantCulture) >= 0) Then
					' Only the opening tags are changed here. ConvertHeaderCellsToTh then fixes
					' the matching closing tags.
					fileContentsStringBuilder.Replace("<td class=""header_cell""", "<th class=""header_cell"" scope=""col""")
					Me.ConvertHeaderCellsToTh(fileContentsStringBuilder)
					blnFileModified = True
				End If

				stringToTraverse = fileContentsStringBuilder.ToString()
				If (stringToTraverse.IndexOf("<td class=""icon_cell""", StringComparison.InvariantCulture) >= 0) Then
					Me.AddScopeToIconCells(fileContentsStringBuilder)
					blnFileModified = True
				End If

				'Add a layer of content until the Headers... 
				stringToTraverse = fileContentsStringBuilder.ToString()

				'Only add the "SkipNavigationLinks" if this migration was not done already
				If (stringToTraverse.IndexOf("name=""PageHeader""", StringComparison.InvariantCulture)) Then
					' The lowercase search makes the existing-link check case-insensitive, so
					' running the migration again does not add a second link.
					If InvariantLCase(stringToTraverse).IndexOf("<gen:hyperlink name=""skipnavigationlinks""", StringComparison.InvariantCulture) = -1 Then
						Dim newTableText As String = vbNewLine & "<table cellspacing=""0"" cellpadding=""0"" border=""0"" width=""100%"">" & vbNewLine _
							  & "<tr>" & vbNewLine _
							  & "  <td>" & vbNewLine _
							  & "      <GEN:Hyperlink Name=""SkipNavigationLinks"" />" & vbNewLine _
							  & "  </td>" & vbNewLine _
							  & "</tr>" & vbNewLine _
							  & "</table>" & vbNewLine

						Dim totalPosition As Integer = stringToTraverse.IndexOf("name=""PageHeader""", StringComparison.InvariantCulture)
						If (totalPosition >= 0) Then
							'Get the substring from 0 - total position
							Dim newSubString As String = stringToTraverse.Substring(0, totalPosition)
							' The link table is inserted just before the last "<table" that starts
							' before the PageHeader reference. A table found at position 0 is not
							' used.
							Dim lastTablePosition As Integer = newSubString.LastIndexOf("<table", StringComparison.InvariantCulture)
							If (lastTablePosition > 0) Then
								fileContentsStringBuilder.Insert(lastTablePosition, newTableText)

								'Now update the image link... 
								stringToTraverse = fileContentsStringBuilder.ToString()

								'Ok, we got to the right place so lets add the link in the .xml file.
								Dim uiXMLFileName As String = Path.GetDirectoryName(fileName) & "\" & Path.GetFileNameWithoutExtension(fileName) & ".xml"
								If (File.Exists(uiXMLFileName)) Then
									' In deferred mode the XML is queued if its save check fails,
									' and the method returns before the anchor is inserted.
									If (DeferWrites) Then
										If Not MigrationHelpers.CheckIfSaveSuccess(uiXMLFileName, False, False, "saved") Then
											PendingFiles.Add(uiXMLFileName)
										End If
										Return blnFileModified

									End If
									Dim uiComponentDefinition As ComponentDefinition = New ComponentDefinition(uiXMLFileName)
									Dim uiCompositorHelper As CompositorHelper = New CompositorHelper(uiComponentDefinition)
									' Adds the SkipNavigationLinks hyperlink to the component XML.
									' Its target "#StartOfPageContent" matches the anchor inserted
									' below.
									uiCompositorHelper.CreateHyperLinkCompositor("SkipNavigationLinks", "#StartOfPageContent", "Txt:SkipNavigation", True, "Txt:SkipNavigation", True, "skipNavigationLinks", Nothing, False)

									uiComponentDefinition.PrintToFile(uiXMLFileName)
								End If


								lastTablePosition = stringToTraverse.IndexOf("<td class=""page_yellow"">", StringComparison.InvariantCulture)
								If (lastTablePosition >= 0) Then
									lastTablePosition = lastTablePosition + "<td class=""page_yellow"">".Length
									' The anchor goes right after the opening page_yellow cell
									' tag, which is where the skip link jumps to.
									fileContentsStringBuilder.Insert(lastTablePosition, vbNewLine & "<a name=""StartOfPageContent""></a>" & vbNewLine)
								End If
							End If
						End If
					End If
				End If
			End If

			Return blnFileModified
		End Function

		''' <summary>
		''' Works only on .xml files. It parses the builder's current text, removes all event
		''' bindings from the component and from each attribute group, and then records each usable
		''' binding as a passthrough list value instead.
		''' </summary>
		Private Function RemoveEventBindings(ByVal fileName As String, ByVal fileContentsStringBuilder As StringBuilder) As Boolean
			Dim blnFileModified As Boolean = False
			Dim uiFileExtension As String = Path.GetExtension(fileName)


			If (InvariantUCase(uiFileExtension).Equals(InvariantUCase(".xml"))) Then
				Try

					Dim uiComponentDefinition As ComponentDefinition = New ComponentDefinition
					uiComponentDefinition.FromStrXml(fileContentsStringBuilder.ToString())
					Dim AllEventBindings As ArrayList = New ArrayList(100)
					Dim SelfEventBindings As ProducerConsumerPair
					If (uiComponentDefinition.GetEventBindingsForSelf() IsNot Nothing) Then
						For Each SelfEventBindings In uiComponentDefinition.GetEventBindingsForSelf()
							AllEventBindings.Add(SelfEventBindings)
						Next
						' The self bindings are cleared in memory before the check below. The XML
						' on disk changes only when PrintToFile runs.
						uiComponentDefinition.setEventBindingsInSelf(New ArrayList)
					End If


					For Each AttributeGroup As ComponentAttributeGroup In uiComponentDefinition.GetAttributeGroups().Values
						For Each componentEventBinding As ProducerConsumerPair In AttributeGroup.GetAllEventBindings()
							AllEventBindings.Add(componentEventBinding)
						Next

						AttributeGroup.eventBindings = New ArrayList()
					Next

					If (AllEventBindings.Count > 0) Then
						blnFileModified = True
						If (DeferWrites) Then
							If Not MigrationHelpers.CheckIfSaveSuccess(fileName, False, False, "saved") Then
								PendingFiles.Add(fileName)
							End If
							' In deferred mode nothing is converted or saved. The file is queued
							' if its save check fails and is reported as modified.
							Return True
						End If
						For Each componentEventBinding As ProducerConsumerPair In AllEventBindings
							If componentEventBinding Is Nothing Then Continue For
							If componentEventBinding.Producer Is Nothing Then Continue For
							If componentEventBinding.Consumer Is Nothing Then Continue For
							'we will ignore the .First/last item...
							If (componentEventBinding.Producer.EndsWith(".FirstItem", StringComparison.InvariantCulture)) Then Continue For
							If (componentEventBinding.Consumer.EndsWith(".FirstItem", StringComparison.InvariantCulture)) Then Continue For

							If (componentEventBinding.Producer.EndsWith(".LastItem", StringComparison.InvariantCulture)) Then Continue For
							If (componentEventBinding.Consumer.EndsWith(".LastItem", StringComparison.InvariantCulture)) Then Continue For


							'add it as up as the consumer here
							Dim consumerName As String
							Dim producerName As String
							Dim eventName As String

							eventName = "Consumers"
							producerName = componentEventBinding.Producer
							' Example: producer "Grid.RowClick" gives producerName "Grid" and
							' eventName "RowClick-Consumers". A producer with no dot, or with a
							' dot only at position 0, keeps eventName "Consumers". With more than
							' one dot, only the first two parts are used.
							If (producerName.IndexOf(".", StringComparison.InvariantCulture) > 0) Then
								Dim splitChar As String = "."
								Dim splitStr() As String
								splitStr = producerName.Split(splitChar.ToCharArray())
								producerName = splitStr(0)
								eventName = splitStr(1) & "-" & eventName
							End If

							consumerName = componentEventBinding.Consumer
							' Example: consumer "Panel.Button" becomes "Panel-Button".
							consumerName = consumerName.Replace(".", "-")
							Me.AddPassthroughListValue(uiComponentDefinition, producerName, consumerName, eventName)
						Next
						uiComponentDefinition.PrintToFile(fileName)
						fileContentsStringBuilder.Remove(0, fileContentsStringBuilder.Length)
						' The builder is reloaded from the reprinted file so that the later
						' renames and the final write use the converted XML rather than the old
						' text.
						fileContentsStringBuilder.Append(DesignerUtilities.ToDisplayPath(fileName))
					End If
				Catch ex As Exception
					' A parse or conversion failure is logged, and the returned flag keeps
					' whatever value it had reached.
					Me.LogMessage("Failed to convert event bindings in " & fileName & ". Reason: " & ex.Message)
				End Try
			End If

			Return blnFileModified
		End Function

		''' <summary>
		''' Adds scope="row" to an icon cell, then skips to the next table_cell and looks for the
		''' next icon cell after it. As a result, at most one icon cell is tagged between
		''' consecutive table_cell cells. Example: &lt;td class="icon_cell"&gt; becomes &lt;td
		''' class="icon_cell" scope="row" &gt;.
		''' </summary>
		Private Sub AddScopeToIconCells(ByVal fileContentsStringBuilder As StringBuilder)
			Dim stringToTraverse As String = fileContentsStringBuilder.ToString()
			Dim currentPosition As Integer = stringToTraverse.IndexOf("<td class=""icon_cell""", StringComparison.InvariantCulture)
			Dim ClosingAnglePosition As Integer
			Dim NextTableCellStartPosition As Integer
			While (currentPosition > 0)
				'Get the end of the first angle bracket. This will be the point where the scope 
				'applies to
				ClosingAnglePosition = stringToTraverse.IndexOf(">", currentPosition, StringComparison.InvariantCulture)
				If (ClosingAnglePosition < 0) Then
					Exit While
				ElseIf fileContentsStringBuilder(ClosingAnglePosition - 1) = "/" Then
					' Some tags are XHTML style, and end in />. For those tags, we need to insert the scope before the "/".
					ClosingAnglePosition = ClosingAnglePosition - 1
				End If
				fileContentsStringBuilder.Insert(ClosingAnglePosition, " scope=""row"" ")
				' The snapshot is refreshed after each insertion because the insertion shifts
				' every later position.
				stringToTraverse = fileContentsStringBuilder.ToString()
				NextTableCellStartPosition = stringToTraverse.IndexOf("<td class=""table_cell""", ClosingAnglePosition, StringComparison.InvariantCulture)
				If (NextTableCellStartPosition < 0) Then
					Exit While
				End If

				currentPosition = stringToTraverse.IndexOf("<td class=""icon_cell""", NextTableCellStartPosition, StringComparison.InvariantCulture)
			End While
		End Sub

		''' <summary>
		''' For each &lt;th class="header_cell", replaces the first &lt;/td&gt; after it with
		''' &lt;/th&gt;. The replacement is limited to that five-character span. &lt;/td&gt; and
		''' &lt;/th&gt; have the same length, so positions in the unrefreshed snapshot stay valid
		''' throughout the loop.
		''' </summary>
		Private Sub ConvertHeaderCellsToTh(ByVal fileContentsStringBuilder As StringBuilder)
			Dim stringToTraverse As String = fileContentsStringBuilder.ToString()
			Dim currentPosition As Integer = stringToTraverse.IndexOf("<th class=""header_cell""", StringComparison.InvariantCulture)
			Dim nextPosition As Integer
			While (currentPosition > 0)
				'Get the end of </td>
				nextPosition = stringToTraverse.IndexOf("</td>", currentPosition, StringComparison.InvariantCulture)
				If (nextPosition > 0) Then
					fileContentsStringBuilder.Replace("</td>", "</th>", nextPosition, "</td>".Length)
				End If

				currentPosition = stringToTraverse.IndexOf("<th class=""header_cell""", nextPosition, StringComparison.InvariantCulture)
			End While
		End Sub

#End Region

#Region "Properties"

#End Region

	End Class
End Namespace
