' Inserts new content into the page being edited, reshapes its tables, and saves, discards or
' reloads the page, all against a tree of items indexed by id in _lookupTable. Most edits run
' between BeginEdit and EndEdit, so each one becomes a single undo step. An insert goes into the
' nearest cell of a target item. If there is no such cell, the HTML is spliced into the serialized
' page before the form close tag, and the whole page is reparsed through ReloadHTML. Save writes
' the layout, any existing code files and the component definition. Save and Discard both drop the
' cached component definition afterwards.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Web
Imports GalvaVik.Designer.ComponentDefinitions
Imports BaseClasses.Utils
Imports GalvaVik.DesignerUI.Main
Imports GalvaVik.Designer

Namespace DesignerUI.PageBuilder
	Partial Public Class HTMLEditor
		Inherits HTMLUpdator

		''' <summary>
		''' Each new table cell gets a text item holding this entity as its content.
		''' </summary>
		Public Const SpecialNBSP As String = "&nbsp;"
		''' <summary>
		''' Key into _lookupTable of the item a toolbox drop aimed at. Nothing is turned into ""
		''' before the lookup.
		''' </summary>
		Private _lastToolboxTarget As String
		''' <summary>
		''' Where the drop landed relative to that target. It picks the insert index when
		''' InsertFieldValueHTML is given index 0.
		''' </summary>
		Private _lastToolboxTargetDropDirection As DragDirection

#Region "Insertion methods"

#Region "Primary insertion methods"
		''' <summary>
		''' Returns True when the insert path completes and False only when an exception is caught.
		''' The isSingleItem argument is recomputed from the markup. Single items go to the last
		''' toolbox target and multi-item markup goes to the selection.
		''' </summary>
		Public Function InsertFieldValueHTML(ByVal html As String, Optional ByVal isSingleItem As Boolean = False, Optional ByVal fixUp As Boolean = False, Optional ByVal tag As String = "", Optional ByVal index As Integer = 0) As Boolean
			Dim result As Boolean = False
			Try
				Me.BeginEdit()	' this change does an undo

				' With no tag given, the tag is read from the first "<" up to the next space. For
				' example, "<gen:panel name=..." gives "GEN:PANEL". If no space follows, or the
				' tag would be empty, tag stays "".
				If tag = "" Then
					Dim openBracketIndex As Integer = html.IndexOf("<")

					If openBracketIndex >= 0 Then
						Dim closeBracketIndex As Integer = html.IndexOf(" ", openBracketIndex)

						If closeBracketIndex >= 0 AndAlso (closeBracketIndex - openBracketIndex - 1) > 0 Then
							tag = html.Substring(openBracketIndex + 1, closeBracketIndex - openBracketIndex - 1).ToUpper(System.Globalization.CultureInfo.InvariantCulture)
						End If
					End If
				End If
				' Uppercasing makes the later "GEN:CONTROL", "ASP:" and "GEN:" checks
				' case-insensitive.
				tag = tag.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
				Dim upperHTML As String = html.ToUpper(System.Globalization.CultureInfo.InvariantCulture)

				' Table markup or a GEN:CONTROL needs the full reparse path below. Anything else
				' is placed as one item in a cell.
				If upperHTML.IndexOf("<TABLE") >= 0 OrElse upperHTML.IndexOf("<TR") >= 0 OrElse upperHTML.IndexOf("<TD") >= 0 OrElse upperHTML.IndexOf("<TH") >= 0 OrElse tag = "GEN:CONTROL" Then
					isSingleItem = False
				Else
					isSingleItem = True
				End If
				' If the target is Nothing, or it has no nearest cell, control goes to the
				' form-level splice below.
				Dim target As BaseItem = MostRecentlySelectedItem

				If IsNothing(_lastToolboxTarget) Then
					_lastToolboxTarget = ""
				End If
				If isSingleItem Then
					target = CType(_lookupTable.Item(_lastToolboxTarget), BaseItem)
				End If
				Dim targetCell As NestedHTMLItem = Nothing

				If Not IsNothing(target) Then
					targetCell = target.FindNearestCell()
				End If
				Dim name As String = ""
				' The search is case-sensitive and takes the first NAME=" in the markup. For
				' NAME="Panel1" at index n, the name runs from n+6 up to the closing quote. The
				' name is used only to find and select the inserted item afterwards.
				Dim nameIndex As Integer = html.IndexOf("NAME=""")

				If nameIndex >= 0 Then
					Dim endQuoteIndex As Object = html.IndexOf("""", nameIndex + "NAME=""".Length)

					If endQuoteIndex >= 0 Then
						name = html.Substring(nameIndex + "NAME=""".Length, endQuoteIndex - nameIndex - "NAME=""".Length)
					End If
				End If
				Dim insertLocation As BaseItem = target

				' This path returns early, but the Finally block below still runs EndEdit, so the
				' undo step is closed.
				If IsNothing(insertLocation) OrElse IsNothing(targetCell) Then
					' Insert html at form level
					Dim formHTML As StringBuilder = New StringBuilder()

					Me._HTML.AppendLayoutHTML(formHTML, "", "")
					' GetInsertLocation returns -1 only for Nothing, so any serialized page gets
					' the splice.
					Dim index2 As Integer = Me.GetInsertLocation(formHTML.ToString())

					If index2 >= 0 Then
						Dim newPageHTML As String = formHTML.ToString().Insert(index2, html)

						Me.ReloadHTML(newPageHTML)
					End If
					Dim firstPanel As BaseItem = Me.FindGENItemByName(name)

					If Not IsNothing(firstPanel) Then
						firstPanel.Selected = True
					End If
					Me.RestoreFocus()
					result = True
					Return result
				End If
				' Existing selections are cleared first, so only the newly inserted content ends
				' up selected.
				Me.DeselectAll(False)
				Dim pageInfo As PageInfo = Me.GetPageInfo()
				Dim htmlItem As HTMLItem = New HTMLItem(Me, targetCell, "ISD" + NewID().ToString(), tag, True, html)

				' An index of 0 means the drop direction decides. Above gives 0. Below gives the
				' target's own index for a single GEN item, otherwise the last index of the cell.
				' For a cell of 4 items that is 3. Right gives the target's index plus one. Any
				' other direction keeps 0.
				If index = 0 Then
					Select Case Me._lastToolboxTargetDropDirection
						Case DragDirection.Above
							index = 0
						Case DragDirection.Below
							If isSingleItem AndAlso target.TagName.StartsWith("GEN:") Then
								index = target.ItemIndex()
							Else
								index = targetCell.ItemList.Count - 1
							End If
						Case DragDirection.Right
							index = target.ItemIndex() + 1
					End Select
				End If
				' Clamps to the range 0 to Count, so an index of 7 in a 4-item cell becomes 4 and
				' the item is appended.
				If index < 0 Then
					index = 0
				End If
				If index > 0 Then
					Dim size As Integer = targetCell.ItemList.Count

					If index > size Then
						index = size
					End If
				End If
				Dim panelIndex As Integer = Me.GetPanelIndex(htmlItem)
				Dim cellIndex As Integer = Me.GetPanelIndex(insertLocation)
				Dim c As BaseItem = insertLocation.FindNearestCell()

				' When the target is not a panel and the new item is a descendant of the target's
				' cell, MovePanelToCell is used instead of InsertItem at the computed index.
				If Not insertLocation.IsAPanel AndAlso Not IsNothing(c) AndAlso Me.IsItemADescendent(htmlItem, c) Then
					result = Me.MovePanelToCell(panelIndex, c)
				Else
					targetCell.InsertItem(index, htmlItem)
				End If
				' The scroll flags are saved here and put back after the single-item selection
				' below. Selecting the new item therefore leaves them as they were.
				Dim saveScrollIntoView As Boolean = Me._scrollIntoView
				Dim saveScrollIntoViewFlag As Boolean = Me._scrollIntoViewFlag

				If isSingleItem Then
					' For ASP controls, the containing cell is selected. For other items, the item
					' found by the parsed NAME is selected.
					If tag.StartsWith("ASP:") Then
						If Not IsNothing(targetCell) Then
							targetCell.Selected = True
						End If
					Else
						Dim content As BaseItem = Me.FindGENItemByName(name)

						If Not IsNothing(content) Then
							content.Selected = True
						End If
					End If
					Me._scrollIntoView = saveScrollIntoView
					Me._scrollIntoViewFlag = saveScrollIntoViewFlag
				Else
					' Multi-item markup is re-serialized from the tree and reparsed, so nested
					' table tags become items of their own.
					Dim newPageHTML As StringBuilder = New StringBuilder()

					Me._HTML.AppendLayoutHTML(newPageHTML, "", "")
					Me.ReloadHTML(newPageHTML.ToString())
					Dim firstPanel As BaseItem = Me.FindGENItemByName(name)

					If Not IsNothing(firstPanel) Then
						firstPanel.Selected = True
					End If
				End If
				result = True
			Catch e As System.Exception
				' Exceptions are reported, not rethrown. Finally always closes the edit and
				' restores focus.
				Me.HandleException(e)

				result = False
			Finally
				Me.EndEdit(True)
				Me.RestoreFocus()
			End Try
			Return result
		End Function

		''' <summary>
		''' Returns the position of the first "&lt;/form", in any case, or the string length when
		''' there is none, so the insert appends at the end. For example,
		''' "&lt;form&gt;abc&lt;/form&gt;" gives 9.
		''' </summary>
		Private Function GetInsertLocation(ByVal htmlLayout As String) As Integer
			If IsNothing(htmlLayout) Then
				Return -1
			End If
			Dim index As Integer = StringUtils.InvariantUCase(htmlLayout).IndexOf(StringUtils.InvariantUCase("</form"))

			If index = -1 Then
				index = htmlLayout.Length
			End If
			Return index
		End Function

		''' <summary>
		''' Returns False for every type, so each typed wrapper below returns False.
		''' </summary>
		Public Function InsertFieldValue(ByVal type As String)
			Return False
		End Function 'InsertFieldValue

		Public Function InsertTextBox() As Boolean
			Return CBool(Me.InsertFieldValue("TextBox"))
		End Function

		Public Function InsertLabel() As Boolean
			Return CBool(Me.InsertFieldValue("Label"))
		End Function
		Public Function InsertLiteral() As Boolean
			Return CBool(Me.InsertFieldValue("Literal"))
		End Function

		Public Function InsertDropDownList() As Boolean
			Return CBool(Me.InsertFieldValue("DropDownList"))
		End Function

		Public Function InsertRadioButtonList() As Boolean
			Return CBool(Me.InsertFieldValue("RadioButtonList"))
		End Function

		Public Function InsertListBox() As Boolean
			Return CBool(Me.InsertFieldValue("ListBox"))
		End Function 'InsertListBox

		Public Function InsertPushButton() As Boolean
			Return CBool(Me.InsertFieldValue("PushButton"))
		End Function 'InsertPushButton

		Public Function InsertImageButton() As Boolean
			Return CBool(Me.InsertFieldValue("ImageButton"))
		End Function 'InsertImageButton

		Public Function InsertLinkButton() As Boolean
			Return CBool(Me.InsertFieldValue("LinkButton"))
		End Function 'InsertLinkButton


		Public Function InsertCheckbox() As Boolean
			Return CBool(Me.InsertFieldValue("CheckBox"))
		End Function 'InsertCheckbox

		Public Function InsertImage() As Boolean
			Return CBool(Me.InsertFieldValue("Image"))
		End Function 'InsertImage

		Public Function InsertFileUpload() As Boolean
			Return CBool(Me.InsertFieldValue("FileUpload"))
		End Function 'InsertFileUpload

		Public Function InsertButton() As Boolean
			Dim result As Boolean = False

			Try
				Me.BeginEdit()	' this change does an undo
			Catch e As System.Exception
				Me.HandleException(e)

				result = False
			Finally
				Me.EndEdit(True)
			End Try
			Return result
		End Function 'InsertButton


#End Region ' primary insertion methods

#Region "Table insertion methods"

		''' <summary>
		''' Chooses between a new row and a new column for the selected table. With no selected
		''' record it inserts a column. For the record's primary table it follows the field value
		''' orientation. Any other table is treated as a filter table and follows the filter
		''' orientation.
		''' </summary>
		Public Function SmartInsert() As Boolean
			Dim cursorPoint As BaseItem = Me._HTML.FindFirstSelectedItem()

			If IsNothing(cursorPoint) Then
				Return False
			End If
			Dim selectedTable As NestedHTMLItem = cursorPoint.FindNearestTable()

			If IsNothing(selectedTable) Then
				Return False
			End If
			Dim rec As RecordInfo = Me.MostRecentlySelectedRecord
			Dim theTable As NestedHTMLItem

			If IsNothing(rec) Then
				Return Me.InsertColumn(False)
			End If

			theTable = Me.DeterminePrimaryHTMLTableForRecord(rec)

			If selectedTable Is theTable Then
				Dim newOrientation As RecordInfo.FieldValueOrientationType = RecordInfo.FieldValueOrientationType.SideBySide

				If Not IsNothing(rec) Then
					newOrientation = Me.DetermineFieldValuesFieldLabelsFormat(rec, cursorPoint)
				End If
				' Labels above and below values lay fields out across the table, so a column is
				' added. Every other orientation adds a row.
				If newOrientation = RecordInfo.FieldValueOrientationType.AboveAndBelowHorizontal Then
					Return Me.InsertColumn(False)
				Else
					Return Me.InsertRow(False)
				End If
			Else ' must be filter table
				Dim orientation As RecordInfo.FilterOrientationType = RecordInfo.FilterOrientationType.SideBySide

				If Not IsNothing(rec) Then
					orientation = Me.DetermineFilterFieldLabelsFormat(rec, cursorPoint)
				End If
				If orientation = RecordInfo.FilterOrientationType.AboveAndBelowHorizontal Then
					Return Me.InsertColumn(False)
				Else
					Return Me.InsertRow(False)
				End If
			End If
		End Function

		''' <summary>
		''' Inserts a row above or below the row holding the first selected item. A missing
		''' selection, row or table returns False. The Return inside Try still runs Finally, so
		''' EndEdit is always paired with BeginEdit.
		''' </summary>
		Public Function InsertRow(ByVal insertBelowCurrentRow As Boolean) As Boolean
			Dim result As Boolean = False

			Try
				Me.BeginEdit()	' this change does an undo

				Dim cursorPoint As BaseItem = Me._HTML.FindFirstSelectedItem()

				If IsNothing(cursorPoint) Then
					Return False
				End If
				Dim selectedTable As NestedHTMLItem = cursorPoint.FindNearestTable()
				Dim selectedRow As NestedHTMLItem = cursorPoint.FindNearestRow()

				If IsNothing(selectedRow) OrElse IsNothing(selectedTable) Then
					Return False
				End If
				Me._autoDelete = DeleteEmptyStatus.DoNotDelete
				Me.DeselectAll(False)

				' Attempt to insert a row based on the currently hilighted cells
				Dim newRow As NestedHTMLItem = selectedTable.InsertRow(CType(selectedRow, HTMLItem).ItemIndex(), insertBelowCurrentRow, False)

				If IsNothing(newRow) Then
					Return False
				End If
				result = True
				Return result
			Catch e As System.Exception
				Me.HandleException(e)

				Return False
			Finally
				Me.EndEdit(True)
			End Try
		End Function 'InsertRow

		''' <summary>
		''' Inserts a column at the selected cell's column index. The Boolean is passed straight to
		''' the table's InsertColumn. There is no cell or table means False.
		''' </summary>
		Public Function InsertColumn(ByVal insertBelowCurrentColumn As Boolean) As Boolean
			Dim result As Boolean = False
			Try
				Me.BeginEdit()	' this change does an undo

				Dim cursorPoint As BaseItem = Me._HTML.FindFirstSelectedItem()

				If IsNothing(cursorPoint) Then
					Return False
				End If
				Me._autoDelete = DeleteEmptyStatus.DoNotDelete
				Dim t As NestedHTMLItem = cursorPoint.FindNearestTable()
				Dim r As NestedHTMLItem = cursorPoint.FindNearestRow()
				Dim c As NestedHTMLItem = cursorPoint.FindNearestCell()

				If IsNothing(c) OrElse IsNothing(t) Then
					Return False
				End If
				Me.DeselectAll(False)
				Dim index As Integer = c.ColumnIndex()

				' Attempt to insert a column based on the currently hilighted cells
				result = t.InsertColumn(index, insertBelowCurrentColumn, False)
				Return result
			Catch e As System.Exception
				Me.HandleException(e)

				Return False
			Finally
				Me.EndEdit(True)
			End Try
		End Function 'InsertColumn

		''' <summary>
		''' Builds a 2x2 table. The target is the most recent selection, then the first selected
		''' item, then the form item, then the document root. The table goes into the target's
		''' nearest cell, or into the root when there is none.
		''' </summary>
		Public Function InsertTable() As Boolean
			Dim result As Boolean = False	' succeed or fail

			Try
				Me.BeginEdit()	' this change does an undo

				Me._autoDelete = DeleteEmptyStatus.DoNotDelete
				Dim target As BaseItem = Me.MostRecentlySelectedItem
				Dim wasFormTarget As Boolean = False

				If IsNothing(target) Then
					target = Me._HTML.FindFirstSelectedItem()
				End If
				If IsNothing(target) Then
					target = Me._HTML.GetFormItem()
					wasFormTarget = True
					If IsNothing(target) Then
						target = Me._HTML
					End If
				End If
				Dim parent As NestedHTMLItem = target.FindNearestCell()

				If IsNothing(parent) Then
					parent = Me._HTML
				End If
				Me.DeselectAll(False)

				Dim table As NestedHTMLItem = Nothing
				Dim tr As NestedHTMLItem = Nothing
				Dim item As TextItem = Nothing

				table = New NestedHTMLItem(Me, parent, "ISD" + NewID().ToString(), "TABLE", True, "<table>")
				' A form target puts the table just after the form item. Any other target puts it
				' at the target's own position, ahead of it.
				If wasFormTarget Then
					parent.InsertItem(target.ItemIndex() + 1, table)
				Else
					parent.InsertItem(target.ItemIndex(), table)
				End If
				'  First row
				tr = New NestedHTMLItem(Me, table, "ISD" + NewID().ToString(), "TR", True, "<tr>")
				' The first cell becomes MostRecentlySelectedItem. All four cells are left
				' selected, and each holds a non-breaking space.
				parent = New NestedHTMLItem(Me, tr, "ISD" + NewID().ToString(), "TD", True, "<td>")
				parent.Selected = True
				Me.MostRecentlySelectedItem = parent
				item = New TextItem(Me, parent, "ISD" + NewID().ToString(), HTMLEditor.SpecialNBSP)
				parent = New NestedHTMLItem(Me, tr, "ISD" + NewID().ToString(), "TD", True, "<td>")
				parent.Selected = True
				item = New TextItem(Me, parent, "ISD" + NewID().ToString(), HTMLEditor.SpecialNBSP)
				'  Second row
				tr = New NestedHTMLItem(Me, table, "ISD" + NewID().ToString(), "TR", True, "<tr>")
				parent = New NestedHTMLItem(Me, tr, "ISD" + NewID().ToString(), "TD", True, "<td>")
				parent.Selected = True
				item = New TextItem(Me, parent, "ISD" + NewID().ToString(), HTMLEditor.SpecialNBSP)
				parent = New NestedHTMLItem(Me, tr, "ISD" + NewID().ToString(), "TD", True, "<td>")
				parent.Selected = True
				item = New TextItem(Me, parent, "ISD" + NewID().ToString(), HTMLEditor.SpecialNBSP)
				result = True
				Return result
			Catch e As System.Exception
				Me.HandleException(e)

				Return False
			Finally
				Me.EndEdit(True)
			End Try
		End Function 'InsertTable

		''' <summary>
		''' Asks PanelBuilder for placeholder HTML from the given template and the page's master
		''' dictionary, then inserts it through InsertFieldValueHTML. That method nests its own undo
		''' edit inside this one. The wait cursor is restored in Finally on every path. No page info
		''' means a warning box and False.
		''' </summary>
		Public Function InsertTypedSingleRecordPanel(ByVal pTemplate As PanelTemplate) As Boolean
			Dim oldCursor As Cursor = Cursor.Current
			Try
				Cursor.Current = Cursors.WaitCursor
				Dim pInfo As PageInfo = Me.GetPageInfo()

				If IsNothing(pInfo) Then
					MessageBox.Show("There is nothing to edit.", "Nothing to Edit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
					Me.RestoreFocus()
					Return False
				End If
				Me.BeginEdit()	' this change does an undo

				Dim props As PanelProperties = New PanelProperties(pInfo.MasterDictionary)
				props.PanelTemplateObj = pTemplate
				Dim pb As PanelBuilder = New PanelBuilder(props, _componentBinding)
				Dim errMsg As String = ""
				Dim html As String
				Try
					' errMsg is filled by reference here and then used as the name for finding the
					' new item.
					html = pb.GetPlaceHolderHTML(errMsg)
				Catch ex As System.Exception
					' On a builder failure the edit is closed and focus restored here, before
					' returning False.
					DesignerUtilities2.ShowMessage(MainForm.Instance, "Panel Creation Failed", "Failed to create a new place holder panel. " + ex.Message + ". Verify that the template " + pTemplate.FilePath + " is valid.")
					Me.EndEdit(True)
					Me.RestoreFocus()
					Return False
				End Try
				Dim strBuffer As StringBuilder = New StringBuilder()
				InsertFieldValueHTML(html, False, False, "", 0)
				Dim item As BaseItem = Me.FindGENItemByName(errMsg)

				If Not IsNothing(item) Then
					item.Selected = True
					Me._mostRecentlySelectedItem = item
				End If
				Me.EndEdit(True)
				Me.RestoreFocus()
				Return True
			Catch e As System.Exception
				Me.HandleException(e)

				Return False
			Finally
				Cursor.Current = oldCursor
			End Try
		End Function 'InsertTypedSingleRecordPanel

		Public Function InsertTypedMultipleRecordsPanel(ByVal pTemplate As PanelTemplate) As Boolean
			' Multi-record panels take the same path. Only the template differs.
			Return Me.InsertTypedSingleRecordPanel(pTemplate)
		End Function

#End Region 'table insertion methods
#End Region ' insertion methods

		''' <summary>
		''' With no selection, or for anything other than GEN:RECORD, the binding wizard opens on
		''' the Styles tab in default mode. For a record, the given tab, mode and expand flag are
		''' passed with a first argument of False.
		''' </summary>
		Public Function DoubleClick(Optional ByVal startTab As BindingWizard.StartingTab = BindingWizard.StartingTab.Styles, Optional ByVal bindMode As BindingWizard.BindingMode = BindingWizard.BindingMode.DefaultMode, Optional ByVal expandSelectedBinderTreeNode As Boolean = False) As Boolean
			Dim bi As BaseItem = Me.MostRecentlySelectedItem

			If IsNothing(bi) Then
				Return Me.Bind(True, BindingWizard.StartingTab.Styles, BindingWizard.BindingMode.DefaultMode, False)
			End If
			If bi.TagName = "GEN:RECORD" Then
				If IsNothing(startTab) AndAlso IsNothing(bindMode) Then
					Return Me.Bind(True, BindingWizard.StartingTab.Styles, BindingWizard.BindingMode.DefaultMode, expandSelectedBinderTreeNode)
				ElseIf IsNothing(startTab) AndAlso Not IsNothing(bindMode) Then
					Return Me.Bind(True, BindingWizard.StartingTab.Styles, bindMode, expandSelectedBinderTreeNode)
				ElseIf Not IsNothing(startTab) AndAlso IsNothing(bindMode) Then
					Return Me.Bind(False, startTab, BindingWizard.BindingMode.DefaultMode, expandSelectedBinderTreeNode)
				Else
					Return Me.Bind(False, startTab, bindMode, expandSelectedBinderTreeNode)
				End If
			ElseIf bi.TagName = "GEN:TABLE" Then
				Return Me.Bind(True, BindingWizard.StartingTab.Styles, BindingWizard.BindingMode.DefaultMode, False)
			Else
				Return Me.Bind(True, BindingWizard.StartingTab.Styles, BindingWizard.BindingMode.DefaultMode, False)
			End If
		End Function 'DoubleClick

		''' <summary>
		''' Returns the NAME attribute of the HTML item with this id, or "" when the item is Nothing
		''' or not HTML.
		''' </summary>
		Public Function GetTagName(ByVal ID As String) As String
			Dim item As BaseItem = CType(Me._lookupTable(ID), BaseItem)
			If Not IsNothing(item) AndAlso item.IsHTML Then
				Dim htmlItem As HTMLItem = CType(item, HTMLItem)
				Return htmlItem.Attribute("NAME")
			End If
			Return ""
		End Function 'GetTagName

		''' <summary>
		''' A GEN start tag loses its "GEN:" prefix, so "GEN:RECORD" gives "RECORD". End tags and
		''' other tags come back whole.
		''' </summary>
		Public Function GetTagType(ByVal ID As String) As String
			Dim item As BaseItem = CType(Me._lookupTable(ID), BaseItem)
			If Not IsNothing(item) AndAlso item.IsHTML Then
				Dim htmlItem As HTMLItem = CType(item, HTMLItem)

				If htmlItem.TagName.StartsWith("GEN:") AndAlso htmlItem.IsStartTag Then
					Return htmlItem.TagName.Substring(4)
				Else
					Return htmlItem.TagName
				End If
			End If
			Return ""
		End Function 'GetTagType

		''' <summary>
		''' Returns the text after the last backslash, so "C:\pages\Home.aspx" gives "Home.aspx". A
		''' path with no backslash comes back unchanged.
		''' </summary>
		Private Shared Function Filename(ByVal fullPath As String) As String
			Dim index As Integer = fullPath.LastIndexOf("\")

			If index < 0 Then
				Return fullPath
			End If
			Return fullPath.Substring(index + 1)
		End Function 'Filename

		''' <summary>
		''' Returns True in every path that does not throw, including when nothing was written. If
		''' the user declines the prompt, the page is reloaded from disk, which throws away the
		''' edits.
		''' </summary>
		Public Function Save(ByVal askToSaveChanges As Boolean) As Boolean
			Try
				If Not Me.IsEditable Then	' not loaded yet
					Return True
				End If
				' The snippet editor's pending text is flushed as its own edit. Failures here are
				' swallowed, so saving goes on.
				Try
					Me.BeginEdit()
					Me.UpdateHTMLSnippetEditor()
				Catch e As System.Exception
				Finally
					Me.EndEdit(True)
				End Try
				If Not Me._undoBuffer.AreThereUnsavedChanges AndAlso Not Me.UnsavedSnippetChanges Then
					Return True
				End If
				If askToSaveChanges AndAlso PagePropertiesSourcePage.PromptToSaveChanges(Me._fullFilePath) <> DialogResult.Yes Then
					If IsNothing(Me._browser) Then
						Me.Restart(Me._fullFilePath, Me._doc, Me._highlightMenu, True, True, True)
					Else
						Me.Restart(Me._fullFilePath, Me._browser, Me._highlightMenu, True, True, True)
					End If
					Me.SaveState()
					Return True	' did not save to disk
				End If
				Me.RestoreFocus()
				Me.UpdateStatusBar("Saving...")
				' The page info is rebuilt before compositors are cleaned, so the cleanup sees the
				' current layout.
				Me._forcePageInfoRebuild = True
				Dim pageInfo As PageInfo = Me.GetPageInfo()
				If Not IsNothing(pageInfo) Then
					PanelBinder.CleanCompositors(pageInfo.MasterDictionary, Me._componentBinding, Me._fullFilePath)
				End If
				Dim fileHTML As String = Me.LayoutHTML()

				Me.DetectOutOfDateChecksum(fileHTML)
				CommonUtils.WriteTextFile(Me._fullFilePath, fileHTML, False)
				' Taken right after the write, so it matches the file just saved.
				Me._lastChanged = System.IO.File.GetLastWriteTimeUtc(Me._fullFilePath)
				Dim sourceCodePath As String = GetFilePathToSourceCode(Me._fullFilePath)

				' The code-behind and controls files are rewritten only when they already exist,
				' never created.
				If System.IO.File.Exists(sourceCodePath) Then
					CommonUtils.WriteTextFile(sourceCodePath, Me._sourceCode, False)
				End If
				Dim controlsCode As String = GetFilePathToControlsCode(Me._fullFilePath)

				If System.IO.File.Exists(controlsCode) Then
					CommonUtils.WriteTextFile(controlsCode, Me._controlsCode, False)
				End If
				Dim isfileHeaderDirty As Boolean = False

				If Not IsNothing(Me.ComponentBinding) Then

					Dim cdfPath As String = CommonUtils.GetCDFNameFromTemplateName(Me._fullFilePath)
					Me.ComponentBinding.PrintToFile(cdfPath)
				End If
				' The dirty flags are cleared only after every write has succeeded. An exception
				' leaves them set.
				Me._undoBuffer.AreThereUnsavedChanges = False
				Me.UnsavedSnippetChanges = False
				Dim main As MainForm = MainForm.Instance

				Me.UpdateStatusBar(Filename(Me._fullFilePath) + " has been saved.")
				Me.TriggerRefresh(isfileHeaderDirty)
				Return True
			Finally
				' The cached component definition is evicted on every exit, so later readers
				' reload it from the CDF file.
				Dim cdfName As String = CommonUtils.GetCDFNameFromTemplateName(Me._fullFilePath)

				If cdfName <> "" Then
					CacheUtils.RemoveComponentDefinition(cdfName)
				End If
			End Try
		End Function 'Save

		''' <summary>
		''' Reloads the page from disk, as a declined save does. The flags are cleared afterwards
		''' because the reloaded page matches the file.
		''' </summary>
		Public Function Discard() As Boolean
			Try
				If Not Me.IsEditable Then
					Return True
				End If
				If Not Me._undoBuffer.AreThereUnsavedChanges AndAlso Not Me.UnsavedSnippetChanges Then
					Return True
				End If
				Me.UpdateStatusBar("Discarding changes...")
				If IsNothing(Me._browser) Then
					Me.Restart(Me._fullFilePath, Me._doc, Me._highlightMenu, True, True, True)
				Else
					Me.Restart(Me._fullFilePath, Me._browser, Me._highlightMenu, True, True, True)
				End If
				Me.SaveState()
				Me.UnsavedSnippetChanges = False
				Me._undoBuffer.AreThereUnsavedChanges = False
				Me.UpdateStatusBar("Discarded changes to " + Filename(Me._fullFilePath) + ".")
				Return True
			Finally
				Dim cdfName As String = CommonUtils.GetCDFNameFromTemplateName(Me._fullFilePath)

				If cdfName <> "" Then
					CacheUtils.RemoveComponentDefinition(cdfName)
				End If
			End Try
		End Function 'Discard

		''' <summary>
		''' Inititalize resets the editor state, so the collapsed groups and file path are captured
		''' first and restored after the new HTML is parsed.
		''' </summary>
		Private Sub ReloadHTML(ByVal html As String)
			Dim collapsedGroups As String = Me.GetCollapsedGroups()
			Dim fullFilePath As String = Me._fullFilePath

			Me.Inititalize(True, False, False)
			Me._fullFilePath = fullFilePath
			Me._fileBuffer = html
			Me._fileBufferArray = CType(Me._fileBuffer, Char())
			Me.ParseLayoutHTML()
			Me.SetCollapsedGroups(collapsedGroups, True)
		End Sub

		''' <summary>
		''' Takes the layout edited in the page's HTML tab as the page's layout, as one edit that
		''' Undo takes back and Save writes.
		''' </summary>
		Friend Sub TakeLayout(ByVal html As String)
			' BeginEdit comes before Try, so EndEdit runs only for an edit that actually began.
			Me.BeginEdit()
			Try
				Me.ReloadHTML(html)
			Finally
				Me.EndEdit(True)
			End Try
		End Sub

		''' <summary>True while the page has edits of the Design tab that its file has not.</summary>
		Friend ReadOnly Property HasUnsavedChanges() As Boolean
			Get
				Return Me._undoBuffer.AreThereUnsavedChanges OrElse Me.UnsavedSnippetChanges
			End Get
		End Property

		''' <summary>
		''' Opens the layout source panel with the caret at 0. For a GEN item inside a cell, the
		''' caret goes to the first "GEN:" in the source text instead. The same index is given as
		''' both start and end, so nothing is selected.
		''' </summary>
		Public Function EditHTML() As Boolean
			Dim result As Boolean = False	' succeed or fail

			Try
				Dim substringIndex As Integer = 0
				Dim item As BaseItem = Me.MostRecentlySelectedItem

				If Not IsNothing(item) AndAlso item.TagName.StartsWith("GEN:") Then
					Dim cell As BaseItem = item.FindNearestCell()

					If Not IsNothing(cell) Then
						substringIndex = MainForm.Instance.CurrentPageBuilderPanel.SourceText.IndexOf("GEN:")
						If substringIndex < 0 Then
							substringIndex = 0
						End If
					End If
				End If
				MainForm.Instance.CurrentPageBuilderPanel.ToggleLayoutSourcePanelVisibility(substringIndex, substringIndex, False)
				Return True
			Catch ex As System.Exception
				Me.HandleException(ex)

				Return False
			Finally
			End Try
		End Function 'EditHTML

		Public ReadOnly Property ComponentBinding() As ComponentDefinition
			Get
				Return Me._componentBinding
			End Get
		End Property

		''' <summary>
		''' queryDef is cleared first, so the caller gets Nothing when no compositor exists for the
		''' record name.
		''' </summary>
		Private Sub GetQueryDef(ByVal recordName As String, ByRef queryDef As ComponentDefinitionTypes.QueryDefinition)
			queryDef = Nothing

			If Me.ComponentBinding.IsCompositorExisting(recordName) Then
				Dim compositor As ComponentAttributeGroup = PagePropertiesPageUtils.GetCompositor(Me.ComponentBinding, recordName)

				queryDef = compositor.queryDefinition
			End If
		End Sub

	End Class 'HTMLEditor

End Namespace
