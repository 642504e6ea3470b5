' Handles item selection in the HTML page designer and the panel bookkeeping that goes with it.
' SelectTag finds an item by element ID in _lookupTable and sets the Selected flags on BaseItem
' objects, choosing among a plain click, a toggle (preserveSelection), a range from the last
' selected item (extensionSelection) and a popup-menu click, then calls Render(True).
' ExpandSelectionScope moves each selection up to its enclosing cell, and DeexpandSelectionScope
' moves it down to a first child. The panel helpers walk LookupList in document order, counting
' visible panel start tags and tracking nesting depth to work out a panel's ordinal, depth, parent
' and sibling range. MostRecentlySelectedItem, _columnIndex and the Shared help-tip and cell-count
' fields are state that these calls share.
Option Strict Off
Option Explicit On 

Imports System
Imports System.Drawing
Imports System.XML
Imports System.Xml.XPath
Imports System.CodeDom
Imports System.CodeDom.Compiler
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Windows
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports ADODB
Imports System.Management
Imports mshtml
Imports MsHtmHstInterop
Imports GalvaVik.BaseClasses
Imports GalvaVik.Internal
Imports GalvaVik.Designer
Imports GalvaVik.PageBuilder.Forms
Imports GalvaVik.DesignerUI.PageBuilder
Imports GalvaVik.DesignerUI.Main
Imports Microsoft.Win32
Imports genghis
Imports ISD = GalvaVik.Designer
Imports [IS] = GalvaVik.PageBuilder
Imports ISCU = CSharpUtilities

Namespace DesignerUI.PageBuilder
	Partial Public Class HTMLEditor
		Inherits HTMLUpdator

#Region " Declarations "

		''' <summary>
		''' Set on each SelectTag call to that call's popupMenu argument, so later code can tell a
		''' popup-menu selection from a click.
		''' </summary>
		Private _popupMenu As Boolean
		''' <summary>
		''' Shared, so the help-tip flags and the cell counter are common to every HTMLEditor
		''' instance, not kept per editor.
		''' </summary>
		Private Shared _showShiftClickHelpTip As Boolean
		Private Shared _showCtrlClickHelpTip As Boolean
		Private Shared _cellSelectionCount As Integer

#End Region

#Region " Selecting / Unselecting Items "

		''' <summary>
		''' Returns True once a known item has been handled, because itemWasExpanded is forced True
		''' near the end. Returns False when the editor is not selectable, the ID has no item, a
		''' range crosses tables, or an exception is caught.
		''' </summary>
		Public Function SelectTag(ByVal elementID As String, Optional ByVal selected As Boolean = True, Optional ByVal preserveSelection As Boolean = False, Optional ByVal extensionSelection As Boolean = False, Optional ByVal popupMenu As Boolean = False) As Boolean

			Try
				If (Not Me.IsSelectable) Then
					Return False
				End If

				' Strips the suffix so the ID matches the lookup-table key, e.g. "td12UNNEEDED"
				' becomes "td12".
				If elementID.EndsWith("UNNEEDED") Then
					elementID = elementID.Substring(0, elementID.Length - "UNNEEDED".Length)
				End If

				Dim chosenItem As BaseItem = CType(_lookupTable.Item(elementID), BaseItem)

				Dim itemWasExpanded As Boolean = False
				' Only a plain click counts as a solo select. The inner Render calls run only for
				' it, while every path with a found item still reaches the final Render.
				Dim isSoloSelect As Boolean = ((Not preserveSelection) AndAlso (Not extensionSelection))

				_dragAndDropBeingAborted = False
				_popupMenu = popupMenu
				If (preserveSelection AndAlso Not popupMenu) Then
					_showShiftClickHelpTip = True
					_showCtrlClickHelpTip = False
				End If

				' An unknown ID clears the selection on a plain click; with either modifier the
				' current selection is left as it is.
				If IsNothing(chosenItem) Then
					If (Not preserveSelection) AndAlso (Not extensionSelection) Then
						DeselectAll(False)
					End If
				Else
					Dim lastSelectedItem As BaseItem = Me.MostRecentlySelectedItem
					Dim parentTable2 As BaseItem
					If extensionSelection Then
						If Not popupMenu Then
							_showShiftClickHelpTip = False
						End If
						If Not IsNothing(lastSelectedItem) Then
							Dim parentTable1 As BaseItem = lastSelectedItem.FindNearestTable()
							parentTable2 = chosenItem.FindNearestTable()
							' A range may not span two tables. The check returns before any
							' Selected flag changes, and redraws with _mustUpdateUnselectedCells
							' switched on only for that one Render.
							If parentTable1 IsNot parentTable2 Then
								System.Windows.Forms.MessageBox.Show("Shift click selection is supported within a single HTML table only.", "Unable to Select", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)

								_mustUpdateUnselectedCells = True
								Me.UpdateStatusBar("Restoring selection...")
								Me.Render(True)
								Me.ClearStatusBar()
								_mustUpdateUnselectedCells = False

								Return False
							End If
						End If
					End If

					' Panel and non-panel selections are kept apart: choosing one kind clears
					' every selection of the other.
					If chosenItem.IsAPanel Then
						Me.DeselectAllNonPanelTags()
					Else
						Me.DeselectAllPanelTags()
					End If

					'Need to check if user clicked on GEN tag or the different controls implemented using GEN tags
					Select Case chosenItem.TagName
						Case "GEN:CATEGORYFILTER", "GEN:PAGINATION", "GEN:BUTTON", "GEN:IMAGEBUTTON", "GEN:LINKBUTTON", "GEN:PUSHBUTTON", "GEN:SELECTION"
							' A GEN control is promoted to its parent when the parent is
							' unselected, has exactly one GEN start tag and has no TABLE among its
							' direct items. elementID is updated to match.
							If Not IsNothing(chosenItem.ParentItem) AndAlso Not chosenItem.ParentItem.Selected AndAlso chosenItem.ParentItem.GetNumberOfGENStartTags() = 1 Then
								Dim parentItem As NestedHTMLItem = CType(chosenItem.ParentItem, NestedHTMLItem)
								Dim ParentItemList As ArrayList = parentItem.ItemList
								Dim chosenTableChild As Boolean = True
								' For Category filter control search to see if GEN tag is in a Table within a TD/TR tags
								For Each tagItem As BaseItem In ParentItemList
									If tagItem.TagName = "TABLE" Then
										chosenTableChild = False
									End If
								Next
								If chosenTableChild Then	'Select the GEN Parent item
									chosenItem = chosenItem.ParentItem
									elementID = chosenItem.ID
								End If
							End If
					End Select

					' Counts cell clicks across all editors, leaving popup-menu clicks out.
					If chosenItem.TagName = "TD" OrElse chosenItem.TagName = "TH" Then
						If Not popupMenu Then
							_cellSelectionCount = _cellSelectionCount + 1
						End If
					End If

					If Not IsNothing(_browser) Then
						_browser.SaveScrollPosition()
					End If

					If extensionSelection Then
						If Not IsNothing(lastSelectedItem) Then
							Dim endPointTagTable As BaseItem = chosenItem.FindNearestTable()
							Dim startPointTagTable As BaseItem = lastSelectedItem.FindNearestTable
							If Not preserveSelection Then
								Me.DeselectAll(False)
							End If

							' Cell ranges select a rectangle. For example, an anchor at row 1, col
							' 3 and a click at row 2, col 1 give rows 1–2 and cols 1–3: six
							' positions, each looked up in the anchor's table and selected if
							' found. Non-cell ends are first replaced by their nearest cell.
							If lastSelectedItem.TagName = "TD" OrElse chosenItem.TagName = "TD" OrElse lastSelectedItem.TagName = "TH" OrElse chosenItem.TagName = "TH" Then
								Dim startCellCandidate As BaseItem = lastSelectedItem
								Dim endCellCandidate As BaseItem = chosenItem
								If (startCellCandidate.TagName <> "TD") And (startCellCandidate.TagName <> "TH") Then
									startCellCandidate = startCellCandidate.FindNearestCell()
								End If
								If (endCellCandidate.TagName <> "TD") And (endCellCandidate.TagName <> "TH") Then
									endCellCandidate = endCellCandidate.FindNearestCell()
								End If

								'checks
								If Not IsNothing(startCellCandidate) AndAlso Not IsNothing(endCellCandidate) Then
									startPointTagTable = startCellCandidate.FindNearestTable()
									endPointTagTable = endCellCandidate.FindNearestTable()

									If Not IsNothing(startPointTagTable) AndAlso Not IsNothing(endPointTagTable) Then

										'convert to grid location
										Dim startRowIndex, endRowIndex, startColIndex, endColIndex As Integer
										startColIndex = Math.Min(startCellCandidate.ColumnIndex(), endCellCandidate.ColumnIndex())
										endColIndex = Math.Max(startCellCandidate.ColumnIndex(), endCellCandidate.ColumnIndex())
										startRowIndex = Math.Min(startCellCandidate.RowIndex(), endCellCandidate.RowIndex())
										endRowIndex = Math.Max(startCellCandidate.RowIndex(), endCellCandidate.RowIndex())

										Dim rowColumnItem As BaseItem = Nothing

										For currentRowIndex As Integer = startRowIndex To endRowIndex
											For currentColumnIndex As Integer = startColIndex To endColIndex
												'go to that location select everything in that location
												If startPointTagTable.FindColumnByRowAndColumn(currentRowIndex, currentColumnIndex, rowColumnItem) Then
													rowColumnItem.Selected = True
													itemWasExpanded = True
												End If
											Next
										Next

										'finally set state to the specified mostRecentlySelectedItem
										Me.MostRecentlySelectedItem = lastSelectedItem
									End If
								End If
							Else
								' Non-cell ranges take every item between the two ends in
								' LookupList order, swapping the ends if needed (e.g. 7 and 3
								' become 3..7). Already selected items and table-structure tags
								' are left alone. The anchor is then restored so a further
								' shift-click extends from the same item.
								Dim allItems As ArrayList = Me.LookupList()
								Dim index1 As Integer = allItems.IndexOf(lastSelectedItem)
								Dim index2 As Integer = allItems.IndexOf(chosenItem)
								Dim currentRowBoundaryIndex As BaseItem
								If (index1 >= 0) AndAlso (index2 >= 0) Then
									If (index1 > index2) Then
										Dim tempIndex As Integer = index1
										index1 = index2
										index2 = tempIndex
									End If

									Dim i As Integer
									For i = index1 To index2
										currentRowBoundaryIndex = DirectCast(allItems(i), BaseItem)
										If (Not currentRowBoundaryIndex.Selected) Then
											Select Case currentRowBoundaryIndex.TagName
												Case "TD", "TH", "TR", "TABLE"
													'skip
												Case Else
													currentRowBoundaryIndex.Selected = True
													itemWasExpanded = True
											End Select
										End If
									Next
								End If

								'finally set state to the specified mostRecentlySelectedItem
								Me.MostRecentlySelectedItem = lastSelectedItem
							End If
						End If

						If itemWasExpanded Then
							If (isSoloSelect) Then
								Me.Render(True)
							End If
						End If

					Else

						' Clicking an already selected item works three ways. A popup click only
						' makes it the anchor. A toggle unselects it and moves the anchor to the
						' first item still selected. A plain click collapses the selection to just
						' this item.
						If chosenItem.Selected Then

							If popupMenu Then
								Me.MostRecentlySelectedItem = chosenItem
							ElseIf preserveSelection Then
								chosenItem.Selected = False
								If (chosenItem Is Me.MostRecentlySelectedItem) Then
									Me.MostRecentlySelectedItem = _HTML.FindFirstSelectedItem()
								End If
							Else
								Me.DeselectAll(False)
								chosenItem.Selected = True
								Me.MostRecentlySelectedItem = chosenItem
							End If

							If isSoloSelect Then
								Me.Render(True)
							End If

						Else
							' Items with no parent never clear the existing selection here. A
							' popup click on the child of a selected parent keeps the parent
							' selected.
							If Not chosenItem.ParentItem Is Nothing Then
								If popupMenu AndAlso chosenItem.ParentItem.Selected Then
									'keep the parent selection
								ElseIf Not preserveSelection Then
									Me.DeselectAll(False)
								End If
							End If

							itemWasExpanded = True

							' The cell's ordinal among all TD/TH items is recorded, e.g. the third
							' cell gets 2. After saving and rendering, LookupList is fetched again
							' and the cell at that ordinal is selected, so the cell can be found
							' even if the list now holds different objects. If the cell is not in
							' the list, the ordinal stays -1 and nothing is reselected.
							If chosenItem.TagName = "TD" OrElse chosenItem.TagName = "TH" Then
								If chosenItem.IsTDTagComplete() Then

									Dim wasDirtyOnEnter As Boolean = MainForm.Instance.CurrentPageBuilderPanel.ItemIsDirty

									Dim itemIndex As Integer
									Dim list As ArrayList = Me.LookupList

									itemIndex = list.IndexOf(chosenItem)
									Dim i As Integer = 0
									Dim currentItem As BaseItem
									For Each currentItem In list
										If (currentItem.TagName = "TD") OrElse (currentItem.TagName = "TH") Then
											If (currentItem Is chosenItem) Then
												itemIndex = i
												Exit For
											End If
											i += 1
										End If
									Next

									' Pending text in the syntax box is saved before the selection
									' changes, and this forces the render path as if it were a
									' solo select.
									If MainForm.Instance.CurrentPageBuilderPanel.ItemIsDirty Then
										MainForm.Instance.CurrentPageBuilderPanel.SaveSyntaxBoxContents()
										isSoloSelect = True
									End If

									If popupMenu AndAlso chosenItem.ParentItem.Selected Then
										'keep the parent selection
									ElseIf Not preserveSelection Then
										Me.DeselectAll(False)
									End If

									_columnIndex = chosenItem.ColumnIndex()

									If (isSoloSelect) Then
										Me.Render(True)
									End If

									list = Me.LookupList

									Dim nearestItem As BaseItem = Nothing
									i = 0
									For Each currentItem In list
										If (currentItem.TagName = "TD") OrElse (currentItem.TagName = "TH") Then
											If (i = itemIndex) Then
												nearestItem = currentItem
												Exit For
											End If
											i += 1
										End If
									Next
									If (Not IsNothing(nearestItem)) AndAlso (((nearestItem.TagName = "TD") OrElse (nearestItem.TagName = "TH"))) AndAlso (Not nearestItem.Selected) Then
										nearestItem.Selected = True

										If (isSoloSelect) Then
											Me.Render(True)
										End If
									End If
								End If

							End If
							' For GEN tags, if the syntax box was dirty on entry, the saved text
							' may have replaced the items. The tag is then looked up again by its
							' NAME attribute and that item becomes the selection and the anchor.
							' An empty NAME skips the lookup.
							If chosenItem.TagName.StartsWith("GEN:") Then
								Dim wasDirtyOnEnter As Boolean = MainForm.Instance.CurrentPageBuilderPanel.ItemIsDirty

								chosenItem.Selected = True
								If MainForm.Instance.CurrentPageBuilderPanel.ItemIsDirty Then
									MainForm.Instance.CurrentPageBuilderPanel.SaveSyntaxBoxContents()
									isSoloSelect = True
								End If
								If wasDirtyOnEnter Then
									Dim genTagItem As HTMLItem = CType(chosenItem, HTMLItem)
									Dim genTagName As String = genTagItem("NAME")
									If (genTagName <> "") Then
										Me.DeselectAll(False)
										Dim genItem As BaseItem = FindGENItemByName(genTagName)
										If (Not IsNothing(genItem)) Then
											chosenItem = genItem
											chosenItem.Selected = True
											Me.MostRecentlySelectedItem = chosenItem
											If (isSoloSelect) Then
												Me.Render(True)
											End If
										End If
									End If
								Else
									If (isSoloSelect) Then
										Me.Render(True)
									End If
								End If
								_columnIndex = chosenItem.ColumnIndex()
							End If
						End If
					End If

					' Forcing the flag means every found item gets a final Render. The toolbar
					' smart tip is refreshed only for non-popup clicks on non-panel items.
					itemWasExpanded = True

					If (itemWasExpanded) Then
						Me.Render(True)
						If Not popupMenu AndAlso Not chosenItem.IsAPanel Then
							Me.UpdateToolbarWithSmartTip(True)
						End If
					End If
				End If


				' Runs on every path that does not return early or throw, including the path where
				' the ID was not found.
				Me.UpdateHTMLSnippetEditor()
				Me.RestoreFocus()

				Return itemWasExpanded

			Catch ex As Exception
				' Errors are passed to HandleException, and the call reports no selection change.
				Me.HandleException(ex)
				Return False
			Finally
			End Try

		End Function

		''' <summary>
		''' Each selected item whose parent exists and is unselected is moved to the nearest TD/TH
		''' strictly above it, so a selected cell moves to the cell of its outer table. When nothing
		''' moves, the anchor is cleared. Both outcomes render and return True, while a caught
		''' exception gives False.
		''' </summary>
		Public Function ExpandSelectionScope() As Boolean

			Try
				Dim selectedItems As New ArrayList
				Dim obj As Object
				Dim list As ArrayList = Me.LookupList

				Dim item As BaseItem
				Dim wasExpanded As Boolean = False

				For Each obj In list
					item = CType(obj, BaseItem)
					If item.Selected Then
						' Top-level items and children of already selected parents are skipped,
						' which keeps a selected parent from being broken up.
						If Not IsNothing(item.ParentItem) AndAlso Not item.ParentItem.Selected Then		'If a parent is selected do not deselect
							selectedItems.Add(item)
						End If
					End If
				Next


				Dim pastEndParent As BaseItem
				For Each obj In selectedItems
					pastEndParent = obj.ParentItem
					Do While Not IsNothing(pastEndParent)
						If Not pastEndParent.TagName = "TD" And Not pastEndParent.TagName = "TH" Then
							pastEndParent = pastEndParent.ParentItem
						Else
							If obj IsNot pastEndParent Then
								wasExpanded = True
								obj.Selected = False
								pastEndParent.Selected = True
								Exit Do
							End If
						End If
					Loop

				Next

				If Not wasExpanded Then
					wasExpanded = True
					Me.MostRecentlySelectedItem = Nothing
				End If

				If (wasExpanded) Then
					Me.Render(True)
					Return True
				End If

				Return False

			Catch ex As Exception
				Me.HandleException(ex)
			Finally
			End Try

		End Function

		''' <summary>
		''' Each selected item is replaced by a child when one is available. The first choice is the
		''' item found at GEN start-tag index 0, if it is selectable and unselected. Otherwise, for
		''' a nested item, it is the first cell of the first row of the first TABLE item that has
		''' one. Otherwise the item itself is kept. Returns False without rendering when nothing is
		''' selected.
		''' </summary>
		Public Function DeexpandSelectionScope() As Boolean

			Try
				Dim selectedItems As New ArrayList
				Dim childTDTag As BaseItem
				Dim obj As Object
				Dim list As ArrayList = Me.LookupList
				Dim item As BaseItem
				Dim nestedItem As NestedHTMLItem
				Dim listOfItemInNestedItem As ArrayList
				Dim itbleItem As BaseItem

				For Each obj In list
					Dim selectedItem As Boolean = False
					item = CType(obj, BaseItem)
					If item.Selected Then
						If item.FindItemByGENStartTagIndex(0, childTDTag) AndAlso childTDTag.IsSelectable AndAlso Not childTDTag.Selected Then
							selectedItems.Add(childTDTag)
							selectedItem = True
						ElseIf item.IsNested Then
							nestedItem = CType(item, NestedHTMLItem)
							listOfItemInNestedItem = nestedItem.ItemList
							For Each itbleItem In listOfItemInNestedItem
								If itbleItem.TagName = "TABLE" Then
									Dim unSelectedtr As BaseItem
									If itbleItem.FindRowByIndex(0, unSelectedtr, False) Then	'Create selection Scope for only  1st Table
										Dim tdItem As BaseItem
										If unSelectedtr.FindColumnByIndex(0, tdItem, False) Then
											selectedItems.Add(tdItem)
											selectedItem = True
											Exit For
										End If
									End If
								End If
							Next
						End If

						If Not selectedItem Then
							selectedItems.Add(item)
						End If

					End If
				Next

				' The whole selection is cleared before the collected items are selected, so items
				' that were dropped end up unselected.
				If selectedItems.Count > 0 Then
					Me.DeselectAll(False)

					For Each obj In selectedItems
						obj.Selected = True
					Next

					Me.Render(True)
					Return True
				End If

				Return False

			Catch ex As Exception
				Me.HandleException(ex)
			Finally
			End Try

		End Function

		''' <summary>
		''' Scans LookupList for unselected items with the current item's tag name. previousItem
		''' ends as the last such item before the current one, and nextItem as the first after it.
		''' For example, with P1 unselected, P2 current, P3 selected and P4 unselected, the result
		''' is P1 and P4. Outputs with no match keep whatever the caller passed in.
		''' </summary>
		Private Sub FindNearestUnselectedItem(ByRef currentSelectedItem As BaseItem, ByRef previousItem As BaseItem, ByRef nextItem As BaseItem)
			Dim item As BaseItem
			Dim foundCurrent As Boolean
			Dim obj As Object
			Dim list As ArrayList = Me.LookupList

			foundCurrent = False
			For Each obj In list
				item = CType(obj, BaseItem)
				If item.ID = currentSelectedItem.ID Then
					foundCurrent = True
				ElseIf Not item.Selected AndAlso item.TagName = currentSelectedItem.TagName Then
					If foundCurrent Then
						nextItem = item
						Return
					End If
					previousItem = item
				End If
			Next

			' When the current item's ID is not in the list and it is not a cell, a second pass
			' uses the first TD/TH in the list as the pivot instead.
			If Not foundCurrent AndAlso Not currentSelectedItem.TagName = "TD" And Not currentSelectedItem.TagName = "TH" Then
				For Each obj In list
					item = CType(obj, BaseItem)
					If item.TagName = "TD" OrElse item.TagName = "TH" Then
						foundCurrent = True
					ElseIf Not item.Selected AndAlso item.TagName = currentSelectedItem.TagName Then
						If foundCurrent Then
							nextItem = item
							Return
						End If
						previousItem = item
					End If
				Next
			End If
		End Sub

		''' <summary>
		''' Returns the last visible panel start tag before the item with the given ID. Returns
		''' Nothing when none precedes it; if the ID is absent, it returns the last panel start tag
		''' in the whole list.
		''' </summary>
		Private Function FindPreviousPanelGroupTag(ByVal currentStartGroupTagID As String) As BaseItem
			Dim item As BaseItem
			Dim obj As Object
			Dim list As ArrayList = Me.LookupList
			Dim previousGroupTag As BaseItem = Nothing

			For Each obj In list
				item = CType(obj, BaseItem)
				If item.ID = currentStartGroupTagID Then
					Exit For
				End If
				If item.IsStartTag AndAlso item.IsAPanel AndAlso Not item.IsGroupAHiddenSpecialOne Then
					previousGroupTag = item
				End If
			Next

			Return previousGroupTag
		End Function

#End Region

#Region " Properties "

		Public ReadOnly Property PreviewMode() As Object
			Get
				Return _previewMode
			End Get
		End Property

		''' <summary>
		''' Undo is available when the editor is editable and either its own undo buffer or the
		''' current panel's syntax box can undo; CanRedo applies the same rule.
		''' </summary>
		Public ReadOnly Property CanUndo() As Boolean
			Get
				If Not Me.IsEditable Then
					Return False
				End If
				If Not _undoBuffer.CanUndo AndAlso Not MainForm.Instance.CurrentPageBuilderPanel.SyntaxBoxControl1.CanUndo Then
					Return False
				End If
				Return True
			End Get
		End Property

		Public ReadOnly Property CanRedo() As Boolean
			Get
				If Not Me.IsEditable Then
					Return False
				End If
				If Not _undoBuffer.CanRedo AndAlso Not MainForm.Instance.CurrentPageBuilderPanel.SyntaxBoxControl1.CanRedo Then
					Return False
				End If
				Return True
			End Get
		End Property

#End Region

#Region " Panels "

		''' <summary>
		''' Returns the 1-based ordinal of the innermost-counted panel start seen before goalItem.
		''' Returns -1 if goalItem lies outside all panels or is not in the list. For example, with
		''' [A start, X, A end, Y], X gives 1 and Y gives -1. A GEN:MENU start both opens and
		''' closes, and it is only closed after the goal check, so the menu tag itself counts as
		''' inside.
		''' </summary>
		Private Function GetPanelIndex(ByVal goalItem As BaseItem) As Integer
			Dim item As BaseItem
			Dim obj As Object
			Dim list As ArrayList = Me.LookupList
			Dim panelIndex As Integer = 0
			Dim nestingLevel As Integer = 0

			For Each obj In list
				item = CType(obj, BaseItem)
				If item.IsAPanel AndAlso Not item.IsGroupAHiddenSpecialOne Then
					If item.IsStartTag Then
						panelIndex += 1
						nestingLevel += 1
					End If
					If Not item.IsStartTag Then
						nestingLevel -= 1
					End If
				End If
				If item Is goalItem Then
					If nestingLevel = 0 Then
						Return -1
					End If
					Return panelIndex
				End If
				If item.IsAPanel AndAlso Not item.IsGroupAHiddenSpecialOne AndAlso item.TagName = "GEN:MENU" Then
					nestingLevel -= 1
				End If
			Next

			Return -1
		End Function

		''' <summary>
		''' Counts visible panel start tags, which is the highest ordinal GetPanelIndex can return.
		''' </summary>
		Private Function GetNumberOfPanels() As Integer
			Dim item As BaseItem
			Dim obj As Object
			Dim list As ArrayList = Me.LookupList
			Dim panelCount As Integer = 0

			For Each obj In list
				item = CType(obj, BaseItem)
				If item.IsAPanel AndAlso Not item.IsGroupAHiddenSpecialOne AndAlso item.IsStartTag Then
					panelCount += 1
				End If
			Next

			Return panelCount
		End Function

		''' <summary>
		''' Returns the depth of the goalPanelIndex-th panel, measured at its own start tag. For
		''' example, with A started and then B inside it, B is at 2. A GEN:MENU start is raised and
		''' lowered at once, so it reports one level less than a normal panel in the same place.
		''' </summary>
		Private Function GetPanelNestingLevel(ByVal goalPanelIndex As Integer) As Integer
			If goalPanelIndex < 0 Then
				Return -1
			End If

			Dim item As BaseItem
			Dim obj As Object
			Dim list As ArrayList = Me.LookupList
			Dim panelIndex As Integer = 0
			Dim nestingLevel As Integer = 0

			For Each obj In list
				item = CType(obj, BaseItem)
				If item.IsAPanel AndAlso Not item.IsGroupAHiddenSpecialOne Then
					If item.IsStartTag Then
						nestingLevel += 1
						panelIndex += 1
					End If
					If Not item.IsStartTag OrElse item.TagName = "GEN:MENU" Then
						nestingLevel -= 1
					End If
				End If
				If panelIndex = goalPanelIndex Then
					Return nestingLevel
				End If
			Next

			Return -1
		End Function

		''' <summary>
		''' Finds the last panel started at one level shallower before the child's start tag. For
		''' example, with A(1, level 1), B(2, level 2), B end, C(3, level 2), the parent of C is 1.
		''' Top-level panels return -1, because a start tag never leaves the depth at 0.
		''' </summary>
		Private Function GetParentPanelIndex(ByVal childPanelIndex As Integer) As Integer
			If childPanelIndex < 0 Then
				Return -1
			End If

			Dim item As BaseItem
			Dim obj As Object
			Dim list As ArrayList
			Dim parentNestingLevel, parentPanelIndex As Integer
			Dim panelIndex As Integer = 0
			Dim nestingLevel As Integer = 0

			parentPanelIndex = -1
			parentNestingLevel = GetPanelNestingLevel(childPanelIndex) - 1
			list = Me.LookupList

			For Each obj In list
				item = CType(obj, BaseItem)
				If item.IsAPanel AndAlso Not item.IsGroupAHiddenSpecialOne Then
					If item.IsStartTag Then
						nestingLevel += 1
						panelIndex += 1
						If panelIndex = childPanelIndex Then
							Return parentPanelIndex
						End If
						If nestingLevel = parentNestingLevel Then
							parentPanelIndex = panelIndex
						End If
					End If
					If Not item.IsStartTag OrElse item.TagName = "GEN:MENU" Then
						nestingLevel -= 1
					End If
				End If
			Next

			Return -1
		End Function

		''' <summary>
		''' Gives the ordinal range of panels started after the parent until the parent closes,
		''' which includes deeper descendants because the range is contiguous. For example,
		''' A(1){B(2) C(3)}: goal 3 yields 2..3 and True. Top-level panels, and parents that never
		''' close, return False with both outputs at -1.
		''' </summary>
		Private Function GetPanelTagSiblingIndexRange(ByVal goalPanelIndex As Integer, ByRef panelFirstSiblingIndex As Integer, ByRef panelLastSiblingIndex As Integer) As Boolean
			If goalPanelIndex < 0 Then
				Return False
			End If

			Dim obj As Object
			Dim list As ArrayList
			Dim parentNestingLevel, parentPanelIndex As Integer
			Dim panelIndex As Integer = 0
			Dim nestingLevel As Integer = 0

			parentNestingLevel = GetPanelNestingLevel(goalPanelIndex) - 1
			parentPanelIndex = GetParentPanelIndex(goalPanelIndex)
			list = Me.LookupList
			panelFirstSiblingIndex = -1
			panelLastSiblingIndex = -1

			If parentPanelIndex >= 0 Then
				panelIndex = 0
				nestingLevel = 0
				For Each obj In list
					Dim item As BaseItem = CType(obj, BaseItem)
					If item.IsAPanel AndAlso Not item.IsGroupAHiddenSpecialOne Then
						If item.IsStartTag Then
							nestingLevel += 1
							panelIndex += 1
							If panelIndex > parentPanelIndex Then
								If panelFirstSiblingIndex < 0 Then
									panelFirstSiblingIndex = panelIndex
									panelLastSiblingIndex = panelIndex
								Else
									panelLastSiblingIndex = panelIndex
								End If
							End If
						End If
						If Not item.IsStartTag OrElse item.TagName = "GEN:MENU" Then
							nestingLevel -= 1
							' The range is complete once an end tag drops the depth below the
							' parent's level, which is the parent's own end tag.
							If panelLastSiblingIndex >= 0 AndAlso nestingLevel < parentNestingLevel Then
								Return True
							End If
						End If
					End If
				Next
			End If

			Return False
		End Function

#End Region
	End Class
End Namespace
