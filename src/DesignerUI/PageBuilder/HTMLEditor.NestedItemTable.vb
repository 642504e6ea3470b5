Imports System
Imports System.Collections

Namespace DesignerUI.PageBuilder
	Partial Public Class HTMLEditor
		Inherits HTMLUpdator

		'nested tags, underneath a table or one of the table items.
		Partial Public Class NestedHTMLItem
			Inherits HTMLItem

			'nested table items

			'this searches up the tree from this item to find the enclosing cell.
			Public Overrides Function FindNearestCell() As NestedHTMLItem
				Dim nestedItem As NestedHTMLItem = Me
				' The walk starts with this item, so a cell returns itself. Nothing comes back
				' when no TD or TH encloses it.
				While Not IsNothing(nestedItem)
					If nestedItem.TagName = "TD" OrElse _
					   nestedItem.TagName = "TH" Then
						Return nestedItem
					End If
					nestedItem = CType(nestedItem.ParentItem, NestedHTMLItem)
				End While
				Return Nothing
			End Function

			'Find the coordinates of a given row, given the ID of the row.
			'If for some reason the row is not found, like because the IDs are not unique, 
			'don't trust the rowIndex value.
			Public Overrides Function FindRowByID(ByVal itemID As String, ByRef row As BaseItem, ByRef rowIndex As Integer) As Boolean
				If IsNothing(_itemList) Then Return False	'Are there no items?

				Dim i As Integer = 0
				Dim spanIndex As Integer = 0
				Dim rowSpan As Integer = 1

				Dim ht As System.Collections.IEnumerator = _itemList.GetEnumerator()
				While ht.MoveNext()
					Dim item As BaseItem = CType(ht.Current, BaseItem)
					' The ID is tested before the tag, so any child with that ID is returned, not
					' only a TR.
					If item.ID = itemID Then
						row = item
						rowIndex = spanIndex
						Return True
					End If
					If item.TagName = "TR" Then
						Dim nestedItem As NestedHTMLItem = CType(ht.Current, NestedHTMLItem)
						Dim attr As String = nestedItem("ROWSPAN")
						rowSpan = 1
						If attr <> "" Then
							Try
								' If parsing throws, rowSpan keeps its default of 1; zero or
								' negative spans are also treated as 1.
								rowSpan = Int32.Parse(attr)
							Catch ex As Exception
								Dim message As String = ""
							End Try
							If rowSpan <= 0 Then
								rowSpan = 1
							End If
						End If
						' Only TR items move the index, by their ROWSPAN. For spans 2 and 1 before
						' the match, rowIndex is 3.
						spanIndex = spanIndex + rowSpan
					End If
					i = i + 1
				End While

				row = Nothing
				rowIndex = 0
				Return False
			End Function

			'this searches the direct children of this item for a row
			Public Overrides Function FindRowByIndex(ByVal rowIndex As Integer, ByRef row As BaseItem, Optional ByVal ignoreSpan As Boolean = False) As Boolean
				If IsNothing(_itemList) Then Return False	'Are there no items?
				If rowIndex < 0 Then Return False

				Dim rowCount As Integer = 0
				Dim ht As System.Collections.IEnumerator = _itemList.GetEnumerator()
				While ht.MoveNext()
					Dim item As BaseItem = CType(ht.Current, BaseItem)
					If item.TagName = "TR" Then
						row = item
						Dim nestedItem As NestedHTMLItem = CType(ht.Current, NestedHTMLItem)
						Dim rowSpan As Integer = 1
						Dim attr As String = nestedItem("ROWSPAN")
						If attr <> "" Then
							Try
								rowSpan = Int32.Parse(attr)
							Catch ex As Exception
								Dim message As String = ""
							End Try
							If rowSpan <= 0 Then
								rowSpan = 1
							End If
						End If
						rowCount = rowCount + rowSpan
						' rowCount is the running total of ROWSPAN. For spans 1, 3 and 1, index 0
						' gives the first row, 1 to 3 the second and 4 the third.
						If rowCount > rowIndex Then
							row = item
							Return True
						End If
						' This test only runs once rowCount is at most rowIndex, so rowCount - 1
						' >= rowIndex cannot hold here and the row is always chosen by the check
						' above.
						If Not ignoreSpan AndAlso rowSpan > 1 AndAlso rowCount - 1 >= rowIndex Then
							row = item
							Return True
						End If
					End If
				End While

				row = Nothing
				Return False
			End Function

			Public Overrides Function GetNumberOfRows() As Integer
				' An item with no child list returns 0 here before any delegation to its parent.
				If IsNothing(_itemList) Then Return 0		'Are there no items?

				If TagName <> "TABLE" Then
					If Not IsNothing(ParentItem) Then
						Return ParentItem.GetNumberOfRows()
					Else
						Return MyBase.GetNumberOfRows()
					End If
				End If

				' ROWSPAN is not counted here, unlike FindRowByIndex, so this can be less than the
				' highest valid row index plus one.
				Dim count As Integer = 0
				Dim ht As System.Collections.IEnumerator = _itemList.GetEnumerator()
				While ht.MoveNext()
					Dim item As BaseItem = CType(ht.Current, BaseItem)
					If item.TagName = "TR" Then
						count = count + 1
					End If
				End While
				Return count
			End Function

			Public Overrides Function GetNumberOfColumns() As Integer
				If IsNothing(_itemList) Then Return 0		'Are there no items?

				Dim colCount As Integer = 0
				Dim tempColCount As Integer = 0

				If TagName = "TABLE" Then
					Dim ht As System.Collections.IEnumerator = _itemList.GetEnumerator()
					While ht.MoveNext()
						Dim item As BaseItem = CType(ht.Current, BaseItem)
						If item.TagName = "TR" Then
							tempColCount = item.GetNumberOfColumns()
							' A table's width is its widest row, measured with COLSPAN. For rows
							' of 3 and 4 columns it is 4.
							If tempColCount > colCount Then colCount = tempColCount
						End If
					End While
				ElseIf TagName = "TR" Then
					Dim ht As System.Collections.IEnumerator = _itemList.GetEnumerator()
					While ht.MoveNext()
						Dim item As BaseItem = CType(ht.Current, BaseItem)
						If item.TagName = "TD" OrElse _
						 item.TagName = "TH" Then
							Dim nestedItem As NestedHTMLItem = CType(ht.Current, NestedHTMLItem)
							Dim colSpan As Integer = 1
							Dim attr As String = nestedItem("COLSPAN")
							If attr <> "" Then
								Try
									colSpan = Int32.Parse(attr)
								Catch ex As Exception
									Dim message As String = ""
								End Try
								If colSpan <= 0 Then
									colSpan = 1
								End If
							End If
							colCount = colCount + colSpan
						End If
					End While
				Else
					colCount = MyBase.GetNumberOfColumns()
				End If

				Return colCount
			End Function

			'Gets the minimum number of columns in any row in this table.  If a 
			'row is encountered with a Col Span, that is not taken into account.  In other words, 
			'if there are 4 columns in one row in the table, and 3 columns in the other rows in
			'the table, 3 is returned.  There is one special case, where this row has no columns
			'at all.
			Public Overrides Function GetMinimumNumberOfColumns() As Integer
				If IsNothing(_itemList) Then Return 0		'Are there no items?

				Dim colCount As Integer = Integer.MaxValue
				Dim tempColCount As Integer = 0

				If TagName = "TABLE" Then
					Dim ht As System.Collections.IEnumerator = _itemList.GetEnumerator()
					While ht.MoveNext()
						Dim item As BaseItem = CType(ht.Current, BaseItem)
						If item.TagName = "TR" Then
							' Each row's count here includes COLSPAN, since it comes from
							' GetNumberOfColumns.
							tempColCount = item.GetNumberOfColumns()
							If (tempColCount < colCount) Then colCount = tempColCount
						End If
					End While
				ElseIf TagName = "TR" Then
					colCount = 0
					Dim ht As System.Collections.IEnumerator = _itemList.GetEnumerator()
					While ht.MoveNext()
						Dim item As BaseItem = CType(ht.Current, BaseItem)
						If item.TagName = "TD" OrElse _
						 item.TagName = "TH" Then
							Dim nestedItem As NestedHTMLItem = CType(ht.Current, NestedHTMLItem)
							Dim colSpan As Integer = 1
							Dim attr As String = nestedItem("COLSPAN")
							If attr <> "" Then
								Try
									colSpan = Int32.Parse(attr)
								Catch ex As Exception
									Dim message As String = ""
								End Try
								If colSpan <= 0 Then
									colSpan = 1
								End If
							End If
							colCount = colCount + colSpan
						End If
					End While
				Else
					' Items other than TABLE or TR return the base column count, not a minimum.
					colCount = MyBase.GetNumberOfColumns()
				End If

				' A table with no TR children leaves colCount at MaxValue, which is reported as 0.
				If colCount = Integer.MaxValue Then colCount = 0

				Return colCount
			End Function

			'Clone this item, including the start and end tags.
			Public Function CloneItem(ByRef destinationRow As NestedHTMLItem, ByRef modelCell As BaseItem) As BaseItem
				Dim cell As BaseItem = Nothing
				If modelCell.IsNested Then
					Dim model As NestedHTMLItem = CType(modelCell, NestedHTMLItem)
					Dim tagHtml As String = model.StartTagHTML
					Dim temp As NestedHTMLItem = New NestedHTMLItem(Editor, destinationRow, IDPrefix & Editor.NewID().ToString(), _
					                                                model.TagName, model.IsStartTag, tagHtml)
					cell = temp
					If modelCell.TagName = "TD" OrElse _
					   modelCell.TagName = "TH" Then
						'each cell should have one, non-repeated text item so it is
						'always selectable.
						Dim cloneCell As NestedHTMLItem = CType(cell, NestedHTMLItem)
						' New cells get a new ID, as every clone does, so it never repeats the
						' model's ID.
						Dim t As New TextItem(Editor, cloneCell, IDPrefix & Editor.NewID().ToString(), SpecialNBSP)
					End If
				ElseIf modelCell.IsHTML Then
					' HTML items whose tag starts with "GEN:" are not cloned and Nothing is
					' returned; unknown item kinds also give Nothing.
					If Not modelCell.TagName.StartsWith("GEN:") Then
						Dim model As HTMLItem = CType(modelCell, HTMLItem)
						cell = New HTMLItem(Editor, destinationRow, IDPrefix & Editor.NewID().ToString(), _
							                            model.TagName, model.IsStartTag, model.TagHTML)
					End If
				ElseIf modelCell.IsText Then
					Dim model As TextItem = CType(modelCell, TextItem)
					cell = New TextItem(Editor, destinationRow, IDPrefix & Editor.NewID().ToString(), model.Text)
				ElseIf modelCell.IsMarker Then
					Dim model As MarkerItem = CType(modelCell, MarkerItem)
					cell = New MarkerItem(Editor, destinationRow, IDPrefix & Editor.NewID().ToString(), model.Type)
				End If

				Return cell
			End Function

			Public Function InsertRow(ByVal itemIndex As Integer, Optional ByVal insertBelow As Boolean = False, Optional ByVal preserveSelection As Boolean = False) As NestedHTMLItem
				If Not TagName = "TABLE" Then Return Nothing
				' itemIndex is a raw position in the child list, not a span-adjusted row index. A
				' negative value reaches ArrayList.Item, which throws.
				If itemIndex >= _itemList.Count Then Return Nothing

				Dim model As NestedHTMLItem = CType(_itemList.Item(itemIndex), NestedHTMLItem)
				If IsNothing(model) Then Return Nothing

				Dim newRow As NestedHTMLItem = New NestedHTMLItem(Editor, Me, IDPrefix & Editor.NewID().ToString, "TR", True, model.StartTagHTML)

				Dim ht As System.Collections.IEnumerator = model.ItemList.GetEnumerator()
				While ht.MoveNext()
					Dim modelCell As BaseItem = CType(ht.Current, BaseItem)
					Dim newCell As BaseItem = CloneItem(newRow, modelCell)
					If Not (IsNothing(newCell)) Then
						If newCell.IsNested Then
							If Not preserveSelection Then
								newCell.Selected = True
							End If
							If (IsNothing(Editor.MostRecentlySelectedItem)) Then
								Editor.MostRecentlySelectedItem = newCell
							End If
							Dim nestedCell As NestedHTMLItem = CType(newCell, NestedHTMLItem)
							' Dropping ROWSPAN keeps the new row from reaching into the rows below
							' it.
							nestedCell.RemoveAttribute("ROWSPAN")
						End If
					End If
				End While

				If insertBelow Then
					Dim newIndex As Integer = itemIndex + 1
					' When the model is the last item, newIndex is pulled back to Count - 1, which
					' places the new row in front of the model rather than after it.
					If newIndex >= _itemList.Count Then
						newIndex = newIndex - 1
					End If
					InsertItem(newIndex, newRow)
				Else
					InsertItem(itemIndex, newRow)
				End If
				IsDirty = True

				Return newRow
			End Function

			Public Function InsertColumn(ByVal columnIndex As Integer, Optional ByVal insertToRight As Boolean = False, Optional ByVal preserveSelection As Boolean = False) As Boolean
				If Not TagName = "TABLE" Then Return False

				'get the current col count
				Dim colCount As Integer = GetNumberOfColumns()
				Dim origColCount As Integer = GetNumberOfColumns()

				' for each row in this table, create a new cell and put into the given column,
				' which means pushing all cells at or after this column to the right.

				'loop through all rows in the table.  For each one, 
				Dim rowNumber As Integer = 0
				Dim menuRow As NestedHTMLItem = Nothing
				Dim lastRow As NestedHTMLItem = Nothing
				' rowNumber steps by one over span-adjusted indexes, so a row with ROWSPAN 3 is
				' returned for three consecutive values of rowNumber.
				While FindRowByIndex(rowNumber, menuRow)
					'get the model
					Dim modelCell As NestedHTMLItem = Nothing
					Dim newCell As NestedHTMLItem = Nothing

					' A row with no cell at columnIndex gets no new cell, so rows shorter than
					' columnIndex keep their width.
					If Not (menuRow Is lastRow) AndAlso menuRow.FindColumnByIndex(columnIndex, modelCell) Then
						' The insert position is the model's position in the row's child list,
						' which can differ from columnIndex when earlier cells span columns.
						Dim newColIndex As Integer = modelCell.ItemIndex()
						If insertToRight Then newColIndex = newColIndex + 1
						newCell = CType(CloneItem(menuRow, modelCell), NestedHTMLItem)
						If Not IsNothing(newCell) Then
							If newCell.IsNested Then
								If Not preserveSelection Then
									newCell.Selected = True
								End If
								If (IsNothing(Editor.MostRecentlySelectedItem)) Then
									Editor.MostRecentlySelectedItem = newCell
								End If
								'get rid of the col span attribute for the new cell
								newCell.RemoveAttribute("COLSPAN")
							End If
						End If

						If Not IsNothing(newCell) Then
							menuRow.InsertItem(newColIndex, newCell)
						End If
					End If
					lastRow = menuRow
					rowNumber = rowNumber + 1
				End While
				IsDirty = True
				Return True
			End Function

			Public Overrides Function FindColumnByID(ByVal itemID As String, ByRef cell As BaseItem, ByRef cellIndex As Integer) As Boolean
				If IsNothing(_itemList) Then Return False	'Are there no items?

				Dim i As Integer = 0
				Dim spanIndex As Integer = 0
				Dim colSpan As Integer = 1

				Dim ht As System.Collections.IEnumerator = _itemList.GetEnumerator()
				While ht.MoveNext()
					Dim item As BaseItem = CType(ht.Current, BaseItem)
					If item.ID = itemID Then
						cell = item
						cellIndex = spanIndex
						Return True
					End If
					If item.TagName = "TD" OrElse _
					   item.TagName = "TH" Then
						Dim nestedItem As NestedHTMLItem = CType(ht.Current, NestedHTMLItem)
						Dim attr As String = nestedItem("COLSPAN")
						colSpan = 1
						If attr <> "" Then
							Try
								colSpan = Int32.Parse(attr)
							Catch ex As Exception
								Dim message As String = ""
							End Try
							If colSpan <= 0 Then
								colSpan = 1
							End If
						End If
						' For COLSPAN 2 and 1 before the match, cellIndex is 3.
						spanIndex = spanIndex + colSpan
					End If
					i = i + 1
				End While

				cell = Nothing
				cellIndex = 0
				Return False
			End Function

			Public Overrides Function FindColumnByIndex(ByVal cellIndex As Integer, ByRef cell As BaseItem, Optional ByVal ignoreSpan As Boolean = False) As Boolean
				If IsNothing(_itemList) Then Return False	'Are there no items?
				If cellIndex < 0 Then Return False

				Dim cellCount As Integer = 0
				Dim ht As System.Collections.IEnumerator = _itemList.GetEnumerator()
				While ht.MoveNext()
					Dim item As BaseItem = CType(ht.Current, BaseItem)
					If item.TagName = "TD" OrElse _
					   item.TagName = "TH" Then
						Dim nestedItem As NestedHTMLItem = CType(ht.Current, NestedHTMLItem)
						Dim colSpan As Integer = 1
						Dim attr As String = nestedItem("COLSPAN")
						If attr <> "" Then
							Try
								colSpan = Int32.Parse(attr)
							Catch ex As Exception
								Dim message As String = ""
							End Try
							If colSpan <= 0 Then
								colSpan = 1
							End If
						End If
						cellCount = cellCount + colSpan
						' Same rule as rows. For COLSPAN 2 and 1, indexes 0 and 1 give the first
						' cell and 2 the second.
						If cellCount > cellIndex Then
							cell = item
							Return True
						End If
						cell = item
						If Not ignoreSpan AndAlso colSpan > 1 AndAlso cellCount - 1 >= cellIndex Then
							cell = item
							Return True
						End If
					End If
				End While

				cell = Nothing
				Return False
			End Function

			Public Overrides Function FindColumnByRowAndColumn(ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByRef cell As NestedHTMLItem) As Boolean
				cell = Nothing
				Dim menuRow As HTMLItem = Nothing
				If FindRowByIndex(rowIndex, menuRow) Then
					Return menuRow.FindColumnByIndex(columnIndex, cell)
				End If
				Return False
			End Function

			Public Overrides Function FindItem(ByVal itemID As String, ByRef item As BaseItem, ByRef index As Integer) As Boolean
				If IsNothing(_itemList) Then Return False	'Are there no items?

				Dim position As Integer = 0

				Dim ht As System.Collections.IEnumerator = _itemList.GetEnumerator()
				While ht.MoveNext()
					Dim itm As BaseItem = CType(ht.Current, BaseItem)
					If itm.ID = itemID Then
						item = itm
						index = position
						Return True
					End If
					position = position + 1
				End While

				item = Nothing
				' index is a position among direct children only; the search does not recurse.
				index = -1
				Return False
			End Function

			Public Overrides Function FindItem(ByVal itemIndex As Integer, ByRef item As BaseItem) As Boolean
				If IsNothing(_itemList) Then Return False	'Are there no items?
				If itemIndex >= 0 AndAlso itemIndex < _itemList.Count Then
					item = CType(_itemList.Item(itemIndex), BaseItem)
					Return True
				End If

				Return False
			End Function

			'add all the selected items below this node, without searching
			'below nested tables.
			Private Sub GetSelectedItems(ByRef list As ArrayList)
				' A selected TABLE or TR is added without visiting its children; a selected cell
				' is added and its children are still searched.
				If Selected Then
					list.Add(Me)
					Select Case TagName
						Case "TABLE"
							Return
						Case "TR"
							Return
					End Select
				End If

				If IsNothing(_itemList) Then Return
				Dim hti As System.Collections.IEnumerator = _itemList.GetEnumerator()
				While hti.MoveNext()
					Dim itm As BaseItem = CType(hti.Current, BaseItem)
					If itm.IsNested Then
						Dim i As NestedHTMLItem = CType(itm, NestedHTMLItem)
						i.GetSelectedItems(list)
					End If
				End While
			End Sub

			'get a list of all selected items below this node, without searching
			'below nested tables.  This call also sorts the list so the items
			'appear in the same relative order as they are in the page.
			Public Sub GetSortedSelectedItems(ByRef list As ArrayList)
				GetSelectedItems(list)
				Dim myComparer As New TableItemComparer()
				' The whole list is sorted, including any entries the caller put in before.
				list.Sort(myComparer)
			End Sub

			Public Overrides Function FindMostRecentlySelectedCell() As BaseItem
				Dim item As BaseItem = Nothing
				Dim i As Integer
				Dim child As BaseItem
				' Children are scanned last to first, so the last selected cell in child order
				' wins, and any selected descendant cell wins over this item.
				If Not IsNothing(_itemList) Then
					For i = (_itemList.Count - 1) To 0 Step -1
						child = CType(_itemList(i), BaseItem)
						item = child.FindMostRecentlySelectedCell()
						If Not IsNothing(item) Then Exit For
					Next
				End If
				If IsNothing(item) AndAlso Selected Then
					Select Case TagName
						Case "TD", "TH"
							item = Me
					End Select
				End If
				Return item
			End Function

			' Just recurses up/down the tree until it finds something selected
			Public Overrides Function FindMostRecentlySelectedTag() As BaseItem
				Dim item As BaseItem = Nothing
				Dim i As Integer
				Dim child As BaseItem
				For i = (_itemList.Count - 1) To 0 Step -1
					child = CType(_itemList(i), BaseItem)
					' Children are asked for tags, so a selected tag below wins over this item.
					item = child.FindMostRecentlySelectedTag()
					If Not IsNothing(item) Then Exit For
				Next
				If IsNothing(item) AndAlso Selected Then item = Me
				Return item
			End Function

			Public Overrides Function FindFirstSelectedTag() As BaseItem
				'are there no items?
				If IsNothing(_itemList) Then Return Nothing

				'Is this item the selected one?
				If Selected Then Return Me

				'recurse on all the children.
				Dim foundItem As BaseItem = Nothing
				Dim hti As System.Collections.IEnumerator = _itemList.GetEnumerator()
				' This is a pre-order walk that stops at the first hit, giving the earliest
				' selected tag in page order, checking this item before its children.
				While hti.MoveNext() AndAlso IsNothing(foundItem)
					Dim item As BaseItem = CType(hti.Current, BaseItem)
					foundItem = item.FindFirstSelectedTag
				End While

				Return foundItem
			End Function

			Public Overrides Function FindFirstSelectedCell() As BaseItem
				'are there no items?
				If IsNothing(_itemList) Then Return Nothing

				'Is this item the selected one?
				If Selected Then
					If TagName = "TD" OrElse _
					 TagName = "TH" Then
						Return Me
					End If
				End If

				'recurse on all the children.
				Dim foundItem As BaseItem = Nothing
				Dim hti As System.Collections.IEnumerator = _itemList.GetEnumerator()
				While hti.MoveNext() AndAlso IsNothing(foundItem)
					Dim item As BaseItem = CType(hti.Current, BaseItem)
					foundItem = item.FindFirstSelectedCell
				End While

				Return foundItem
			End Function

			Public Overrides Sub FindNearestUnselectedItem(ByVal desiredTagName As String, ByRef foundSelectedItem As Boolean, ByRef previousItem As BaseItem, ByRef nextItem As BaseItem)
				If Selected Then
					'If this item is selected ...
					If Not foundSelectedItem Then
						'We only want the first selected item, so on the first selected
						'item we find we found the desired item
						If desiredTagName <> TagName Then
							' Two names count as the same when they are equal or when both start
							' with "GEN:".
							If desiredTagName.StartsWith("GEN:") AndAlso _
							  TagName.StartsWith("GEN:") Then
								foundSelectedItem = True
							End If
						Else
							foundSelectedItem = True
						End If
					End If
				ElseIf Not IsStartTag Then
					'Only look at start tags
					Return
				Else
					'Examine unselected items with this case:
					Dim differentTagName As Boolean = False
					If desiredTagName <> TagName Then
						If Not desiredTagName.StartsWith("GEN:") OrElse _
						  Not TagName.StartsWith("GEN:") Then
							differentTagName = True
						End If
					End If

					If Not differentTagName AndAlso IsSelectable Then
						If foundSelectedItem Then
							If IsNothing(nextItem) Then
								' Only the first matching tag after the selection is kept, and the
								' loop below stops once nextItem is set.
								nextItem = Me
								Return
							End If
						Else
							' Each matching unselected tag met before the first selected one
							' overwrites previousItem, so it ends up as the closest one before the
							' selection.
							previousItem = Me
						End If
					End If
				End If

				'try all the children
				If IsNothing(_itemList) Then Return
				Dim ht As System.Collections.IEnumerator = _itemList.GetEnumerator()
				While ht.MoveNext() AndAlso IsNothing(nextItem)
					Dim item As BaseItem = CType(ht.Current, BaseItem)
					item.FindNearestUnselectedItem(desiredTagName, foundSelectedItem, previousItem, nextItem)
				End While
			End Sub

			Public Overrides Function Delete() As Boolean
				' This runs even when the item has no children and False is returned, in which
				' case MyBase.Delete is not called.
				Editor.ForceSlowRender()

				If IsNothing(_itemList) Then Return False

				'get a list of all children, because we'll be modifying the
				'list while we iterate through this.
				Dim copyList As System.Collections.ArrayList = New System.Collections.ArrayList(_itemList)
				Dim ht As System.Collections.IEnumerator = copyList.GetEnumerator()
				While ht.MoveNext()
					Dim item As BaseItem = CType(ht.Current, BaseItem)
					DeleteChild(item)
				End While

				MyBase.Delete()
				Return True
			End Function

			Public Overrides Function MoveItemLeft(Optional ByVal doIt As Boolean = True) As Boolean
				Dim thisItem As BaseItem = Me
				Dim colIndex As Integer = ColumnIndex()
				Dim leftItem As BaseItem = Nothing
				Dim leftColIndex As Integer = colIndex - 1
				If ParentItem.FindColumnByIndex(leftColIndex, leftItem) = False Then
					'we are at the left margin already, make space.
					If leftColIndex < 0 Then leftColIndex = 0
					Dim myTable As NestedHTMLItem = FindNearestTable()
					If IsNothing(myTable) Then Return False
					If Not doIt Then Return True
					If Not myTable.InsertColumn(colIndex, False, True) Then Return False
					If ParentItem.FindColumnByIndex(leftColIndex, leftItem) = False Then Return False
				End If

				' Any column needed to make room has already been inserted by this point; a
				' call with doIt False returns before any column is inserted.
				If Not doIt Then Return True
				Dim menuRow As NestedHTMLItem = CType(ParentItem, NestedHTMLItem)
				menuRow.SwapItems(leftItem.ID, thisItem.ID)
				RenumberIDs()
				IsDirty = True
				Return True
			End Function

			Public Overrides Function MoveItemRight(Optional ByVal doIt As Boolean = True) As Boolean
				Dim thisItem As BaseItem = Me
				Dim colIndex As Integer = ColumnIndex()
				Dim rightItem As BaseItem = Nothing
				Dim rightColIndex As Integer = colIndex + 1
				If Not ParentItem.FindColumnByIndex(rightColIndex, rightItem) Then
					'we are at the right margin already, make space.
					Dim myTable As NestedHTMLItem = FindNearestTable()
					If IsNothing(myTable) Then Return False
					If Not doIt Then Return True
					' The result is not checked; the search that follows decides whether the move
					' can go ahead.
					myTable.InsertColumn(colIndex, True, True)
					If Not ParentItem.FindColumnByIndex(rightColIndex, rightItem) Then Return False
				End If

				If Not doIt Then Return True
				Dim menuRow As NestedHTMLItem = CType(ParentItem, NestedHTMLItem)
				menuRow.SwapItems(rightItem.ID, thisItem.ID)
				RenumberIDs()
				IsDirty = True
				Return True
			End Function

		End Class 'NestedHTMLItem

	End Class 'HTMLEditor

End Namespace
