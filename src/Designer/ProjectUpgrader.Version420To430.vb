' Upgrade steps that bring a generated web project forward: they delete files, add markers and
' popup markup to HTML pages, fill missing attributes into the XML component definitions beside
' those pages, and add import lines to control code files. Version-gated steps compare
' ProjectVersion with a fixed System.Version and, when the project is older, also stamp the
' "RegenerateFilesOlderThan" option with the current time. Text edits follow one pattern: find an
' anchor by index, skip the edit if its target text is already present, insert, and write back
' through WriteFileText. XML edits go through AddMissingAttributes, which only adds attributes a
' matched group lacks, so existing values are kept. With DeferWrites set, changed paths may be
' queued in PendingFiles instead of being saved directly.
Imports System.IO
Imports System.Text

Imports BaseClasses.Utils
Imports GalvaVik.DesignerUI

Namespace Designer
Partial Friend Class ProjectUpgrader

	''' <summary>
	''' Adds the "&lt;!-- InsertPrintButtonHere --&gt;" marker right after the first closing
	''' &lt;/td&gt; that follows the first "logoBG" cell. Nothing is added if the marker already
	''' appears anywhere, so repeated runs leave the file alone. Any exception is caught and
	''' dropped, and the file is then left unwritten.
	''' </summary>
	Private Sub InsertPrintButton(ByVal fileFullName As String)

		Try
			Dim tableCellStart As String = "<td class=""logoBG"">"

			' The string obtained for the path is treated as the file's text: it is searched here
			' and written back below.
			Dim fileAsString As String = DesignerUtilities.ToDisplayPath(fileFullName)

			' Both the text and the search strings are upper-cased invariantly, so matching
			' ignores case. Indexes found in the upper-cased copy are then applied to the original
			' text, which relies on upper-casing keeping the length.
			Dim fileAsStringUpper As String = StringUtils.InvariantUCase(fileAsString)

			Dim tableCellStartIndex As Integer = fileAsStringUpper.IndexOf(StringUtils.InvariantUCase(tableCellStart), StringComparison.InvariantCulture)

			Dim printButtonPukePoint As String = "<!-- InsertPrintButtonHere -->"

			If fileAsStringUpper.IndexOf(StringUtils.InvariantUCase(printButtonPukePoint), StringComparison.InvariantCulture) < 0 AndAlso tableCellStartIndex >= 0 Then

				Dim tableCellEnd As String = "</td>"
				' The search starts at the logoBG cell, so it finds the </td> that closes that
				' cell rather than one earlier in the page.
				Dim tableCellEndIndex As Integer = fileAsStringUpper.IndexOf(StringUtils.InvariantUCase(tableCellEnd), tableCellStartIndex, StringComparison.InvariantCulture)
				If tableCellEndIndex > 0 Then
					' Insert after the closing tag itself, e.g. "</td>" found at 140 gives 140 + 5
					' = 145.
					Dim insertIndex As Integer = tableCellEndIndex + tableCellEnd.Length
					fileAsString = fileAsString.Insert(insertIndex, printButtonPukePoint)
					Me.WriteFileText(fileFullName, fileAsString, False)
				End If
			End If
		Catch exc As Exception
			' The message is read into a local and nothing else is done with it.
			Dim tmp As String = exc.Message
		End Try
	End Sub

	''' <summary>
	''' Runs only for projects older than 4.2.0; a project at 4.2.0 or newer passes through
	''' unchanged. Obsolete files and .pdb files are removed first, then theme files are copied and
	''' framework-specific references adjusted, then popup markup and field definitions are added,
	''' and the regeneration timestamp is set last.
	''' </summary>
	Private Sub Upgrade()
		Dim version4_2_File_Introduced As New System.Version(4, 2, 0)

		If Me.ProjectVersion < version4_2_File_Introduced Then
			Me.RemoveObsoleteFiles()
			Dim pdbFile As FileInfo
			' Every .pdb file that FileUtils.FindFiles returns for the project folder is deleted.
			Dim pdbFiles() As FileInfo = FileUtils.FindFiles(New DirectoryInfo(Me.ProjectPath), "*.pdb", True)
			For Each pdbFile In pdbFiles
				Me.DeleteFileIfExists(pdbFile.FullName, True)
			Next
			' The extension is appended directly after ".aspx" to build the code-behind file names
			' deleted below.
			Dim languageExtension As String = Me.GetCodeFileExtension()
			Me.DeleteFileIfExists(Me.ProjectPath & "\ApplicationWebForm.js", True)
			Me.DeleteFileIfExists(Me.ProjectPath & "\Shared\ExportFieldValue.aspx" & languageExtension, True)

			Me.DeleteFileIfExists(Me.ProjectPath & "\Shared\ShowCrystalReport.aspx", True)
			Me.DeleteFileIfExists(Me.ProjectPath & "\Shared\ShowCrystalReport.aspx" & languageExtension, True)

			Dim currentTheme As String = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))
			' The returned list is added to PendingFiles only when it is non-empty; a Nothing
			' result is tolerated.
			Dim gittedFiles As List(Of String) = WizardHelpers.CopyThemeFiles(Me.ProjectPath, currentTheme, True, True, True, True, Me.ProjectVersion, False, DeferWrites)
			If gittedFiles IsNot Nothing AndAlso gittedFiles.Count > 0 Then
				PendingFiles.AddRange(gittedFiles)
			End If

			' On framework version one Ajaxpro is added to the rsp reference list and, if the
			' project file exists, to the VS project file as well; otherwise the Atlas dll is
			' removed from Bin.
			If DesignerContext.IsFrameworkVersionOne() Then
				ApplicationProjectBuilder.AddReferenceToRsp("Ajaxpro.dll")
				Dim projectFilePath As String = Me.GetProjectFilePath()
				If File.Exists(projectFilePath) Then
					Dim projectFile As New VsProjectFile
					projectFile.AddReference("Ajaxpro.dll", "Ajaxpro", ".\bin\AjaxPro.dll", False)
					projectFile.Save(True, False)
				End If
			ElseIf DesignerContext.IsFrameworkVersionTwo() OrElse DesignerContext.FrameworkInfo() Then
				Me.DeleteFileIfExists(Me.ProjectPath & "\Bin\Microsoft.Web.Atlas.dll", True)
			End If

			Me.AddDetailPopupMarkup()
			Me.ApplyFieldValueDefinitions()

			' The time is stored as text from DateTime.Now.ToString(), so its format follows the
			' current culture.
			AppInfoSettings.Current.SetOptionValue("RegenerateFilesOlderThan", System.DateTime.Now.ToString(), Nothing)
		End If

	End Sub

	''' <summary>
	''' For every XML file found by CollectXmlFiles, loads the component definition and fills in
	''' defaults: popup settings on FieldValue components shown as Literal or Label, image popup
	''' settings on Image ones, and SmoothPanelUpdate on Table and Record components. Each filter is
	''' a list of name/value pairs handed to SelectCompositors, and each attribute list is applied
	''' only where an attribute is missing.
	''' </summary>
	Private Sub ApplyFieldValueDefinitions()

		' 100 is only the starting capacity, not a limit on how many files are handled.
		Dim folderPageFiles As New ArrayList(100)
		Me.CollectXmlFiles(folderPageFiles)

		Dim pageFilePath As String
		Dim literalFieldFilter As New ArrayList(2)
		literalFieldFilter.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "FieldValue"))
		literalFieldFilter.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("FieldDisplayStyle", "Literal"))
		Dim labelFieldFilter As New ArrayList(2)
		labelFieldFilter.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "FieldValue"))
		labelFieldFilter.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("FieldDisplayStyle", "Label"))
		' Shared by the Literal and Label passes, so both receive identical popup defaults.
		Dim popupAttributes As New ArrayList(8)
		popupAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("PopupThreshold", "Default"))
		popupAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("PopupDisplay", "True"))
		popupAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("FieldMaxLength", "Default"))
		popupAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("PopupWindowTitle", "%ISD_DEFAULT%"))
		popupAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("PopupWindowPersist", "False"))
		popupAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("PopupWindowHeight", "200"))
		popupAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("PopupWindowWidth", "300"))
		popupAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("PopupWindowScrollBar", "True"))
		Dim imageFieldFilter As New ArrayList(2)
		imageFieldFilter.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "FieldValue"))
		imageFieldFilter.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("FieldDisplayStyle", "Image"))
		' The image set has ImagePercentSize in place of PopupThreshold and FieldMaxLength.
		Dim imagePopupAttributes As New ArrayList(7)
		imagePopupAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("PopupDisplay", "True"))
		imagePopupAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("ImagePercentSize", "Default"))
		imagePopupAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("PopupWindowTitle", "%ISD_DEFAULT%"))
		imagePopupAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("PopupWindowPersist", "False"))
		imagePopupAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("PopupWindowHeight", "200"))
		imagePopupAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("PopupWindowWidth", "300"))
		imagePopupAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("PopupWindowScrollBar", "True"))
		Dim tableFilter As New ArrayList(1)
		tableFilter.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "Table"))
		Dim recordFilter As New ArrayList(1)
		recordFilter.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "Record"))
		' Used for both the Table and the Record pass.
		Dim smoothPanelAttributes As New ArrayList(1)
		smoothPanelAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("SmoothPanelUpdate", "True"))

		For Each pageFilePath In folderPageFiles
			' Paths that no longer exist are skipped.
			If File.Exists(pageFilePath) Then
				Dim fileChangeNeeded As Boolean = False
				' A failure while loading or editing one file is swallowed and the loop moves on
				' to the next file.
				Try
					Dim compDef As New ComponentDefinitions.ComponentDefinition(pageFilePath)
					' All five passes run whatever the earlier ones returned; any pass that added
					' something marks the file as changed.
					If Me.AddMissingAttributes(compDef, literalFieldFilter, popupAttributes) Then
						fileChangeNeeded = True
					End If
					If Me.AddMissingAttributes(compDef, labelFieldFilter, popupAttributes) Then
						fileChangeNeeded = True
					End If
					If Me.AddMissingAttributes(compDef, imageFieldFilter, imagePopupAttributes) Then
						fileChangeNeeded = True
					End If
					If Me.AddMissingAttributes(compDef, tableFilter, smoothPanelAttributes) Then
						fileChangeNeeded = True
					End If
					If Me.AddMissingAttributes(compDef, recordFilter, smoothPanelAttributes) Then
						fileChangeNeeded = True
					End If
					If (fileChangeNeeded) Then
						' With DeferWrites only the path is queued; the edits held in compDef are
						' not saved here, and only files that cannot be written are queued.
						If DeferWrites Then
							If Not GalvaVik.DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(pageFilePath, False, False, "saved") Then
								PendingFiles.Add(pageFilePath)
							End If
						Else
							' Without DeferWrites the whole definition is printed back over the
							' same path.
							compDef.PrintToFile(pageFilePath)
						End If
					End If
				Catch exc As Exception
				End Try
			End If
		Next

	End Sub

	''' <summary>
	''' Returns True if at least one attribute was created on any group selected by searchFilter;
	''' with no matching groups it returns False. Attributes already present are skipped by name
	''' through IsPropertyExists, so values already set are never overwritten and a second run over
	''' the same definition returns False. With useClassName the pair's value is ignored and the
	''' attribute receives NameFormatter.GetClassName of the group's "Table" attribute. Example: a
	''' group holding PopupDisplay but not PopupWindowHeight gets only PopupWindowHeight="200", and
	''' the result is True.
	''' </summary>
	Private Function AddMissingAttributes(ByVal compDef As ComponentDefinitions.ComponentDefinition, ByVal searchFilter As ArrayList, _
									ByVal attributesToApply As ArrayList, Optional ByVal useClassName As Boolean = False) As Boolean
		Dim fileNeedsChange As Boolean = False

		Dim searchFilterGroupList As IList = compDef.SelectCompositors(searchFilter)
		Dim grp As ComponentDefinitions.ComponentAttributeGroup
		For Each grp In searchFilterGroupList
			Dim propertyDef As ComponentDefinitions.ComponentDefinitionTypes.NameValuePair
			For Each propertyDef In attributesToApply
				If grp.IsPropertyExists(propertyDef.Name, False) Then
					Continue For
				End If
				If Not useClassName Then
					grp.CreateOrUpdatePassthroughAttribute(propertyDef.Name, propertyDef.Value)
				Else
					grp.CreateOrUpdatePassthroughAttribute(propertyDef.Name, NameFormatter.GetClassName(grp.GetAttribute("Table")))
				End If
				fileNeedsChange = True
			Next
		Next
		Return fileNeedsChange
	End Function

	''' <summary>
	''' For each .html file with a sibling .xml file, inserts the detailPopup and drop-shadow divs
	''' just before the first "&lt;/body&gt;". The existence check compares against the exact
	''' detailPopup div string, case-sensitively, so a div written any other way is not recognised.
	''' </summary>
	Private Sub AddDetailPopupMarkup()
        'adds a puke area if none exists.
        Dim HeaderPukeAreaBegin As String = "<div id=""detailPopup"" style=""Z-INDEX:2; VISIBILITY:visible; POSITION:absolute""></div>"
        ' The shadow div is only ever inserted together with the first div; its own presence is
        ' not checked.
        Dim HeaderPukeAreaBegin2 As String = "<div id=""detailPopupDropShadow"" class=""detailPopupDropShadow"" style=""Z-INDEX:1; VISIBILITY:visible; POSITION:absolute""></div>"

        Dim FileInfoArray() As FileInfo = FileUtils.FindFiles(New DirectoryInfo(Me.ProjectPath), "*.html", True)

        'filter out those files with no .xml counterpart.
        Dim FileInfoList As New ArrayList
        For Each htmlFile As FileInfo In FileInfoArray
            ' Replace changes every ".html" in the full path, e.g. C:\p\Page.html is checked as
            ' C:\p\Page.xml.
            If File.Exists(htmlFile.FullName.Replace(".html", ".xml")) Then FileInfoList.Add(htmlFile)
        Next

        For Each fi As FileInfo In FileInfoList
            Dim fileAsString As String = DesignerUtilities.ToDisplayPath(fi.FullName)

            'upgrade files to have a popup element in the markup file.
            Dim PopupExistsIndex As Integer = fileAsString.IndexOf(HeaderPukeAreaBegin, StringComparison.InvariantCulture)


            If PopupExistsIndex < 0 Then
                Dim endElementIndex As Integer = fileAsString.IndexOf("</body>", StringComparison.InvariantCulture)
                ' Files without "</body>", or with it at index 0, are left unchanged.
                If endElementIndex > 0 Then
                    Dim sbHTML As New StringBuilder(fileAsString)
                    ' Each div goes on its own line, e.g. "...</body>" becomes "...", newline,
                    ' detailPopup div, newline, shadow div, newline, "</body>".
                    sbHTML.Insert(endElementIndex, vbNewLine & HeaderPukeAreaBegin & vbNewLine & HeaderPukeAreaBegin2 & vbNewLine)
                    Me.WriteFileText(fi.FullName, sbHTML.ToString, False)
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Applies to projects older than 4.2.1, so a 4.2.0 project that Upgrade skipped still has
    ''' ApplicationWebForm.js removed and the regeneration timestamp set.
    ''' </summary>
    Private Sub UpgradeScriptFile()

        Dim verWithPopupEditorControl As New System.Version(4, 2, 1)
		If Me.ProjectVersion < verWithPopupEditorControl Then
			Dim languageExtension As String = Me.GetCodeFileExtension()
			Me.DeleteFileIfExists(Me.ProjectPath & "\ApplicationWebForm.js", True)
			AppInfoSettings.Current.SetOptionValue("RegenerateFilesOlderThan", System.DateTime.Now.ToString(), Nothing)
		End If

	End Sub

	''' <summary>
	''' For projects older than 4.3.0, deletes the old image and validation script, then
	''' CopyValidationFiles supplies the validation files and the regeneration timestamp is set.
	''' </summary>
	Private Sub UpgradeImagesAndValidation()
		Dim version4_3_0 As New System.Version(4, 3, 0)
		If Me.ProjectVersion < version4_3_0 Then
			Me.DeleteFileIfExists(Me.ProjectPath & "\Images\Batwing.gif", True)
			Me.DeleteFileIfExists(Me.ProjectPath & "\ApplicationWebUIValidation.js", True)
			Me.CopyValidationFiles()
			AppInfoSettings.Current.SetOptionValue("RegenerateFilesOlderThan", System.DateTime.Now.ToString(), Nothing)
		End If
	End Sub

	''' <summary>
	''' Same load, add and save pattern as ApplyFieldValueDefinitions, applied to SearchFilter
	''' components: AutoTypeAhead settings and Columns "50" are added where missing.
	''' </summary>
	Private Sub ApplySearchFilterDefinitions()

		Dim folderPageFiles As New ArrayList(100)
		Me.CollectXmlFiles(folderPageFiles)

		Dim pageFilePath As String
		Dim maxSearchFilter As New ArrayList(2)
		maxSearchFilter.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Type", "SearchFilter"))
		Dim maxSearchFilterExtraAttributes As New ArrayList(8)
		maxSearchFilterExtraAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("AutoTypeAhead", "True"))
		maxSearchFilterExtraAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("AutoTypeAheadDelay", "Default"))
		maxSearchFilterExtraAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("AutoTypeAheadDisplayFoundText", "Default"))
		maxSearchFilterExtraAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("AutoTypeAheadListSize", "Default"))
		maxSearchFilterExtraAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("AutoTypeAheadMinChars", "Default"))
		maxSearchFilterExtraAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("AutoTypeAheadSearch", "Default"))
		maxSearchFilterExtraAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("AutoTypeAheadWordSeparators", "Default"))
		maxSearchFilterExtraAttributes.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("Columns", "50"))

		For Each pageFilePath In folderPageFiles
			If File.Exists(pageFilePath) Then
				Dim fileChangeNeeded As Boolean = False
				Try
					Dim compDef As New ComponentDefinitions.ComponentDefinition(pageFilePath)
					If Me.AddMissingAttributes(compDef, maxSearchFilter, maxSearchFilterExtraAttributes) Then
						fileChangeNeeded = True
					End If
					If (fileChangeNeeded) Then
						If DeferWrites Then
							If Not GalvaVik.DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(pageFilePath, False, False, "saved") Then
								PendingFiles.Add(pageFilePath)
							End If
						Else
							compDef.PrintToFile(pageFilePath)
						End If
					End If
				Catch exc As Exception
				End Try
			End If
		Next

	End Sub

    ''' <summary>
    ''' Adds Imports or using lines for ReportTools.Shared and ReportTools.ReportCreator to each
    ''' "*.controls.vb" or "*.controls.cs" file, choosing the extension from the project's code
    ''' language. The VB and C# branches work out the insertion point differently; in both cases the
    ''' file is rewritten and its path logged.
    ''' </summary>
    Private Sub AddReportToolsImports()
        Dim FindFileRegEx As String = "vb"
        Dim languageNode As System.Management.CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString()

        If languageNode = System.Management.CodeLanguage.CSharp Then
            FindFileRegEx = "cs"
        End If

        Dim controlFileList() As FileInfo = FileUtils.FindFiles(New DirectoryInfo(Me.ProjectPath), "*.controls." & FindFileRegEx, True)

        Dim controlFileName As String = ""
        Dim regExResult As Integer = -1
        Dim designerFileContents As String = ""

        Dim controlFileInfo As FileInfo
        Dim lastUsingsPosition As Integer = -1
        Dim regionLength As Integer = 0
        For Each controlFileInfo In controlFileList
            controlFileName = controlFileInfo.FullName
            If File.Exists(controlFileName) Then

                designerFileContents = DesignerUtilities.ToDisplayPath(controlFileName)

                ' VB placement: start after an "Imports statements" region header if there is one,
                ' else at 0; then use the first "imports" match from there; if none exists, go
                ' after "Option Strict On", or fall back to the region position.
                If FindFileRegEx = "vb" Then

                    '0 for the case of not finding the region tag.
                    lastUsingsPosition = Me.FindMatchIndex(designerFileContents, "\s*region\s*""" & "\s*Imports\s*statements" & "\s*""", 0, False)
                    '-1 means there is no region tag, so we get back to 0 which is the beginning of the string
                    If lastUsingsPosition = -1 Then
                        lastUsingsPosition = 0
                    Else
                        ' The length is taken from the same search start as the index, so both
                        ' describe one match and the sum points just past the region header.
                        regionLength = Me.FindMatchLength(designerFileContents, "\s*region\s*""" & "\s*Imports\s*statements" & "\s*""", 0, False)
                        lastUsingsPosition = lastUsingsPosition + regionLength
                    End If

                    'search for imports from lastUsingsPosition.
                    regExResult = Me.FindMatchIndex(designerFileContents, "\s*imports\s*", lastUsingsPosition, False)

                    Dim optionStrictLength As Integer = 0
                    '-1 means there is no imports statements, so search should start from 0 which is beginning of the string.
                    If regExResult = -1 Then
                        regExResult = Me.FindMatchIndex(designerFileContents, "\s*Option\s*Strict\s*On\s*", 0, False)
                        If regExResult <> -1 Then
                            optionStrictLength = Me.FindMatchLength(designerFileContents, "\s*Option\s*Strict\s*On\s*", 0, False)
                        Else
                            regExResult = lastUsingsPosition
                        End If
                        ' Example: "Option Strict On" plus a line break matched at 0 with length
                        ' 18 puts the imports at 18, after that line.
                        lastUsingsPosition = regExResult + optionStrictLength
                    Else
                        lastUsingsPosition = regExResult
                    End If

                    '1. Add ReportTools.Shared before
                    designerFileContents = designerFileContents.Insert(lastUsingsPosition, vbNewLine & "Imports ReportTools.Shared" & vbNewLine)
                    '2. Add ReportTools.ReportCreator.
                    designerFileContents = designerFileContents.Insert(lastUsingsPosition, vbNewLine & "Imports ReportTools.ReportCreator" & vbNewLine)

                Else

                    '0 for the case of not finding the region tag.
                    lastUsingsPosition = Me.FindMatchIndex(designerFileContents, "\s*#region\s+""" & "\s*[uU]sing[^""]*"".*", 0, False)
                    '-1 means there is no region tag.
                    If lastUsingsPosition = -1 Then
                        lastUsingsPosition = 0
                    Else
                        regionLength = Me.FindMatchLength(designerFileContents, "\s*#region\s+""" & "\s*[uU]sing[^""]*"".*", 0, False)
                        lastUsingsPosition = lastUsingsPosition + regionLength
                    End If

                    'Search for usings from lastUsing.
                    regExResult = Me.FindMatchIndex(designerFileContents, "\s*using\s+", lastUsingsPosition, False)

                    'If no usings found then add at lastUsings position which could be beginning of file in the case of no region found.
                    If regExResult = -1 Then
                        regExResult = 0
                    End If

                    ' The file text is parsed into a CodeDocument to find the element named
                    ' "FIRST".
                    Dim gridItem As CodeDocument = CodeFileManager.CreateCodeFile(designerFileContents)
                    Dim firstGridItem As CodeDocument.CodeElement = gridItem.FindElement("FIRST")
                    Dim firstGridItemNumber As Integer = 0
                    If Not IsNothing(firstGridItem) Then firstGridItemNumber = firstGridItem.Position

                    ' The insertion point is finally the "FIRST" element's position, or 0 when
                    ' that element is absent, whatever the using search above returned.
                    regExResult = firstGridItemNumber

                    '1. Add ReportTools.Shared before
                    designerFileContents = designerFileContents.Insert(regExResult, "using ReportTools.Shared;" & vbNewLine)
                    '2. Add ReportTools.ReportCreator.
                    designerFileContents = designerFileContents.Insert(regExResult, "using ReportTools.ReportCreator;" & vbNewLine)

                End If

                ' The whole file is rewritten whether or not the imports were already there.
                Me.WriteFileText(controlFileName, designerFileContents, False)
                Me.LogMessage(controlFileName)
            End If
        Next


    End Sub

	''' <summary>
	''' Calls AddToggleRegionIcon on each .html file in the project for which NeedsPageRegionFix
	''' reports that a fix is needed.
	''' </summary>
	Private Function RewriteHtmlFiles() As Boolean
		Dim isChanged As Boolean = False
		Dim pageFileInfos() As FileInfo = FileUtils.FindFiles(New DirectoryInfo(Me.ProjectPath), "*.html", True)
		Dim pageFileInfo As FileInfo
		For Each pageFileInfo In pageFileInfos
            If Me.NeedsPageRegionFix(pageFileInfo.FullName, False) Then
                Me.AddToggleRegionIcon(pageFileInfo.FullName)
            End If
        Next
        Return isChanged
    End Function

    'Remove empty menu alignment tds:
    Private Function FixMenuPanelEdges() As Boolean
        ' Searches only the "Menu Panels" folder. Each edge cell with class mel or menuEdgeL, and
        ' mer or menuEdgeR, becomes a cell holding the matching edge image; changed files are
        ' written and their checksum refreshed. An exception ends processing of the remaining
        ' files and is kept in caughtException.
        Dim menuPanelsPageInfos() As FileInfo
        Dim pageFileInfo As FileInfo
        Dim isChanged As Boolean = False
        Dim fileStr As String = ""
        Dim caughtException As Exception
        Dim result As Boolean

        isChanged = False

        ' Not currently handling menu panels embedded directly into the parent and child xslt
        menuPanelsPageInfos = FileUtils.FindFiles(New DirectoryInfo(Me.ProjectPath & "\Menu" & " Panels"), "*.html", True)

        Try
            For Each pageFileInfo In menuPanelsPageInfos
                fileStr = DesignerUtilities.ToDisplayPath(pageFileInfo.FullName)
                ' The left and right replacements both run on every file; either one marks the
                ' file for writing.
                If Me.ReplaceTableCell(fileStr, "<\s*td\s*class\s*=\s*""mel""\s*>", "<\s*td\s*class\s*=\s*""menuEdgeL""\s*>", "<td><img src=""../Images/menuEdgeL.gif"" alt=""""/></td>") Then
                    isChanged = True
                End If
                If Me.ReplaceTableCell(fileStr, "<\s*td\s*class\s*=\s*""mer""\s*>", "<\s*td\s*class\s*=\s*""menuEdgeR""\s*>", "<td><img src=""../Images/menuEdgeR.gif"" alt=""""/></td>") Then
                    isChanged = True
                End If
                If isChanged Then
                    Me.WriteFileText(pageFileInfo.FullName, fileStr, False)
                    ' Reset per file so one changed file does not cause later unchanged files to
                    ' be written.
                    isChanged = False

                    ' This will reset the dirty flag. This is done intentionially
                    Me.UpdateChecksum(pageFileInfo.FullName, fileStr)
                End If
            Next
        Catch exc As Exception
            caughtException = exc

        End Try
        Return result
    End Function

    'Replaces the oldValue (string or regEx) with the newValue and returns true/false to indicate if the replacement was made or not.
    Private Function ReplaceTableCell(ByRef fileStr As String, ByVal regExOldValue As String, ByVal regExOldValue2 As String, ByVal newValue As String) As Boolean
        Dim isChanged As Boolean = False
        Dim isReplaced As Boolean = False
        Dim index2, length2, index4 As Integer

		Dim regExResult As Integer
		Dim regResultLength As Integer

		isReplaced = False
		regExResult = Me.FindMatchIndex(fileStr, regExOldValue, 0, False)
		' Both searches start at 0, so this is the length of the match found at regExResult.
		regResultLength = Me.FindMatchLength(fileStr, regExOldValue, 0, False)

		index2 = -1
        length2 = -1
        index4 = -1

		If regExResult >= 0 Then
            isChanged = True
        End If

        While isChanged
			index4 = Me.FindMatchIndex(fileStr, "<\s*/td\s*>", regExResult + regResultLength, False)
			' Example: a cell starting at 10 whose closing "</td>" sits at 26 removes 26 + 5 - 10
			' = 21 characters, the whole cell.
			fileStr = fileStr.Remove(regExResult, index4 + Me.FindMatchLength(fileStr, "<\s*/td\s*>", regExResult, False) - regExResult)
			fileStr = fileStr.Insert(regExResult, newValue)
			isReplaced = True

			' Searching from 10 + newValue.Length skips the cell just inserted.
			regExResult = Me.FindMatchIndex(fileStr, regExOldValue, regExResult + newValue.Length, False)
			If regExResult >= 0 Then
                isChanged = True
            Else
                isChanged = False
            End If
        End While

        isChanged = False
        ' An empty second pattern ends the work after the first pass.
        If regExOldValue2 = "" Then Return (isReplaced)

        index2 = Me.FindMatchIndex(fileStr, regExOldValue2, 0, False)
        If index2 >= 0 Then
            length2 = Me.FindMatchLength(fileStr, regExOldValue2, 0, False)
            isChanged = True
        End If

        While isChanged
			index4 = Me.FindMatchIndex(fileStr, "<\s*/td\s*>", index2 + length2, False)
			fileStr = fileStr.Remove(index2, index4 + Me.FindMatchLength(fileStr, "<\s*/td\s*>", index2, False) - index2)
			fileStr = fileStr.Insert(index2, newValue)
			isReplaced = True

			index2 = Me.FindMatchIndex(fileStr, regExOldValue2, index2 + newValue.Length, False)
			If index2 >= 0 Then
                ' The length is taken with the same search start that found index2, so it belongs
                ' to that same match.
                length2 = Me.FindMatchLength(fileStr, regExOldValue2, index2 + newValue.Length, False)
                isChanged = True
            Else
                isChanged = False
            End If
        End While

        Return (isReplaced)
    End Function

    'Finds the closest GEN:Table block from startIndex and returns its markup; the positions of the block are returned through the arguments.
    Private Function ExtractGenTableBlock(ByVal html As String, ByRef startIndex As Integer, ByRef lastCloserEndPosition As Integer, ByRef followerStartIndex As Integer, ByRef closestIndexPair As Integer, ByRef lastCloserFollowerStartPosition As Boolean) As String

		' Nesting is tracked by walking tags with FindNextTableTag and reading
		' pairStartTagStartIndex as the position of each tag found. initialPairCheck starts at 1
		' for the first opener, rises on each "<GEN:Table" and falls on each "</GEN:Table>". The
		' first closer found at a depth not above closestIndexPair, or any closer while
		' lastCloserFollowerStartPosition is set, ends the scan and updates both ByRef values for
		' the caller's next call. Any other tag text returns "".
		Dim potentialClosestEndPair As Integer

		' Nothing, an empty string or a negative start returns "" without changing any ByRef
		' argument.
		If IsNothing(html) OrElse html.Equals("") OrElse _
		   startIndex < 0 Then Return ("")

		Dim initialPairCheck As Integer = 1

		' Because the pattern starts with \s*, the index can point at whitespace before the tag,
		' and that whitespace then begins the returned block.
		Dim potentialClosestStartPair As Integer = Me.FindMatchIndex(html, "\s*<\s*GEN:TABLE\s+", startIndex, False)
		potentialClosestEndPair = -1

		'The following While loop tries to accomodate for the case where there are pairs found inside of the GEN pair.
		If potentialClosestStartPair >= 0 Then
			Dim start As Boolean = True
			Dim pairStartTagStartIndex As Integer
			'Explanation: Start looking just before the tagname starts.
			pairStartTagStartIndex = potentialClosestStartPair
			' Scanning resumes just after the matched "<GEN:TABLE " text, so the first opener is
			' not counted twice.
			Dim currentStartTagStartIndex As Integer = pairStartTagStartIndex + Me.FindMatchLength(html, "\s*<\s*GEN:TABLE\s+", startIndex, False)
			While start
				If StringUtils.InvariantUCase(Me.FindNextTableTag(html, currentStartTagStartIndex, pairStartTagStartIndex)).Equals(StringUtils.InvariantUCase("<GEN:Table")) Then
					If initialPairCheck < closestIndexPair Or lastCloserFollowerStartPosition Then
						' An inner opener seen while still shallower than closestIndexPair becomes
						' the block start instead of the outer one.
						potentialClosestStartPair = pairStartTagStartIndex
					End If
					initialPairCheck = initialPairCheck + 1

				ElseIf StringUtils.InvariantUCase(Me.FindNextTableTag(html, currentStartTagStartIndex, pairStartTagStartIndex)).Equals(StringUtils.InvariantUCase("</GEN:Table>")) Then


					If initialPairCheck <= closestIndexPair Or lastCloserFollowerStartPosition Then
						closestIndexPair = initialPairCheck
						potentialClosestEndPair = pairStartTagStartIndex
						start = False
						lastCloserFollowerStartPosition = False
					End If
					initialPairCheck = initialPairCheck - 1

				Else
					Return ("")

				End If
				currentStartTagStartIndex = pairStartTagStartIndex + 1


			End While
			' The caller receives the chosen opener position through startIndex.
			startIndex = potentialClosestStartPair

			If potentialClosestEndPair <> -1 Then
				lastCloserEndPosition = potentialClosestEndPair
			End If

			' The length spans through the closing tag, e.g. a start at 50 and a closer at 200
			' give 200 - 50 + 12 = 162 characters.
			Return (html.Substring(potentialClosestStartPair, potentialClosestEndPair - potentialClosestStartPair + StringUtils.InvariantUCase("</GEN:Table>").Length))

		Else
			Return ("")

		End If
	End Function


End Class
End Namespace
