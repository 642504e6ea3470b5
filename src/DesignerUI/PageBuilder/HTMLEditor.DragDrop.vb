Option Strict Off
Option Explicit On 
Imports System.Web.UI
Imports GalvaVik.Designer.ComponentDefinitions
Imports BaseClasses.Utils.StringUtils
Imports System.Text.RegularExpressions

Namespace DesignerUI.PageBuilder

	Partial Public Class HTMLEditor
		Inherits HTMLUpdator

#Region "Type Declarations"


		'
		'The browser object that hosts the HTML
		'

		'
		'Was the last drag and drop operation successfully completed ?
		'
		Private _dragAndDropDone As Boolean

		'
		'Used to store all information about the HTML
		'
		Private _HTML As NestedHTMLItem

		'
		'Used to maintain a lookup table that converts from string IDs to the
		'item objects representing HTML.
		'

		'
		'The item object that was most recently clicked on by the user
		'

		'
		'Temporary storage for browser scroll position
		'

		'
		'Flag that is set when the user starts a drag and drop operation.  This flag
		'is never set until the mouse button transitions from being down to up in an
		'iFrame.  This flags is reset when the user mouses up when this flag is set.
		'

		'
		'Flag that is set when the user starts a drag and drop operation.  This flag
		'is set when the user releases the mouse button.  It is also set when the
		'user hits ESC when this flag is set.  
		'

		'
		'Flag that is set when the mouse is currently down.  Reset when the mouse
		'button transitions up.
		'
		Private _mouseDown As Boolean

		'
		'Used to indicate if am empty tag (like TD or TH) should be deleted.
		'

		'
		'Used to keep track of how many begin edits have been done.  The end
		'edit is only done when the number of end edits matche the number
		'of begin edits.  This allows for reentrancy.
		'
		Private _editsInProgress As Integer

		'
		'Used to keep track of when the drag-and-drop helptip should be shown
		'
		Private Shared _showDragAndDropHelpTip As Boolean

#End Region


#Region "Property Accessors"

		'
		'Return true if the selected item, or a control inside the selected cell, supports a font style
		'
		Public ReadOnly Property DoesSelectedItemSupportFontStyle() As Boolean
			Get
				' No selection means no font style. A cell answers for the controls inside it;
				' GEN:HEADER, GEN:FOOTER and unselectable GEN tags never count.
				Dim item As BaseItem = MostRecentlySelectedItem
				If (IsNothing(item)) Then
					Return False
				End If

				Dim child As BaseItem
				If (item.TagName = "TD" OrElse item.TagName = "TH") Then
					Dim cell As NestedHTMLItem = CType(item, NestedHTMLItem)
					' The cell's children are read from a copy, so the loop works over a fixed
					' snapshot.
					Dim children As ArrayList = New ArrayList(cell.ItemList)
					For Each child In children
						If (child.TagName.StartsWith("GEN:")) Then
							If (child.TagName <> "GEN:FOOTER" AndAlso child.TagName <> "GEN:HEADER") Then
								If (child.IsSelectable) Then
									Return True
								End If
							End If
						ElseIf (Not child(True) OrElse child.IsHTML) Then
							Return True
						End If
					Next
				ElseIf (item.TagName.StartsWith("GEN:")) Then
					If (item.TagName <> "GEN:FOOTER" AndAlso item.TagName <> "GEN:HEADER") Then
						If (item.IsSelectable) Then
							Return True
						End If
					End If
				ElseIf (Not item(True) OrElse item.IsHTML) Then
					Return True
				End If
				Return False
			End Get
		End Property ' DoesSelectedItemSupportFontStyle


#End Region


		''' <summary>
		''' On an invalid name the user is told by a message box, and callers only see False.
		''' </summary>
		Private Function CheckForValidFilename() As Boolean

			Dim ret As Boolean = BindingWizard.LayoutNameIsValid(Me.FullFilePath)
			If (Not ret) Then
				Dim msg As String = """" & Me.FullFilePath & """ is an invalid layout file; layout file names must not contain reserved words, " & _
					"nor start with a digit, nor contain spaces nor special characters."
				MessageBox.Show(msg, "Invalid Filename", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End If
			Return ret

		End Function 'CheckForValidFilename


#Region "Mouse/Start Drag Handlers"


		Public Function [MouseDown](ByVal elementID As String, Optional ByVal selected As Boolean = True, Optional ByVal preserveSelection As Boolean = False, Optional ByVal extensionSelection As Boolean = False, Optional ByVal popupMenu As Boolean = False) As Boolean

			' Every mouse down arms a possible drag; MouseUp clears _dragAndDropInProgress before
			' it moves anything.
			_mouseDown = True
			_dragAndDropInProgress = True

			_tempScrollLeft = ScrollLeft
			_tempScrollTop = ScrollTop

			' Hashtable returns Nothing for an unknown ID, and MouseUp then treats the release as
			' no drag.
			_mostRecentlyClicked = _lookupTable(elementID)
			SelectTag(elementID, selected, preserveSelection, extensionSelection, popupMenu)
			RestoreFocus()
			' Always returns True.
			Return True 'return true to show the menu

		End Function 'MouseDown

#End Region


#Region "Mouse Up/Drop handlers"

		'
		'Count the number of selected items in the lookup table
		'
		Private Function HowManyItemsSelected() As Integer

			Dim itemsDragged As Integer = 0
			Dim item As BaseItem
			Dim i As Object
			Dim myEnumerator As IDictionaryEnumerator = _lookupTable.GetEnumerator()
			While myEnumerator.MoveNext()
				i = myEnumerator.Current
				item = i.Value
				If (item.Selected) Then
					itemsDragged = itemsDragged + 1
				End If
			End While
			Return itemsDragged

		End Function ' HowManyItemsSelected

		'
		'Count the number of selected GEN items in the lookup table
		'
		Private Function HowManyGENItemsSelected() As Integer

			Dim itemsDragged As Integer = 0
			Dim item As BaseItem
			Dim i As Object
			Dim myEnumerator As IDictionaryEnumerator = _lookupTable.GetEnumerator()
			While myEnumerator.MoveNext()
				i = myEnumerator.Current
				item = i.Value
				If (item.Selected AndAlso item.TagName.StartsWith("GEN:")) Then
					itemsDragged = itemsDragged + 1
				End If
			End While
			Return itemsDragged

		End Function 'HowManyGENItemsSelected


		'
		'Return true if the tag should be written out even if there is only whitespace between
		'it and it's neighbors.
		'
		Private Function IsTagAlwaysBundled(ByVal item As BaseItem, ByVal startingItem As BaseItem, ByVal acceptNonWhitespace As Boolean)

			Dim item3, item1 As TextItem

			Select Case item.TagName
				Case "BR", "HR", "MARKER", "IMG", "A"
					Return True
				Case "TEXT"
					'
					'if the item we are starting from is a text tag or if trailing white space is accepted, 
					'   then include the item if it is a text tag and it is not all ws
					'
					'otherwise, only include the item if it is not all whitespace

					If (startingItem.IsText) Then
						If (startingItem Is item) Then
							Return True
						Else
							item3 = item
							Return item3(True)
						End If
					Else
						If (acceptNonWhitespace) Then
							Return True
						Else
							item1 = item
							If (item1(True)) Then
								Return True
							End If
						End If
					End If
				' This empty-name case must stay before Case Else, because Substring(0, 1) throws
				' on an empty string.
				Case ""
					Return True
				Case Else
					If (Not Char.IsLetter(item.TagName.Substring(0, 1))) Then
						Return True
					End If
			End Select
			Return False
		End Function 'IsTagAlwaysBundled

		''' <summary>
		''' Widens the item's range within its nearest cell to every neighbour that travels with it.
		''' Example: with cell children 0 &lt;B&gt;, 1 the item, 2 &lt;/B&gt;, the backward scan
		''' stops on &lt;B&gt; and the forward scan on &lt;/B&gt;; being a start/end pair of one
		''' tag, they are taken in, giving startIndex 0 and endIndex 2. With no cell, both indexes
		''' come back 0.
		''' </summary>
		Private Sub FindFurthestBundledTags(ByVal item As BaseItem, ByRef startIndex As Integer, ByRef endIndex As Integer)
			Dim currentIndex As Integer
			Dim foundStartContainer, foundEndContainer As Boolean
			Dim currentItem As BaseItem
			Dim currentEndIndex As Integer
			Dim endItem As BaseItem
			Dim doNotIncludeMoreWSEnd As Boolean
			Dim doNotIncludeMoreWSStart As Boolean

			'
			'get the nearest TD parent
			'
			Dim parentCell As NestedHTMLItem = item.FindNearestCell()
			If (IsNothing(parentCell)) Then
				startIndex = 0
				endIndex = 0
				Return ' we may be inside a table
			End If

			'
			'Make place holders for the items before the beginning of the new container
			'
			startIndex = item.ItemIndex
			endIndex = item.ItemIndex

			currentIndex = item.ItemIndex
			currentEndIndex = item.ItemIndex
			currentItem = item
			endItem = item
			foundStartContainer = False
			foundEndContainer = False
			doNotIncludeMoreWSEnd = True
			doNotIncludeMoreWSStart = True
			'
			'Go through the tags before the item and find out where the first consecutive
			'block starts
			'
			While (Not foundEndContainer Or Not foundStartContainer)
				'
				'if we are not at the beginning of the cell keep going
				'
				While (Not foundStartContainer AndAlso currentIndex > 0)
					currentIndex = currentIndex - 1
					parentCell.FindItem(currentIndex, currentItem)
					'have we found a break
					If (currentItem.TagName = "BR") Then
						' Once a BR has been crossed, loose TEXT on this side is only bundled when
						' IsTagAlwaysBundled's stricter test passes.
						doNotIncludeMoreWSStart = False
					End If

					If (IsTagAlwaysBundled(currentItem, item, doNotIncludeMoreWSStart)) Then
						startIndex = currentIndex
					Else
						Select Case currentItem.TagName
							Case "TEXT"
								foundStartContainer = True
							Case "TD", "TH", "TR", "TABLE"
								foundStartContainer = True
							Case Else
								If Not currentItem.IsStartTag Then
									foundStartContainer = True
								ElseIf currentItem.TagName.StartsWith("GEN:") Then
									foundStartContainer = True
								Else
									Exit While
								End If
						End Select
					End If
				End While 'foundstartcontainer

				While (Not foundEndContainer AndAlso currentEndIndex < (parentCell.ItemList.Count - 1))
					currentEndIndex = currentEndIndex + 1
					parentCell.FindItem(currentEndIndex, endItem)
					If (endItem.TagName = "BR") Then
						doNotIncludeMoreWSEnd = False
					End If
					If (IsTagAlwaysBundled(endItem, item, doNotIncludeMoreWSEnd)) Then
						endIndex = currentEndIndex
					Else
						Select Case endItem.TagName
							Case "TEXT"
								foundEndContainer = True
							Case "TD", "TH", "TR", "TABLE"
								foundEndContainer = True
							Case Else
								If endItem.IsStartTag Then
									foundEndContainer = True
								ElseIf (endItem.TagName.StartsWith("GEN:")) Then
									foundEndContainer = True
								Else
									Exit While
								End If
						End Select
					End If
				End While 'foundendcontainer

				' The scans stop on a start tag before the item and an end tag after it. The range
				' only widens to include them when they form a matching pair of the same tag name;
				' otherwise the range found so far is final.
				If (currentItem.TagName <> endItem.TagName OrElse Not currentItem.IsStartTag OrElse endItem.IsStartTag) Then
					Return
				End If

				startIndex = currentIndex
				endIndex = currentEndIndex
				' Reaching the first child or GetNumberOfChildren - 1 marks that side as done, so
				' the outer loop cannot restart a scan from a cell edge.
				If (currentIndex = 0) Then
					foundStartContainer = True
				End If
				If (currentEndIndex = parentCell.GetNumberOfChildren - 1) Then
					foundEndContainer = True
				End If
			End While

			If (startIndex > endIndex) Then
				startIndex = endIndex
			End If

		End Sub 'FindFurthestBundledTags

		'
		' Get the index of the only item to be moved.
		'
		Private Function FindFurthestBundledStartTag(ByVal item As BaseItem) As Integer
			Dim index As Integer = 0
			Dim throwAwayIndex As Integer = 0

			FindFurthestBundledTags(item, index, throwAwayIndex)
			Return index
		End Function


		' Get the index of the only item to be moved.
		'
		Private Function FindFurthestBundledEndTag(ByVal item As BaseItem) As Integer
			Dim index As Integer = 0
			Dim throwAwayIndex As Integer = 0

			FindFurthestBundledTags(item, throwAwayIndex, index)
			Return index
		End Function

		'
		'Move the item specified before the item specified.
		' Try to put the text after html wheras always put the text under it.
		'
		Private Sub MoveItem(ByVal targetCell As NestedHTMLItem, ByVal newItemIndex As Integer, ByVal item As BaseItem)
			Dim newItem As MarkerItem
			Dim itemsToBeMoved As ArrayList
			'
			'get the nearest TD parent
			'
			Dim currentItem As BaseItem
			Dim parentCell As NestedHTMLItem = item.FindNearestCell()
			If (IsNothing(parentCell)) Then
				'do a simple move
				targetCell.InsertItem(newItemIndex, item)
				Return

			End If

			'
			'don't do a move if we are items is already there
			'
			If (item.ParentItem Is targetCell) Then
				If (newItemIndex = item.ItemIndex) Then
					Return
				End If
				If (newItemIndex = item.ItemIndex + 1) Then
					Return
				End If
			End If
			'
			'Make a place holder for the items before the beginning of the new container
			'
			newItem = New MarkerItem(Me, targetCell, "ISD" & NewID().ToString(), MarkerItem.MarkerType.Bookmark)
			targetCell.InsertItem(newItemIndex, newItem)
			itemsToBeMoved = New ArrayList(100)
			currentItem = Nothing
			Dim startIndex As Integer = Nothing
			Dim endIndex As Integer = Nothing
			FindFurthestBundledTags(item, startIndex, endIndex)
			'
			'Get the items to be moved.
			'
			Dim numberOfTagsToBeMoves As Integer = endIndex - startIndex + 1
			Dim count As Integer
			For count = 1 To numberOfTagsToBeMoves
				' Collection stops at the first index FindItem cannot resolve, so fewer items than
				' the range may move.
				If Not (parentCell.FindItem(startIndex + count - 1, currentItem)) Then
					Exit For
				End If
				itemsToBeMoved.Add(currentItem)
			Next
			'
			'remove the  items
			'
			For Each currentItem In itemsToBeMoved
				parentCell.RemoveItem(currentItem)
			Next
			'
			'insert the the  items before the item
			'
			count = newItem.ItemIndex
			For Each currentItem In itemsToBeMoved
				targetCell.InsertItem(count, currentItem)
				count = count + 1
			Next
			'
			'delete the placeholder
			'
			newItem.Delete()
		End Sub ' MoveItem


		'
		' Check to see of the possible ancestor is in fact an ancestor
		' of the child.
		'
		Private Function IsItemADescendent(ByVal possibleAncestor As BaseItem, ByVal item As BaseItem)
			' The ancestor test is strict: an item is not its own descendant, and Nothing on
			' either side gives False.
			If (IsNothing(possibleAncestor) Or IsNothing(item)) Then
				Return False
			End If

			While Not (IsNothing(item.ParentItem))
				If item.ParentItem Is possibleAncestor Then
					Return True
				End If
				item = item.ParentItem
			End While

			Return False

		End Function 'IsItemADescendent

		Public Function [MouseUp](ByVal elementID As String, Optional ByVal selected As Boolean = True, Optional ByVal preserveSelection As Boolean = False, Optional ByVal extensionSelection As Boolean = False, Optional ByVal popupMenu As Boolean = False, _
			Optional ByVal dropDirection As DragDirection = DragDirection.Below) As Boolean

			' this is for the right click context menu on an element
			_mouseDown = False
			' A right click only shows the context menu and leaves the drag state untouched.
			If (popupMenu) Then
				If Not (IsNothing(_browser)) Then
					_browser.ShowContextMenu()
				End If
				Return False
			End If

			'
			'If an abort is being done or mousedown hasn't been started on this page
			'or the target and originator aren't the same
			'
			If _dragAndDropBeingAborted = True Then
				_mostRecentlyClicked = Nothing
				_dragAndDropDone = True
				_dragAndDropInProgress = False
				_dragAndDropBeingAborted = False
				Render(True)
				Return True
			End If

			' Releasing on the element first pressed is a click, not a drop, so nothing moves.
			If (IsNothing(_mostRecentlyClicked) OrElse _mostRecentlyClicked.ID = elementID) Then
				_mostRecentlyClicked = Nothing
				_dragAndDropDone = True
				_dragAndDropInProgress = False
				_dragAndDropBeingAborted = False
				Return False
			End If

			Dim targetItem As BaseItem = _lookupTable(elementID)
			Dim alreadyUpdatedTDTH As ArrayList
			alreadyUpdatedTDTH = New ArrayList()
			' Whether or not html itself has been modified such that it no longer matches the inline editor
			If Not _dragAndDropInProgress Then
				_mostRecentlyClicked = Nothing
				Return False
			End If
			Dim htmlHasBeenModified As Boolean = False

			' BeginEdit is paired with EndEdit(True) in Finally, which also runs on the returns
			' inside this block.
			Try
				'
				'begin the edit
				'
				BeginEdit()
				'
				'don't try this again until the user clicks in the browser
				'
				_dragAndDropInProgress = False

				_dragAndDropDone = True
				_autoDelete = DeleteEmptyStatus.DoNotDelete
				ClearStatusBar()
				Dim item As BaseItem = Nothing
				Dim looklist As ArrayList = LookupList()
				Dim currentItem As Object = Nothing
				Dim newItem As BaseItem = Nothing
				Dim i As Integer
				Dim itemsMoved As New ArrayList(100)

				' The lookup list is walked from the end. Each selected item is handled on its own
				' pass, and alreadyUpdatedTDTH keeps growing across passes.
				For i = (looklist.Count - 1) To 0 Step -1
					currentItem = looklist(i)
					item = CType(currentItem, BaseItem)
					Dim myID As String = Nothing
					'
					'if we are dragging something and we have not dragged it onto itself or include
					'   itself as a target indirectly (we are a child of it something selected)
					'
					If Not (IsNothing(item)) Then
						If (item.Selected) Then
							If Not (IsNothing(targetItem)) Then
								If Not (item Is targetItem) Then
									' A target that is part of the selection cannot receive the
									' drop.
									If Not (targetItem.IsSelectedIndirectly()) Then
										' Items whose parent is also selected are skipped, since
										' they move with the parent.
										If (IsNothing(item.ParentItem) OrElse Not item.ParentItem.Selected) Then
											If (item.IsAPanel) Then

												Dim safeToDrop As Boolean = True

												' just in case this is a [GEN:CONTROL] being dragged in a table
												If (InvariantUCase(item.TagName).Equals(InvariantUCase("GEN:CONTROL")) AndAlso Me.IsSelectedItemInsideItemTemplate(targetItem)) Then
													safeToDrop = False
													MessageBox.Show("This control cannot be placed inside a table row (GEN:ItemTemplate tag).", _
													"Unable to Move Control", _
													MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
												End If

												If safeToDrop Then

													'panel is being dragged, find the corresponding panel index/row
													' - for both panels we only worry about the start tag
													Dim oldIndex As Integer = Me.GetPanelIndex(item)
													Dim targetIndex As Integer = Me.GetPanelIndex(targetItem)
													Dim oldParentIndex As Integer = Me.GetParentPanelIndex(oldIndex)
													Dim movedNextToPanel As Boolean = False

													If targetItem.IsAPanel Then

														'check to see if we are actually moving
														If targetIndex <> -1 AndAlso targetIndex <> oldParentIndex Then
															htmlHasBeenModified = MovePanelRelativeToPanel(oldIndex, targetIndex)
															' Once a panel-to-panel move has been tried, the
															' move into a cell is skipped whatever its result.
															movedNextToPanel = True
														End If
													End If

													If Not movedNextToPanel Then
														'get the nearest cell for the panel - always move to a cell
														Dim newCell As BaseItem = targetItem.FindNearestCell()
														If IsNothing(newCell) Then
															MessageBox.Show("This panel cannot be moved to the location specified.", _
															   "Unable to Move Panel", _
															   MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
														Else
															' IsItemADescendent returns an untyped value, so it
															' is converted here.
															If CBool(Me.IsItemADescendent(item, newCell)) Then
																MessageBox.Show("This panel cannot be moved into one of its children.", _
																   "Unable to Move Panel", _
																   MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
															Else
																htmlHasBeenModified = MovePanelToCell(oldIndex, newCell)
															End If
														End If
													End If

												End If

											Else
												'add all of the items in the nested item to the list
												If item.TagName = "TD" OrElse item.TagName = "TH" OrElse item.TagName.StartsWith("GEN:") Then

													If item.TagName = "TD" OrElse item.TagName = "TH" Then
														Dim itemTwo As NestedHTMLItem = CType(item, NestedHTMLItem)
														' The GEN items inside the dragged cell are gathered
														' now, because after the move they get their CBF
														' update in place of the cell itself.
														itemTwo.GetGenItemsInsideNestedItem(itemTwo, alreadyUpdatedTDTH)
													End If
													'the item being dragged and the target item should not be the same
													'the item being dragged or it's parents should not be the target 
													'the nearest cell of the item being dragged and the target item should not be the same
													'if you are dragging a GEN: tag with the mouse
													'   if you drag a td/th and the target row itermele has changed
													'
													'   if GEN: and the target ultimate enclosing index isn't the same as the item being moved
													'		if the target is TD then, the move is down
													'   if the target is a GENx tag then just move on the element
													If Not (IsNothing(targetItem)) Then
														If Not (item Is targetItem) Then
															Dim oldTD As NestedHTMLItem = CType(item.FindNearestCell(), NestedHTMLItem)
															Dim target As BaseItem = targetItem.FindNearestCell()
															Dim targetCell As NestedHTMLItem = CType(target, NestedHTMLItem)

															Dim whereTo As Integer = 0
															If targetItem.TagName = "GEN:TABLE" OrElse targetItem.TagName = "GEN:RECORD" Then

																' Drops on GEN:TABLE or GEN:RECORD go directly after
																' the target tag.
																whereTo = targetItem.ItemIndex + 1
															ElseIf targetItem.TagName.StartsWith("GEN:") Then
																'if the target is a GEN tag and you don't want to put it at the end
																If (dropDirection = DragDirection.Right) Then
																	' Right drops land after the target's bundled block
																	' and other drops before it, so the target's bundled
																	' neighbours are never split.
																	whereTo = FindFurthestBundledEndTag(targetItem) + 1
																Else
																	whereTo = FindFurthestBundledStartTag(targetItem)
																End If
															Else
																If targetItem.TagName = "TD" OrElse targetItem.TagName = "TH" Then

																	' Directions other than Below and Above leave
																	' whereTo at 0.
																	Select Case dropDirection
																		Case DragDirection.Below
																			whereTo = targetItem.GetNumberOfChildren()
																		Case DragDirection.Above
																			whereTo = 0
																	End Select

																Else
																	'  otherwise, we need to know which element of the current item and move it there.
																	' we now fill targetCell but it may be any element in the tree; find the containing cell!
																	targetItem = targetItem.FindNearestCell()
																	targetCell = CType(targetItem, NestedHTMLItem)
																	If Not (IsNothing(targetItem)) Then
																		whereTo = targetItem.GetNumberOfChildren - 1 'don't forget to subtract 1 for the last empty item
																	End If
																End If
															End If

															' An empty target cell gives 0 - 1 = -1, which is
															' clamped to 0.
															If whereTo < 0 Then
																whereTo = 0
															End If
															If Not (IsNothing(targetItem) OrElse IsNothing(targetCell)) Then
																'
																'Verify that the item that we are moving is not the target or a parent of the target or a parent of the target cell
																'
																Dim isDescendent As Boolean
																' Both the target and its cell are checked, so an
																' item is never moved inside itself.
																isDescendent = (Me.IsItemADescendent(item, targetItem) OrElse Me.IsItemADescendent(item, targetCell))
																If Not (isDescendent) Then
																	'
																	'We have verified that we can do the move now, but we ask if this is a move that they don't want
																	'
																	Dim endOfRecord As RecordInfo
																	endOfRecord = FindRecordFromItemID(item.ID)

																	Dim targetRecord As RecordInfo
																	targetRecord = FindRecordFromItemID(targetItem.ID)

																	' Here disallowMove = True is the value that lets
																	' the move go ahead. Inside a record, only the
																	' button tags below can leave it, and only when
																	' their P_Button-Consumers value is PAGE, compared
																	' in invariant upper case. Any other control keeps
																	' False and is refused.
																	If (IsNothing(targetRecord) AndAlso Not (item.TagName = "TD") And Not (item.TagName = "TH")) Then
																		Dim disallowMove As Boolean = False
																		'are we moving something from this record
																		Dim currentHtml As HTMLItem = CType(item, HTMLItem)
																		Dim compositorType As ComponentAttributeGroup

																		Dim controlName As String = currentHtml("NAME")
																		compositorType = PagePropertiesPageUtils.GetCompositor(Me.ComponentBinding, controlName)
																		If (IsNothing(compositorType)) Then
																			' no compositor, no need for worry
																			disallowMove = True
																		ElseIf (IsNothing(endOfRecord)) Then
																			' control is on page, no need for worry
																			disallowMove = True
																		Else
																			Select Case currentHtml.TagName
																				Case "GEN:BUTTON", "GEN:LINKBUTTON", "GEN:IMAGEBUTTON", "GEN:PUSHBUTTON"
																					'  Drag the repeater button - if the target is outside the layout or a different table
																					'  - do not move.
																					If (compositorType.IsPassthroughAttributePresent("P_Button-Consumers")) Then
																						Dim buttonConsumers As String = compositorType.GetPassthroughAttribute("P_Button-Consumers", True).ToUpper(System.Globalization.CultureInfo.InvariantCulture)
																						disallowMove = buttonConsumers = "PAGE"
																					Else
																						disallowMove = True
																					End If
																			End Select
																		End If
																		If (disallowMove) Then
																			'nope - do the move
																			MoveItem(targetCell, whereTo, item)
																			itemsMoved.Add(item)
																			htmlHasBeenModified = True
																		Else
																			MessageBox.Show("This control cannot be moved outside of its enclosing panel.", _
																				"Unable to Move Control", _
																				MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
																		End If
																	Else
																		' A control bound to a record may only be dropped
																		' within that same record.
																		If (Not (endOfRecord Is targetRecord) And Not (IsNothing(endOfRecord))) Then
																			MessageBox.Show("This control cannot be moved outside of its enclosing panel.", _
																				"Unable to Move Control", _
																				MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
																		ElseIf ((IsNothing(endOfRecord)) OrElse _
																			(endOfRecord Is targetRecord)) Then
																			'if it's a row and it is a control inside of it
																			If (item.TagName = "TD" OrElse item.TagName = "TH") Then
																				' Only move the children if the cell is not empty.
																				If (Not item.AreAllChildrenEmpty(False)) Then
																					Dim children As ArrayList = New ArrayList(oldTD.ItemList)
																					' Children are inserted in reverse at the same
																					' index, so they land in their original order.
																					' Example: a, b, c are inserted as c, then b, then
																					' a, giving a, b, c.
																					For i0 As Integer = children.Count - 1 To 0 Step -1
																						Dim child As BaseItem = CType(children.Item(i0), BaseItem)

																						'if you are dropping a control back into the htmleditor
																						targetCell.InsertItem(whereTo, child)
																						itemsMoved.Add(child)
																						If IsNothing(Me.MostRecentlySelectedItem) Then
																							Me.MostRecentlySelectedItem = child
																						End If
																					Next i0
																				End If
																			Else
																				MoveItem(targetCell, whereTo, item)
																				itemsMoved.Add(item)
																			End If
																			htmlHasBeenModified = True
																		End If
																	End If

																End If ' If descendent check
															End If ' If target item and target cell are not nothing
														End If 'if target item is not item
													End If 'if target item not nothing

												End If ' If is TD, TH or GEN tag
											End If ' Else if item is a panel.

											' Enable the selection only after moving the item.
											' - if an item was moved, select it
											If (htmlHasBeenModified) Then

												' Dragged TD/TH cells update the GEN items gathered
												' from them; any other item updates itself.
												If InvariantUCase(item.TagName).Equals(InvariantUCase("TD")) OrElse InvariantUCase(item.TagName).Equals(InvariantUCase("TH")) Then
													For Each td As HTMLItem In alreadyUpdatedTDTH
														_HTML.UpdateCbf(td)
													Next
												Else
													'has the element been modified and acted upon
													_HTML.UpdateCbf(item)
												End If
											End If

										End If ' If the parent item is not selected

									End If ' If the target is not selected indirectly
								End If	' If item is not the target
							End If	' If target item is not nothing
						End If 'If this item is selected
					End If	 'If item is not nothing

					' Moved items are selected again on every pass, because the step below clears
					' the selection of the item just handled.
					Dim myItem As BaseItem
					For Each myItem In itemsMoved
						myItem.Selected = True
					Next

					If Not (popupMenu) Then
						If (item.Selected) Then
							item.Selected = False
						End If
					End If
				Next	 'loop back for more selected items

				' Selected item is not altered. If one is moved, it
				' is selected anyway.
				If (htmlHasBeenModified) Then
					' This flag is shared, so one drag that changes the HTML hides the help tip
					' for every editor.
					_showDragAndDropHelpTip = False
				End If

				Return htmlHasBeenModified

			Catch ex As Exception
				' Errors are reported and the drag counts as having changed nothing.
				HandleException(ex)
				Return False
			Finally
				EndEdit(True)
			End Try

		End Function 'MouseUp

#End Region


#Region "Toggle Group Related"

		''' <summary>
		''' Fails when the editor cannot be changed, the file name is invalid, or no panel can be
		''' found. Any item inside a panel is mapped to that panel's start tag.
		''' </summary>
		Public Function ToggleGroup(Optional ByVal item As BaseItem = Nothing, Optional ByVal addToUndoHistory As Boolean = True) As Boolean

			' need to be able to make changes
			If (Not Me.IsSelectable) Then
				Return False
			End If

			' Check to see if the name of the page is valid
			If Not CheckForValidFilename() Then
				Return False
			End If

			If (IsNothing(item)) Then
				item = MostRecentlySelectedItem
			End If
			If (IsNothing(item)) Then
				Return False
			End If

			'
			' We only want the start and the end of the panel to be 
			' collapsed/expanded. Get the index of the first panel (from top) of the table
			' that encloses the table which contains this item.
			'
			Dim index As Integer = Me.GetPanelIndex(item)
			Dim tagID As String = ""
			Dim endID As String = ""
			If (index >= 0) Then
				If Me.GetPanelTagIDRange(index, tagID, endID) Then
					item = _lookupTable(tagID)
				End If
			End If


			If Not (item.IsAPanel) Then
				Return False
			End If

			Dim success As Boolean = False

			Try
				If addToUndoHistory Then
					BeginEdit()
				End If
				Dim looklist As ArrayList = Me.LookupList

				Dim startItem As BaseItem = _lookupTable.Item(tagID)
				Dim endItem As BaseItem = _lookupTable.Item(endID)

				'
				' Get rows of the start and end tag
				'
				Dim newStarting As Integer = looklist.IndexOf(startItem)
				Dim newEnding As Integer = looklist.IndexOf(endItem)

				' Everything after the start tag up to and including the end tag gets its hidden
				' count raised on collapse and lowered on expand, so the two calls must stay
				' paired for each range.
				startItem.IsTagCollapsed = Not startItem.IsTagCollapsed

				Dim rangeItem As BaseItem
				Dim i As Integer
				For i = newStarting + 1 To newEnding
					rangeItem = looklist.Item(i)
					If startItem.IsTagCollapsed Then
						rangeItem.IncrementHiddenCount()
					Else
						rangeItem.DecrementHiddenCount()
					End If
				Next i

				RestoreFocus()

				If startItem Is Nothing Then
					success = False
				Else
					success = True

					Me.ForceSlowRender() ' so that toggle works on animated panels
					Me.MarkEntirePageDirty()
					' Toggle state
					If Me._editsInProgress = 1 Then
						Render(True)
					End If

				End If

				Return success

			Catch ex As Exception
				HandleException(ex)
				Return False
			Finally
				If addToUndoHistory Then
					EndEdit(False)
				End If
			End Try

		End Function	' ToggleGroup

		Public Sub CollapseAllPanels()
			Dim i As Object
			Try
				' All toggles run inside one edit, so the page renders once in the closing
				' EndEdit(True).
				Me.BeginEdit()
				Dim item As BaseItem
				Dim currentPageInfo As PageInfo = Me.GetPageInfo
				Dim myEnumerator As IDictionaryEnumerator = _lookupTable.GetEnumerator
				While myEnumerator.MoveNext
					i = myEnumerator.Current
					item = i.Value
					If (item.IsStartTag() AndAlso Not item.IsTagCollapsed AndAlso item.IsAPanel) Then
						Me.ToggleGroup(item)
					End If
				End While
			Finally
				EndEdit(True)
			End Try

		End Sub

		Public Sub ExpandAllPanels()
			Dim i As Object
			Try
				' All toggles run inside one edit, so the page renders once in the closing
				' EndEdit(True).
				Me.BeginEdit()
				Dim item As BaseItem
				Dim currentPageInfo As PageInfo = Me.GetPageInfo
				Dim myEnumerator As IDictionaryEnumerator = _lookupTable.GetEnumerator
				While myEnumerator.MoveNext
					i = myEnumerator.Current
					item = i.Value
					If (item.IsStartTag() AndAlso item.IsTagCollapsed AndAlso item.IsAPanel) Then
						Me.ToggleGroup(item)
					End If
				End While
			Finally
				EndEdit(True)
			End Try
		End Sub


#End Region


	End Class


End Namespace
