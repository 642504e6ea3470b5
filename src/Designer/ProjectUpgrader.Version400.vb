' Upgrades a designer project whose version is below 4.0, in place. ProcessProjectFiles drives the
' run. It first moves shared start and error pages into a Security folder. It then rewrites each
' .html page found under ProjectPath and its sibling .xml layout, and backs up generated
' *.controls code files. Finally it copies theme assets once and refreshes a fixed series of
' shared pages and base classes from the code generation folder, running most copies through
' ReplaceTemplateTokens. The steps are linked by ProjectPath, ProjectVersion, DeferWrites,
' PendingFiles and MigrationApplied; with DeferWrites set, moved layouts are queued in
' PendingFiles instead of being rewritten. Small StringBuilder helpers edit tag markup by plain
' substring search, not by parsing.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.DesignerUI.Editing
Imports BaseClasses.Utils

Namespace Designer
	Partial Class ProjectUpgrader

		''' <summary>
		''' Adds newValue to a comma-separated passthrough attribute on the named compositor, and
		''' does nothing when that compositor is absent. A missing property is created holding
		''' newValue alone. An existing one is split on commas, and newValue is appended only when
		''' no entry equals it exactly (case-sensitive, no trimming). Example: "a,b" with "c"
		''' becomes "a,b,c"; with "b" it stays "a,b" but is still written back. An empty existing
		''' value becomes just newValue, with no leading comma.
		''' </summary>
		Private Sub AddPassthroughListValue(ByVal compDef As ComponentDefinition, ByVal compositorName As String, ByVal newValue As String, ByVal propertyName As String)
			If compDef.IsCompositorExisting(compositorName) Then
				Dim startTextGroup As ComponentAttributeGroup = compDef.GetCompositor(compositorName)
				If Not startTextGroup.IsPropertyExists(propertyName, False) Then
					startTextGroup.CreateOrUpdatePassthroughAttribute(propertyName, newValue)
				Else
					Dim shouldAppendCode As Boolean = True
					Dim eventAttributeValue As String = startTextGroup.GetPropertyString(propertyName, False)

					If eventAttributeValue.Length > 0 Then
						Dim attribute As String
						Dim selectionChoices() As String
						Dim selectionSeparator As String = ","
						selectionChoices = eventAttributeValue.Split(selectionSeparator.ToCharArray)
						For Each attribute In selectionChoices
							If attribute = newValue Then
								shouldAppendCode = False
								Exit For
							End If
						Next
						If shouldAppendCode Then
							eventAttributeValue &= ","
						End If
					End If

					If shouldAppendCode Then
						eventAttributeValue &= newValue
					End If
					startTextGroup.CreateOrUpdatePassthroughAttribute(propertyName, eventAttributeValue)
				End If
			End If
		End Sub

		''' <summary>
		''' Deletes propName="..." from each tag that starts with the node text, and returns True if
		''' anything was removed. Within a tag only the first match before its '&gt;' is removed.
		''' Only double-quoted values are handled, and a value whose closing quote lies beyond
		''' '&gt;' is left alone. Example: in &lt;img alt="x" src="y"&gt; with propName "alt", the
		''' text alt="x" is cut, leaving &lt;img  src="y"&gt; with a double space.
		''' </summary>
		Private Function RemoveTagAttribute(ByVal node As String, ByVal propName As String, ByVal htmlTextAsStringBuilder As StringBuilder) As Boolean
			Dim propExists As Boolean = False
			Dim htmlString As String = htmlTextAsStringBuilder.ToString
			Dim nodeIndexStart As Integer = htmlString.IndexOf(node, StringComparison.InvariantCulture)
			While nodeIndexStart > -1
				Dim propIndexStart As Integer = htmlString.IndexOf(propName & "=", nodeIndexStart, StringComparison.InvariantCulture)
				Dim tagIndexEnd As Integer = htmlString.IndexOf(">", nodeIndexStart, StringComparison.InvariantCulture)
				If propIndexStart > -1 AndAlso propIndexStart < tagIndexEnd Then
					' Adding the name length plus 2 skips the '=' and the opening quote, so this
					' finds the closing quote; the removal then runs from the name through that
					' quote.
					Dim quoteIndex As Integer = htmlString.IndexOf("""", propIndexStart + propName.Length + 2, StringComparison.InvariantCulture)
					If quoteIndex > -1 AndAlso quoteIndex < tagIndexEnd Then
						htmlTextAsStringBuilder.Remove(propIndexStart, quoteIndex - propIndexStart + 1)
						htmlString = htmlTextAsStringBuilder.ToString
						' Removal shifts every later index, so the string snapshot and this tag's
						' '>' are recomputed before moving on.
						tagIndexEnd = htmlString.IndexOf(">", nodeIndexStart, StringComparison.InvariantCulture)
						propExists = True
					End If
				End If
				' With no '>' after the node there is no complete tag left to scan.
				If tagIndexEnd < 0 Then Exit While
				' Searching resumes from this tag's '>' so the same node is not matched again.
				nodeIndexStart = htmlString.IndexOf(node, tagIndexEnd, StringComparison.InvariantCulture)
			End While
			Return propExists
		End Function

		''' <summary>
		''' Turns each &lt;startTagName ...&gt; into &lt;startTagName ... /&gt; by inserting " /"
		''' before the tag's first '&gt;', and returns True if any tag changed. The flag is held as
		''' the string form of a Boolean and converted back on return. Example: &lt;br&gt; becomes
		''' &lt;br /&gt;, while &lt;br/&gt; is left alone because its "/&gt;" starts before its
		''' '&gt;'.
		''' </summary>
		Private Function MarkTagsSelfClosing(ByVal startTagName As String, ByVal htmlTextAsStringBuilder As StringBuilder) As Boolean
			Dim isXmlTagClosed As String = CStr(False)
			Dim htmlString As String = htmlTextAsStringBuilder.ToString
			Dim nodeStartTag As String = "<" & startTagName
			Dim nodeCloseEndTag1 As String = ">"
			Dim nodeCloseEndTag2 As String = "/>"
			Dim nodeIndexStart As Integer = htmlString.IndexOf(nodeStartTag, StringComparison.InvariantCulture)
			While nodeIndexStart > -1
				Dim nodeIndexClose1 As Integer = htmlString.IndexOf(nodeCloseEndTag1, nodeIndexStart, StringComparison.InvariantCulture)
				Dim nodeIndexClose2 As Integer = htmlString.IndexOf(nodeCloseEndTag2, nodeIndexStart, StringComparison.InvariantCulture)

				' Both searches start at the tag. The tag is treated as open when no "/>" follows
				' at all, or when the first '>' comes before the first "/>", which may belong to a
				' later tag.
				If nodeIndexClose2 = -1 OrElse nodeIndexClose1 < nodeIndexClose2 Then
					htmlTextAsStringBuilder.Insert(nodeIndexClose1, " /")
					isXmlTagClosed = CStr(True)
					htmlString = htmlTextAsStringBuilder.ToString
				End If
				If nodeIndexClose1 < 0 Then Exit While
				' nodeIndexClose1 still holds the pre-insert position, which now points into the
				' inserted " /". That is past this tag's start, so the next search cannot find the
				' same tag again.
				nodeIndexStart = htmlString.IndexOf(nodeStartTag, nodeIndexClose1, StringComparison.InvariantCulture)
			End While
			Return CBool(isXmlTagClosed)
		End Function

		''' <summary>
		''' Adds name="value" to each &lt;startTagName tag that has no name= before its first
		''' '&gt;', and returns True if any tag changed. The text goes just before '&gt;' or, for a
		''' self-closing tag, before the '/', with a space on each side. Example: &lt;input
		''' type="x"/&gt; with name "id" and value "a" becomes &lt;input type="x" id="a" /&gt;.
		''' </summary>
		Private Function InsertTagAttribute(ByVal startTagName As String, ByVal passThroughPropertyName As String, ByVal propertyValue As String, ByVal htmlTextAsStringBuilder As StringBuilder) As Boolean
			Dim satifiesPassThrough As Boolean = False
			Dim nodeStartTag As String = "<" & startTagName
			Dim nodeEndTag1 As String = ">"
			Dim propertyForSearchPattern As String = passThroughPropertyName & "="
			Dim propertyForInsertPattern As String = " " & passThroughPropertyName & "=""" & propertyValue & """ "
			Dim htmlString As String = htmlTextAsStringBuilder.ToString
			Dim nodeIndexStart As Integer = htmlString.IndexOf(nodeStartTag, StringComparison.InvariantCulture)
			While nodeIndexStart > -1
				Dim nodeIndexClose1 As Integer = htmlString.IndexOf(nodeEndTag1, nodeIndexStart, StringComparison.InvariantCulture)
				Dim propIndexStart As Integer = htmlString.IndexOf(propertyForSearchPattern, nodeIndexStart, StringComparison.InvariantCulture)
				' A name= match that lies beyond this tag's '>' belongs to later markup, so this
				' tag still counts as lacking the attribute.
				If propIndexStart = -1 OrElse nodeIndexClose1 < propIndexStart Then
					' Stepping back one character places the insert before "/>" and keeps the tag
					' self-closing.
					If htmlTextAsStringBuilder(nodeIndexClose1 - 1) = "/" Then
						nodeIndexClose1 = nodeIndexClose1 - 1
					End If
					htmlTextAsStringBuilder.Insert(nodeIndexClose1, propertyForInsertPattern)
					htmlString = htmlTextAsStringBuilder.ToString
					satifiesPassThrough = True
				End If
				If nodeIndexClose1 < 0 Then Exit While
				' Resuming from the pre-insert close index lands inside the inserted text, past
				' this tag's start.
				nodeIndexStart = htmlString.IndexOf(nodeStartTag, nodeIndexClose1, StringComparison.InvariantCulture)
			End While
			Return satifiesPassThrough
		End Function

		''' <summary>
		''' Collects the start tags, closing tags and attribute names found in the given html.
		''' </summary>
		''' <param name="xhtml">The xhtml for the given page</param>
		''' <returns>an array of elements (grouped for search)</returns>
		''' <remarks></remarks>
		Private Function ExtractTagTokens(ByVal xhtml As String) As String()
			' The first pattern matches an opening or closing tag name plus the whitespace or '>'
			' after it; adjacent opening tags such as <tr><td> form one match. The second pattern
			' matches each attribute name with its leading whitespace and '='. Example: <div
			' id="a"> yields "<div " and " id=". A tag name containing anything other than letters
			' and digits, such as a colon prefix, does not match the tag pattern.
			Dim startTagPattern As String = "(<[a-zA-Z0-9]+[\s>]+)+|(</[a-zA-Z0-9]+[\s>]+)+"
			Dim startSubTagsPattern As String = "\s[a-zA-Z0-9]+="
			Dim allTagsList As New ArrayList(500)
			Dim processStartMatch As System.Text.RegularExpressions.Match
			Dim allTagsRegex As New Regex(startTagPattern)
			processStartMatch = allTagsRegex.Match(xhtml)
			While processStartMatch.Success
				' Every tag match is added before any attribute match, so the array holds all tags
				' first and then all attributes, duplicates included.
				allTagsList.Add(processStartMatch.Value)
				processStartMatch = processStartMatch.NextMatch()
			End While

			Dim allPropertiesRegex As New Regex(startSubTagsPattern)
			Dim processSubTagsMatch As System.Text.RegularExpressions.Match
			processSubTagsMatch = allPropertiesRegex.Match(xhtml)
			While processSubTagsMatch.Success
				allTagsList.Add(processSubTagsMatch.Value)
				processSubTagsMatch = processSubTagsMatch.NextMatch()
			End While

			' Only match values are added, so the typed String array conversion cannot meet a
			' non-string element.
			Return CType(allTagsList.ToArray(GetType(String)), String())
		End Function

		''' <summary>
		''' Runs the 4.0 upgrade steps in a fixed order; page and layout rewrites come before the
		''' shared-file copies at the end.
		''' </summary>
		Private Sub ProcessProjectFiles()
			Dim commpcodeLanguage As System.Management.CodeLanguage
			Dim languageFileExtension As String
			Dim theLayoutFiles() As IO.FileInfo
			Dim foundFiles() As IO.FileInfo
			Dim currentFile As IO.FileInfo
			Dim tables() As Schema.TableDefinition2
			Dim designatedAccessLevels As String
			Dim activeTheme As String

			Dim compilerVersion As New Version(4, 0, 0)

			' Returns when the version is equal or greater, so 3.2 proceeds while 4.0 and 4.1 stop
			' here.
			If Not (ProjectVersion < compilerVersion) Then
				Exit Sub
			End If

			Me.CopyPaginationFiles()
			Me.UpgradeSignInAndShared()

			' Runs before the page search, so a moved start or error page is found in Security.
			' The Boolean result travels as its string form and is turned back with CBool for each
			' layout upgrade.
			designatedAccessLevels = CStr(Me.MoveSharedPagesToSecurity())
			foundFiles = BaseClasses.Utils.FileUtils.FindFiles(New IO.DirectoryInfo(Me.ProjectPath), "*.html", True)
			For Each currentFile In foundFiles
				' The page file is upgraded first. The string then returned by
				' DesignerUtilities.ToDisplayPath is used as the page markup, edited in the buffer
				' and written back to the same path.
				Call Me.UpgradePageFiles(currentFile)
				Dim rawHTML As String = DesignerUtilities.ToDisplayPath(currentFile.FullName)
				Dim wcHTMLWeb As StringBuilder = New StringBuilder(rawHTML)
				Me.UpgradePageDesign(currentFile.FullName, wcHTMLWeb)
				Me.SwapEnterKeyCaptureTags(wcHTMLWeb)
				Me.WriteFileText(currentFile.FullName, wcHTMLWeb.ToString, False)

				' Called only after the rewritten markup has been written.
				Me.EnsureValidationSummary(currentFile)

				' The layout path is the page path lower-cased with .html replaced by .xml; for
				' example C:\P\Shared\Home.html gives c:\p\shared\home.xml.
				Dim layoutFile As String = BaseClasses.Utils.StringUtils.InvariantLCase(currentFile.FullName).Replace(".html", ".xml")
				If IO.File.Exists(layoutFile) Then
					Me.UpgradeComponentFile(layoutFile, CBool(designatedAccessLevels))
				End If

			Next
			' The control code file search follows the project language: *.controls.vb, or
			' *.controls.cs for C# projects.
			languageFileExtension = "vb"
			commpcodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
			If commpcodeLanguage = System.Management.CodeLanguage.CSharp Then
				languageFileExtension = "cs"
			End If
			theLayoutFiles = BaseClasses.Utils.FileUtils.FindFiles(New IO.DirectoryInfo(Me.ProjectPath), "*.controls." & languageFileExtension, True)
			For Each currentFile In theLayoutFiles
				Me.BackupControlFile(currentFile)
			Next

			activeTheme = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))
			' Once MigrationApplied is True, later calls skip the theme copy. The paths it returns
			' are added to PendingFiles.
			If MigrationApplied = False Then
				Dim assetsCopiedResults As System.Collections.Generic.List(Of String) = WizardHelpers.CopyThemeFiles(ProjectPath, activeTheme, True, True, True, False, ProjectVersion, False, DeferWrites)
				If Not (assetsCopiedResults Is Nothing) AndAlso assetsCopiedResults.Count > 0 Then
					PendingFiles.AddRange(assetsCopiedResults)
				End If
				MigrationApplied = True
			End If

			tables = DesignerContext.GetNonLinkedTables()
			Me.BackUpDataAccessClasses(tables)

			' These shared copies and edits run after the page loop. RemoveEnterKeyCaptureTags
			' therefore edits the start page after SwapEnterKeyCaptureTags has already run on it.
			Me.MigrateScriptFiles()
			Me.ProcessResourceFiles()
			Me.CopyDateSelectorImage()
			Me.CopyDateSelectorFiles2()
			Me.CopyLanguageFiles()
			Me.CopyLargeListSelectorFiles()
			Me.CopyExportFieldValuePage()
			Me.CopyBaseApplicationPages()
			Me.CopyGlobalAsaxFiles()
			Me.AddSearchFilterTypeAhead()
			Me.RemoveEnterKeyCaptureTags()
			Me.ApplyDesignerSettings()
			Me.FlipDateSelectorArrows()
		End Sub

		''' <summary>
		''' When the Save button's enter-key capture begin/end pair sits inside the Cancel button's
		''' pair, the two pairs are exchanged so that the Save pair becomes the outer one. Any other
		''' arrangement, or a missing marker, leaves the buffer unchanged.
		''' </summary>
		Friend Sub SwapEnterKeyCaptureTags(ByVal htmlBuff As Text.StringBuilder)
			Dim htmlCancelBtnBefore As String = "<%= SystemUtils.GenerateEnterKeyCaptureBeginTag(FindControl(""CancelButton:Button"")) %>"
			Dim htmlCancelBtnAfter As String = "<%= SystemUtils.GenerateEnterKeyCaptureEndTag(FindControl(""CancelButton:Button"")) %>"
			Dim htmlSaveBtnBefore As String = "<%= SystemUtils.GenerateEnterKeyCaptureBeginTag(FindControl(""SaveButton:Button"")) %>"
			Dim htmlSaveBtnAfter As String = "<%= SystemUtils.GenerateEnterKeyCaptureEndTag(FindControl(""SaveButton:Button"")) %>"

			' Only the $_Button form of the control names is searched, because these assignments
			' replace the colon forms set just above.
			htmlCancelBtnBefore = "<%= SystemUtils.GenerateEnterKeyCaptureBeginTag(FindControl(""CancelButton$_Button"")) %>"
			htmlCancelBtnAfter = "<%= SystemUtils.GenerateEnterKeyCaptureEndTag(FindControl(""CancelButton$_Button"")) %>"
			htmlSaveBtnBefore = "<%= SystemUtils.GenerateEnterKeyCaptureBeginTag(FindControl(""SaveButton$_Button"")) %>"
			htmlSaveBtnAfter = "<%= SystemUtils.GenerateEnterKeyCaptureEndTag(FindControl(""SaveButton$_Button"")) %>"

			Dim cancelIndexBefore As Integer = htmlBuff.ToString.IndexOf(htmlCancelBtnBefore, StringComparison.InvariantCulture)
			Dim cancelIndexAfter As Integer = htmlBuff.ToString.IndexOf(htmlCancelBtnAfter, StringComparison.InvariantCulture)

			' Without both Cancel markers there is nothing to reorder.
			If cancelIndexBefore <= -1 OrElse cancelIndexAfter <= -1 Then
				Return
			End If

			Dim saveIndexBefore As Integer = htmlBuff.ToString.IndexOf(htmlSaveBtnBefore, StringComparison.InvariantCulture)
			Dim saveIndexAfter As Integer = htmlBuff.ToString.IndexOf(htmlSaveBtnAfter, StringComparison.InvariantCulture)

			' Example: with Cancel begin at 10, Save begin at 40, Save end at 90 and Cancel end at
			' 120, Save is nested in Cancel and the swap runs.
			If saveIndexBefore > cancelIndexBefore AndAlso saveIndexBefore < cancelIndexAfter AndAlso saveIndexAfter > saveIndexBefore AndAlso saveIndexAfter < cancelIndexAfter Then
				' The placeholders keep the exchange from turning both pairs into the same text.
				' Replace acts on every occurrence, not just the first.
				htmlBuff.Replace(htmlCancelBtnBefore, "TEMP_CANCEL_BEGIN_TAG")
				htmlBuff.Replace(htmlCancelBtnAfter, "TEMP_CANCEL_END_TAG")
				htmlBuff.Replace(htmlSaveBtnBefore, htmlCancelBtnBefore)
				htmlBuff.Replace(htmlSaveBtnAfter, htmlCancelBtnAfter)
				htmlBuff.Replace("TEMP_CANCEL_BEGIN_TAG", htmlSaveBtnBefore)
				htmlBuff.Replace("TEMP_CANCEL_END_TAG", htmlSaveBtnAfter)
			End If

		End Sub

		''' <summary>
		''' For right-to-left themes, swaps the left/right and beginning/end arrow image references
		''' in Shared\DateSelector.html. Each swap runs only while the left image (or begin image)
		''' appears before its partner in the original text. A swapped file fails that test, so
		''' running this again does not flip the arrows back.
		''' </summary>
		Friend Sub FlipDateSelectorArrows()
			Dim isRTLApp As Boolean = SharedUtils.IsAppThemeRightToLeft(Me.ProjectPath, ProjectVersion)
			If isRTLApp Then
				Dim ShareSearchImageFile As String = Me.ProjectPath & "\Shared\DateSelector.html"
				' Each search string includes the closing quote, so only a file name that ends an
				' attribute value matches.
				Dim searchBegImage As String = "/arrow_beg.gif"""
				Dim searchLeftImage As String = "/arrow_left.gif"""
				Dim searchRightImage As String = "/arrow_right.gif"""
				Dim searchEndImage As String = "/arrow_end.gif"""
				Dim searchTempImage As String = "ISD_TEMP_IMAGE"
				Dim xhtml As String = Nothing
				Dim wbStrBuf As System.Text.StringBuilder = Nothing
				Dim isFileExists As Boolean = False

				If IO.File.Exists(ShareSearchImageFile) Then
					xhtml = DesignerUtilities.ToDisplayPath(ShareSearchImageFile)
					wbStrBuf = New System.Text.StringBuilder(xhtml)
					isFileExists = True
				End If

				If isFileExists Then
					' Positions are taken from the original xhtml, not from the buffer, so the
					' second check is not affected by the first swap.
					If xhtml.IndexOf(searchLeftImage, StringComparison.InvariantCulture) < xhtml.IndexOf(searchRightImage, StringComparison.InvariantCulture) Then
						wbStrBuf.Replace(searchLeftImage, searchTempImage)
						wbStrBuf.Replace(searchRightImage, searchLeftImage)
						wbStrBuf.Replace(searchTempImage, searchRightImage)
					End If
					If xhtml.IndexOf(searchBegImage, StringComparison.InvariantCulture) < xhtml.IndexOf(searchEndImage, StringComparison.InvariantCulture) Then
						wbStrBuf.Replace(searchBegImage, searchTempImage)
						wbStrBuf.Replace(searchEndImage, searchBegImage)
						wbStrBuf.Replace(searchTempImage, searchEndImage)
					End If
				End If
				' The file is written only when it existed, since the buffer is otherwise Nothing.
				If isFileExists Then
					Call Me.WriteFileText(ShareSearchImageFile, wbStrBuf.ToString, False)
				End If
			End If
		End Sub

		Friend Sub ApplyDesignerSettings()
			DesignerContext.ApplyMenuStyle(ProjectPath)
		End Sub

		Friend Sub RemoveEnterKeyCaptureTags()
			' The start page setting becomes a project-relative html path, its case kept (the file's
			' name where names are case-sensitive), so "Shared/SignIn.aspx" becomes "Shared\SignIn.html".
			Dim requestPath As String = If(DesignerContext.GetConfigValueKey6(), "").Replace("/", "\").Replace(".aspx", ".html")
			' An empty or missing setting (Nothing becomes "" through If) leaves all pages
			' untouched.
			If requestPath.Trim <> "" Then
				Dim defaultLanguage As String = DesignerContext.GetApplicationShortName()
				' Any "\"-prefixed segment equal to the application short name is cut out, leaving
				' a path relative to ProjectPath.
				requestPath = requestPath.Replace("\" & defaultLanguage, "")
				Dim startPage As String = Me.ProjectPath & "\" & requestPath
				Dim strHtml As String = DesignerUtilities.ToDisplayPath(startPage)
				' All four Save and Cancel capture markers are stripped from the start page alone.
				' The file is rewritten even when none were present.
				strHtml = strHtml.Replace("<%= SystemUtils.GenerateEnterKeyCaptureBeginTag(FindControl(""SaveButton$_Button"")) %>", "")
				strHtml = strHtml.Replace("<%= SystemUtils.GenerateEnterKeyCaptureEndTag(FindControl(""SaveButton$_Button"")) %>", "")
				strHtml = strHtml.Replace("<%= SystemUtils.GenerateEnterKeyCaptureBeginTag(FindControl(""CancelButton$_Button"")) %>", "")
				strHtml = strHtml.Replace("<%= SystemUtils.GenerateEnterKeyCaptureEndTag(FindControl(""CancelButton$_Button"")) %>", "")
				Call Me.WriteFileText(startPage, strHtml, False)
			End If
		End Sub

		''' <summary>
		''' Moves the pages named by GetConfigValueKey6 and GetConfigValueKey7 from shared to
		''' Security when their paths contain "shared\". Each move carries the .html and .xml, sets
		''' GenerateDirectory to Security in the layout, and points the setting at
		''' Security/&lt;name&gt;. In deferred mode the layout is only queued, and the setting and
		''' layout stay unchanged. The result is True after any rewrite, or as soon as the error
		''' page is queued in deferred mode. A start page queued in deferred mode leaves it False.
		''' </summary>
		Friend Function MoveSharedPagesToSecurity() As Boolean
			' The path is lower-cased here, so the file names derived from it are lower case.
			Dim requestPath As String = StringUtils.InvariantLCase(If(DesignerContext.GetConfigValueKey6(), "")).Replace("/", "\").Replace(".aspx", ".html")
			Dim defaultLanguage As String = DesignerContext.GetApplicationShortName()
			requestPath = requestPath.Replace("\" & defaultLanguage, "")

			Dim webConfigFileShared As String = Me.ProjectPath & "\Web.config"
			Dim rtlDone As Boolean = False
			' Example: "/Shared/SignIn.aspx" becomes "\shared\signin.html", which contains
			' "shared\" and is moved; "Home.aspx" is not.
			If StringUtils.InvariantLCase(requestPath).IndexOf(StringUtils.InvariantLCase("shared\"), StringComparison.InvariantCulture) > -1 Then
				' FileInfo is used only for its Name, the last path segment.
				Dim sharedFileName As New IO.FileInfo(requestPath)
				Dim startPageName As String = sharedFileName.Name
				Dim startPageInSecDir As String = Me.ProjectPath & "\Security\" & startPageName
				Dim sharedFilePath As String = Me.ProjectPath & "\shared\" & startPageName
				If IO.File.Exists(sharedFilePath) Then
					' The page is upgraded while still in shared, so the copy placed in Security
					' is already upgraded.
					Me.UpgradePageFiles(New IO.FileInfo(sharedFilePath))
				End If

				Dim securityPath As String = Me.ProjectPath & "\Security"
				If Not IO.Directory.Exists(securityPath) Then
					IO.Directory.CreateDirectory(securityPath)
				End If

				Call Me.ReplaceFile(sharedFilePath, startPageInSecDir, True)
				Dim startPageInSecDirLayout As String = Me.ProjectPath & "\Security\" & startPageName.Replace(".html", ".xml")
				Dim startPageInSharedDirLayout As String = Me.ProjectPath & "\shared\" & startPageName.Replace(".html", ".xml")
				Call Me.ReplaceFile(startPageInSharedDirLayout, startPageInSecDirLayout, True)

				' Back up the start page's .aspx file in the Security folder
				Dim startPageInSecDirAspx As String = Me.ProjectPath & "\Security\" & startPageName.Replace(".html", ".aspx")
				Dim startPageBackInSecDirAspx As String = Me.ProjectPath & "\Security\" & startPageName.Replace(".html", ".aspx") & ".back"
				If IO.File.Exists(startPageInSecDirAspx) Then
					Call Me.ReplaceFile(startPageInSecDirAspx, startPageBackInSecDirAspx, True)
				End If

				If DeferWrites Then
					' Add files to inventory list...
					Dim isAlreadyPresent As Boolean = MigrationHelpers.CheckIfSaveSuccess(startPageInSecDirLayout, False, False, "saved")
					If isAlreadyPresent = False Then
						PendingFiles.Add(startPageInSecDirLayout)
					End If
				Else
					Dim bufferToString As String = DesignerUtilities.ToDisplayPath(startPageInSecDirLayout)
					Dim docScriptSessionOutput As New System.Text.StringBuilder(bufferToString)

					Dim definitionCmps As ComponentDefinition
					definitionCmps = New ComponentDefinition
					' The moved layout is parsed, given GenerateDirectory "Security" and written
					' back over the same path.
					definitionCmps.FromStrXml(docScriptSessionOutput.ToString)
					definitionCmps.UpdateSelfAttribute("GenerateDirectory", "Security")
					definitionCmps.PrintToFile(startPageInSecDirLayout)
					' The new value keeps the case of the original setting, because it is built
					' from the setting itself rather than from the lower-cased path. For example,
					' "Shared/SignIn.aspx" becomes "Security/SignIn.aspx".
					Dim newFileInfo As New IO.FileInfo(DesignerContext.GetConfigValueKey6())
					Dim newStartPageName As String = "Security/" & newFileInfo.Name
					DesignerContext.SetConfigValueKey6(newStartPageName)
					rtlDone = True
				End If
			End If

			' The error page follows the same steps as the start page, with GetConfigValueKey7 and
			' SetConfigValueKey7 and no .aspx backup.
			Dim errorPageName As String = StringUtils.InvariantLCase(If(DesignerContext.GetConfigValueKey7(), "")).Replace("/", "\").Replace(".aspx", ".html")
			If StringUtils.InvariantLCase(errorPageName).IndexOf(StringUtils.InvariantLCase("shared\"), StringComparison.InvariantCulture) > -1 Then
				Dim sharedFileName As New IO.FileInfo(errorPageName)
				Dim startPageName As String = sharedFileName.Name
				Dim startPageInSecDir As String = Me.ProjectPath & "\Security\" & startPageName
				Dim sharedFilePath As String = Me.ProjectPath & "\shared\" & startPageName
				If IO.File.Exists(sharedFilePath) Then
					Me.UpgradePageFiles(New IO.FileInfo(sharedFilePath))
				End If

				Dim securityPath As String = Me.ProjectPath & "\Security"
				If Not IO.Directory.Exists(securityPath) Then
					IO.Directory.CreateDirectory(securityPath)
				End If

				Call Me.ReplaceFile(sharedFilePath, startPageInSecDir, True)
				Dim startPageInSecDirLayout As String = Me.ProjectPath & "\Security\" & startPageName.Replace(".html", ".xml")
				Dim startPageInSharedDirLayout As String = Me.ProjectPath & "\shared\" & startPageName.Replace(".html", ".xml")
				Call Me.ReplaceFile(startPageInSharedDirLayout, startPageInSecDirLayout, True)

				If DeferWrites Then
					' Add files to inventory list...
					Dim isAlreadyPresent As Boolean = MigrationHelpers.CheckIfSaveSuccess(startPageInSecDirLayout, False, False, "saved")
					If isAlreadyPresent = False Then
						PendingFiles.Add(startPageInSecDirLayout)
					End If
					' Returns early, so no later steps run after the error page is queued.
					Return True
				Else
					Dim bufferToString As String = DesignerUtilities.ToDisplayPath(startPageInSecDirLayout)
					Dim docScriptSessionOutput As New System.Text.StringBuilder(bufferToString)

					Dim definitionCmps As ComponentDefinition
					definitionCmps = New ComponentDefinition
					definitionCmps.FromStrXml(docScriptSessionOutput.ToString)
					definitionCmps.UpdateSelfAttribute("GenerateDirectory", "Security")
					definitionCmps.PrintToFile(startPageInSecDirLayout)
					Dim newFileInfo As New IO.FileInfo(DesignerContext.GetConfigValueKey7())
					Dim newStartPageName As String = "Security/" & newFileInfo.Name
					DesignerContext.SetConfigValueKey7(newStartPageName)
					rtlDone = True
				End If

			End If
			Return rtlDone

		End Function

		''' <summary>
		''' Copies Global.asax, its .resx and its language code file from the folder named by
		''' GetProjectFileName into the application directory, applying ReplaceTemplateTokens to
		''' each copy. The code file goes beside Global.asax, or into App_Code when
		''' IsFrameworkVersionTwo or FrameworkInfo returns True.
		''' </summary>
		Friend Sub CopyGlobalAsaxFiles()
			Const globalasaxFile As String = "Global.asax"

			Dim codegenFolder As String = DesignerContext.GetProjectFileName() & "\"

			' Despite its name, this holds the code file extension, "vb" or "cs".
			Dim compilerVersion As String = "vb"

			Dim commpcodeLanguage As System.Management.CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
			If commpcodeLanguage = System.Management.CodeLanguage.CSharp Then
				compilerVersion = "cs"
			End If

			Dim sharedCodegenFolder As String = codegenFolder & "Shared\"
			Dim appsharedCodegenFolder As String = codegenFolder & "App_Code\Shared\"

			Dim shareFolder As String = SharedUtils.GetApplicationDirectory() & "\Shared\"
			Dim appshareFolder As String = SharedUtils.GetApplicationDirectory() & "\App_Code\Shared\"

			Dim codegenFile As String = codegenFolder & globalasaxFile
			Dim sharedFile As String = SharedUtils.GetApplicationDirectory() & "\" & globalasaxFile
			Call Me.CopyFileIfExists(codegenFile, sharedFile)
			Call Me.ReplaceTemplateTokens(sharedFile)

			Dim codegenFileResx As String = codegenFolder & globalasaxFile & ".resx"
			Dim sharedFileResx As String = SharedUtils.GetApplicationDirectory() & "\" & globalasaxFile & ".resx"
			Call Me.CopyFileIfExists(codegenFileResx, sharedFileResx)
			Call Me.ReplaceTemplateTokens(sharedFileResx)

			' And evaluates both calls; this branch runs only when both return False.
			If Not DesignerContext.IsFrameworkVersionTwo() And Not DesignerContext.FrameworkInfo() Then
				Dim codegenFileLang As String = codegenFile & "." & compilerVersion
				Dim sharedFileLang As String = sharedFile & "." & compilerVersion
				Call Me.CopyFileIfExists(codegenFileLang, sharedFileLang)
				Me.ReplaceTemplateTokens(sharedFileLang)
			Else
				Dim CsSharedFile As String = codegenFolder & "App_Code\" & globalasaxFile & "." & compilerVersion
				Dim AppSharedFile As String = SharedUtils.GetApplicationDirectory() & "\App_Code\" & globalasaxFile & "." & compilerVersion
				Call Me.CopyFileIfExists(CsSharedFile, AppSharedFile)

				Me.ReplaceTemplateTokens(AppSharedFile)
			End If

		End Sub

		''' <summary>
		''' Copies Shared\ExportFieldValue.aspx and its language code file from the code generation
		''' folder into the application's Shared folder, and applies ReplaceTemplateTokens to each.
		''' Example for a C# project: Shared\ExportFieldValue.aspx.cs.
		''' </summary>
		Friend Sub CopyExportFieldValuePage()
			Const genFilePrefix As String = "ExportFieldValue.aspx"

			Dim codegenFolder As String = DesignerContext.GetProjectFileName() & "\"

			Dim compilerVersion As String = "vb"

			Dim commpcodeLanguage As System.Management.CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
			If commpcodeLanguage = System.Management.CodeLanguage.CSharp Then
				compilerVersion = "cs"
			End If

			Dim sharedCodegenFolder As String = codegenFolder & "Shared\"
			Dim appsharedCodegenFolder As String = codegenFolder & "App_Code\Shared\"

			Dim shareFolder As String = SharedUtils.GetApplicationDirectory() & "\Shared\"
			Dim appshareFolder As String = SharedUtils.GetApplicationDirectory() & "\App_Code\Shared\"

			Dim codegenFile As String = sharedCodegenFolder & genFilePrefix
			Dim sharedFile As String = shareFolder & genFilePrefix
			Call Me.CopyFileIfExists(codegenFile, sharedFile)
			Call Me.ReplaceTemplateTokens(sharedFile)

			Dim codegenFileLang As String = codegenFile & "." & compilerVersion
			Dim sharedFileLang As String = sharedFile & "." & compilerVersion
			Call Me.CopyFileIfExists(codegenFileLang, sharedFileLang)
			Call Me.ReplaceTemplateTokens(sharedFileLang)

		End Sub


		' ***********************************************************************************************************************
		Private Sub BackupControlFile(ByVal theFile As IO.FileInfo)
			' Renames a control code file to <name>.back and logs its deletion.
			' SignIn_Control.Controls with the file's own extension, compared case-insensitively,
			' stays in place. Example: Home.Controls.vb becomes Home.Controls.vb.back.
			Dim pageName As String = theFile.FullName
			Dim pageShortName As String = theFile.Name

			If StringUtils.InvariantLCase(pageShortName) <> StringUtils.InvariantLCase("SignIn_Control.Controls" & theFile.Extension) Then
				Dim backupName As String = pageName & ".back"
				If IO.File.Exists(pageName) Then
					Call Me.ReplaceFile(pageName, backupName, True)
					Call Me.LogDelete(pageName)
				End If
			End If
		End Sub

		''' <summary>
		''' Deletes the old Shared\LargeListSelector .html and .xml design files. It then copies the
		''' .aspx page, its code file and its .Controls code file from the code generation folder,
		''' applying ReplaceTemplateTokens to each.
		''' </summary>
		Private Sub CopyLargeListSelectorFiles()
			Const genLargeListSelectorPrefix As String = "LargeListSelector"

			Dim codegenFolder As String = DesignerContext.GetProjectFileName() & "\"

			Dim compilerVersion As String = "vb"

			Dim commpcodeLanguage As System.Management.CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
			If commpcodeLanguage = System.Management.CodeLanguage.CSharp Then
				compilerVersion = "cs"
			End If

			Dim sharedCodegenFolder As String = codegenFolder & "Shared\"
			Dim appsharedCodegenFolder As String = codegenFolder & "App_Code\Shared\"

			Dim shareFolder As String = SharedUtils.GetApplicationDirectory() & "\Shared\"
			Dim appshareFolder As String = SharedUtils.GetApplicationDirectory() & "\App_Code\Shared\"

			Dim filePathHtml As String = shareFolder & genLargeListSelectorPrefix & ".html"
			Call Me.DeleteFileIfExists(filePathHtml, True)
			Dim filePathXml As String = shareFolder & genLargeListSelectorPrefix & ".xml"
			Call Me.DeleteFileIfExists(filePathXml, True)

			Dim codegenFile As String = sharedCodegenFolder & genLargeListSelectorPrefix & ".aspx"
			Dim sharedFile As String = shareFolder & genLargeListSelectorPrefix & ".aspx"
			Call Me.CopyFileIfExists(codegenFile, sharedFile)
			Call Me.ReplaceTemplateTokens(sharedFile)

			Dim codegenFileLang As String = codegenFile & "." & compilerVersion
			Dim sharedFileLang As String = sharedFile & "." & compilerVersion
			Call Me.CopyFileIfExists(codegenFileLang, sharedFileLang)
			Call Me.ReplaceTemplateTokens(sharedFileLang)

			' The .Controls file goes to Shared, or to App_Code\Shared when either framework check
			' returns True. Source and target switch folders together.
			If Not DesignerContext.IsFrameworkVersionTwo() AndAlso Not DesignerContext.FrameworkInfo() Then
				Dim controlsSharedFile As String = shareFolder & genLargeListSelectorPrefix & ".Controls." & compilerVersion
				Call Me.CopyFileIfExists(sharedCodegenFolder & genLargeListSelectorPrefix & ".Controls." & compilerVersion, controlsSharedFile)
				Call Me.ReplaceTemplateTokens(controlsSharedFile)
			Else
				Dim controlsAppSharedFile As String = appshareFolder & genLargeListSelectorPrefix & ".Controls." & compilerVersion
				Call Me.CopyFileIfExists(appsharedCodegenFolder & genLargeListSelectorPrefix & ".Controls." & compilerVersion, controlsAppSharedFile)
				Call Me.ReplaceTemplateTokens(controlsAppSharedFile)
			End If

		End Sub

		''' <summary>
		''' Copies the base page and control classes and the two hyperlink classes, in the project
		''' language, from the code generation Shared folder to the application's Shared folder,
		''' running ReplaceTemplateTokens on each.
		''' </summary>
		Private Sub CopyBaseApplicationPages()
			Const baseApplicationPagePrefix As String = "BaseApplicationPage"
			Const baseApplicationRecordControlPrefix As String = "BaseApplicationRecordControl"
			Const baseApplicationTableControlPrefix As String = "BaseApplicationTableControl"
			Const baseApplicationUserControlPrefix As String = "BaseApplicationUserControl"
			Const baseApplicationMenuControlPrefix As String = "BaseApplicationMenuControl"
			Const fvDsHyperLinkPrefix As String = "FvDsHyperLink"
			Const fvLlsHyperLinkPrefix As String = "FvLlsHyperLink"

			Dim codegenFolder As String = DesignerContext.GetProjectFileName() & "\"

			Dim compilerVersion As String = "vb"

			Dim commpcodeLanguage As System.Management.CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()
			If commpcodeLanguage = System.Management.CodeLanguage.CSharp Then
				compilerVersion = "cs"
			End If

			Dim sharedCodegenFolder As String = codegenFolder & "Shared\"
			Dim sharedFolder As String = SharedUtils.GetApplicationDirectory() & "\Shared\"

			' Under either framework check, both the source and target folders switch to
			' App_Code\Shared.
			If DesignerContext.IsFrameworkVersionTwo() OrElse DesignerContext.FrameworkInfo() Then
				sharedCodegenFolder = codegenFolder & "App_Code\Shared\"
				sharedFolder = SharedUtils.GetApplicationDirectory() & "\App_Code\Shared\"
			End If

			' Shared\BaseApplicationPage
			Dim codegenFile As String = sharedCodegenFolder & baseApplicationPagePrefix & "." & compilerVersion
			Dim sharedFile As String = sharedFolder & baseApplicationPagePrefix & "." & compilerVersion
			Call Me.CopyFileIfExists(codegenFile, sharedFile)
			Call Me.ReplaceTemplateTokens(sharedFile)

			' Shared\BaseApplicationRecordControl
			codegenFile = sharedCodegenFolder & baseApplicationRecordControlPrefix & "." & compilerVersion
			sharedFile = sharedFolder & baseApplicationRecordControlPrefix & "." & compilerVersion
			Call Me.CopyFileIfExists(codegenFile, sharedFile)
			Call Me.ReplaceTemplateTokens(sharedFile)

			' Shared\BaseApplicationTableControl
			codegenFile = sharedCodegenFolder & baseApplicationTableControlPrefix & "." & compilerVersion
			sharedFile = sharedFolder & baseApplicationTableControlPrefix & "." & compilerVersion
			Call Me.CopyFileIfExists(codegenFile, sharedFile)
			Call Me.ReplaceTemplateTokens(sharedFile)

			' Shared\BaseApplicationUserControl
			codegenFile = sharedCodegenFolder & baseApplicationUserControlPrefix & "." & compilerVersion
			sharedFile = sharedFolder & baseApplicationUserControlPrefix & "." & compilerVersion
			Call Me.CopyFileIfExists(codegenFile, sharedFile)
			Call Me.ReplaceTemplateTokens(sharedFile)

			' Shared\BaseApplicationMenuControl
			codegenFile = sharedCodegenFolder & baseApplicationMenuControlPrefix & "." & compilerVersion
			sharedFile = sharedFolder & baseApplicationMenuControlPrefix & "." & compilerVersion
			Call Me.CopyFileIfExists(codegenFile, sharedFile)
			Call Me.ReplaceTemplateTokens(sharedFile)

			Dim fvDsCodegenFile As String = sharedCodegenFolder & fvDsHyperLinkPrefix & "." & compilerVersion
			Dim fvDsSharedFile As String = sharedFolder & fvDsHyperLinkPrefix & "." & compilerVersion
			' Only FvDsHyperLink is gated by File.Exists here, so its token replacement is skipped
			' when the source is absent.
			If IO.File.Exists(fvDsCodegenFile) Then
				' Shared\FvDsHyperLink
				Call Me.CopyFileIfExists(fvDsCodegenFile, fvDsSharedFile)
				Call Me.ReplaceTemplateTokens(fvDsSharedFile)
			End If

			' Shared\FvLlsHyperLink
			codegenFile = sharedCodegenFolder & fvLlsHyperLinkPrefix & "." & compilerVersion
			sharedFile = sharedFolder & fvLlsHyperLinkPrefix & "." & compilerVersion
			Call Me.CopyFileIfExists(codegenFile, sharedFile)
			Call Me.ReplaceTemplateTokens(sharedFile)
		End Sub

		''' <summary>
		''' Replaces the project's Shared\Pagination design with the active theme's. The old .html
		''' and .xml are deleted, then the theme's Pagination.html is copied through
		''' ButtonLabelBuilder.CopyPaginationTemplate. No .xml is recreated in this method.
		''' </summary>
		Private Sub CopyPaginationFiles()

			Dim codeGenPaginationFile As String
			Dim sharedPaginationXmlFile As String
			Dim origPaginationHtmlFile As String

			' The theme named in the Theme option selects which design theme's Pagination.html is
			' used.
			Dim themeName As String = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))

			codeGenPaginationFile = SharedUtils.GetDesignThemesPath(themeName, "\Shared\Pagination.html")
			sharedPaginationXmlFile = Me.ProjectPath & "\Shared\Pagination.xml"
			origPaginationHtmlFile = Me.ProjectPath & "\Shared\Pagination.html"

			' Create the pagination html and xml
			Call Me.DeleteFileIfExists(origPaginationHtmlFile, True)
			Call Me.DeleteFileIfExists(sharedPaginationXmlFile, True)

			Call ButtonLabelBuilder.CopyPaginationTemplate(codeGenPaginationFile, origPaginationHtmlFile)

		End Sub

#Region " Utility Methods "

		''' <summary>
		''' For each listed layout control with a GEN:NAME, writes that name as InsideControl on the
		''' compositors of the controls it contains. For GEN:ITEMTEMPLATE and GEN:GROUP elements,
		''' the search goes one level deeper. Controls under an item template also get
		''' InsideItemTemplate set to "true". Any other child element with a GEN:NAME is marked
		''' directly. Names with no compositor in inCompDfn are skipped.
		''' </summary>
		Private Sub ApplyGroupNameToChildren(ByVal inCompDfn As ComponentDefinition, ByVal layoutControlList As XmlNodeList, ByVal xmlNss As XmlNamespaceManager)
			For Each controlBegTag As XmlElement In layoutControlList
				If (controlBegTag.Attributes("GEN:NAME") IsNot Nothing) Then
					Dim layoutCompName As String = controlBegTag.Attributes("GEN:NAME").Value
					Dim templateList As XmlElement() = Me.SelectGenElements(controlBegTag, xmlNss)
					For Each templateBegTag As XmlElement In templateList
						If templateBegTag.Name = "GEN:ITEMTEMPLATE" OrElse templateBegTag.Name = "GEN:GROUP" Then
							Dim controlList As XmlElement() = Me.SelectGenElements(templateBegTag, xmlNss)
							For Each controlTag As XmlElement In controlList
								If (controlTag.Attributes("GEN:NAME") IsNot Nothing) Then
									Dim compName As String = controlTag.Attributes("GEN:NAME").Value
									If inCompDfn.IsCompositorExisting(compName) Then
										Dim fvControlCompositor As ComponentAttributeGroup = inCompDfn.GetCompositor(compName)
										fvControlCompositor.CreateOrUpdateAttribute("InsideControl", layoutCompName)
										If templateBegTag.Name = "GEN:ITEMTEMPLATE" Then
											fvControlCompositor.CreateOrUpdateAttribute("InsideItemTemplate", "true")
										End If
									End If
								End If
							Next
						Else
							If (templateBegTag.Attributes("GEN:NAME") IsNot Nothing) Then
								Dim compName As String = templateBegTag.Attributes("GEN:NAME").Value
								If inCompDfn.IsCompositorExisting(compName) Then
									Dim fvControlCompositor As ComponentAttributeGroup = inCompDfn.GetCompositor(compName)
									fvControlCompositor.CreateOrUpdateAttribute("InsideControl", layoutCompName)
								End If
							End If
						End If
					Next
				End If
			Next
		End Sub

#End Region
	End Class

End Namespace
