Imports System
Imports System.Data
Imports System.Collections
Imports System.Text
Imports Microsoft.VisualBasic
Imports GalvaVik.Designer


Namespace DesignerUI.PageBuilder
Partial Public Class HTMLEditor
    Inherits HTMLUpdator

#Region "Fields Transformation"

#Region "Fields - Reordering"

	''' <summary>
	''' Applies the new field order to the layout in three passes. It returns with Success = False
	''' when the record has no primary table. Errors are caught here and reported through
	''' errorInfo.Success.
	''' </summary>
	Private Sub ReorderFieldValuesFinishProcessing(ByVal [record] As RecordInfo, ByVal cbfEdit As CBFEditor, ByVal errorInfo As ErrorInformation)
		Try
			errorInfo.Action = "searching for field values HTML table"

			'Find the master html table
			Dim parentTable As NestedHTMLItem = DeterminePrimaryHTMLTableForRecord([record])
			Dim bool As Boolean

			bool = False

			If IsNothing(parentTable) Then
				errorInfo.Success = False
				Return
			End If


            Dim processedTableIndexLookup As New Hashtable(100)
            Dim processedTables As New ArrayList(100)
            Dim firstTableCellInSegment As New ArrayList(100)
            ' cache the outer cell
            Dim outerCellInSegment As New ArrayList(100)

			Dim currentTableCell As BaseItem = Nothing
            Dim needReorder As Boolean = False

            ' Note that the innerCell and outerCell are different
            '   innerCell is a item within a cell
            '    for example <td> <p gen:field.../> </td>
            '    outer cell is <td>

            ' algo for reordering:
            '  2 loops are needed
            '   - First loop to fill firstTableCellInSegment and outerCellInSegment.
            '     Besides, if at least an insert operation is detected then return from the loop.
            '     firstTableCellInSegment will hold the first cell (in real cell) of a segment
            '     So we can use this info when for example, a field value to be moved or deleted is located
            '     outerCellInSegment hold the outer cell of firstTableCellInSegment.
            '       This is to workaround the case when entries u in insert segment are added to an existing cell 
            '       then the actual first cell in the segment should be the outer table cell, not the
            '       cell possibly containing a move and delete segment
            '   - Second loop to refill firstTableCellInSegment.
            '     In the second loop, for each entry deleted by the user, a table cell is inserted right after the firstTableCellInSegment
            '       so the deleted entry will be the firstItemValueCell in the current segment.
            '       
            '   - Using processedTableIndexLookup to improve performance. So we only need 1 loop for phase 3

            '*****************************************************'
			' PHASE 1:
			' Find all the create operations that will generate
			' outer tables.  We do this so that we can add delete
			' forms to the existing table, before generating new
			' tables.
			'*****************************************************'

            ' forEach field info do
            Dim j As Integer = 0
            ' The 1000000 bound only caps the loop. The list really ends at the first Nothing
            ' returned by GetFieldValue.
            Do While j < 1000000
                Dim fieldValueInfo As FieldValueInfo = [record].GetFieldValue(j)

                ' No more fieldValueInfo available
                If IsNothing(fieldValueInfo) Then
                    Exit Do
                End If

                'Do the work
                errorInfo.Action = "phase 1 of reordering field value"
                errorInfo.TableName = fieldValueInfo.TableAlias
                errorInfo.FieldName = fieldValueInfo.FieldName

                Dim fieldValueActionType As BaseInfo.ActionType = fieldValueInfo.GetActionType()
                Select Case fieldValueActionType
                    Case BaseInfo.ActionType.Create
                        ' Only Create and Move make a reorder necessary. If the list holds only
                        ' deletes or unchanged values, the method returns after this pass.
                        needReorder = True

                    Case BaseInfo.ActionType.Move
                        needReorder = True

                        If Not IsNothing(fieldValueInfo.Item) Then
                            ' This records the cells that hold a moved tag. Phase 3 reorders tags
                            ' inside their own cell only when the cell is in this list.
                            Dim outerCell As BaseItem = fieldValueInfo.Item.FindNearestCell()
                            If Not IsNothing(outerCell) Then
                                outerCellInSegment.Add(outerCell)
                            End If
                        End If
                End Select

                j += 1
            Loop

            ' With no Create or Move, the layout already has the right order, so phases 2 and 3
            ' are skipped.
            If Not needReorder Then
                Return
            End If

			'*****************************************************'
			' Phase 2
			'*****************************************************'
            Dim firstTableCellInSegmentIndex As Integer
            Dim firstCellInLastSegment As BaseItem

            ' forEach field info do
            Dim i As Integer = 0
            Do While i < 1000000
                ' Phase 2 walks the values by index, in their current layout order. Consecutive
                ' values whose nearest cell is the same form one segment.
                Dim fieldValueInfo As FieldValueInfo = [record].GetFieldValue(i)

                ' No more fieldValueInfo available
                If IsNothing(fieldValueInfo) Then
                    Exit Do
                End If

                'Do the work
                errorInfo.Action = "phase 2 of reordering field value"
                errorInfo.TableName = fieldValueInfo.TableAlias
                errorInfo.FieldName = fieldValueInfo.FieldName

                Dim fieldValueActionType As BaseInfo.ActionType = fieldValueInfo.GetActionType()
                Select Case fieldValueActionType
                    Case BaseInfo.ActionType.None, BaseInfo.ActionType.Create, BaseInfo.ActionType.Delete, BaseInfo.ActionType.Move
                        If Not IsNothing(fieldValueInfo.Item) AndAlso Not IsNothing(fieldValueInfo.Item.FindNearestCell()) Then

                            ' Find or create a table valueCell
                            Dim firstCell As BaseItem = fieldValueInfo.Item.FindNearestCell()

                            ' firstCellInLastSegment starts as Nothing, so the first value with a
                            ' cell always opens segment 0.
                            If firstCell IsNot firstCellInLastSegment Then
                                ' Create a place in the array for the TableCell that will
                                ' be added later after the this loop.
                                firstTableCellInSegment.Add(Nothing)
                                ' processedTables keeps the segment cells in layout order, and
                                ' phase 3 hands them out in this same order. The slot added to
                                ' firstTableCellInSegment stays Nothing until phase 3 gives it a
                                ' cell. processedTableIndexLookup is keyed by Name, so when two
                                ' values share a name, the later one's segment wins.
                                processedTables.Add(firstCell)
                            End If


                            ' We will need to know which tables have been processed
                            ' later on, when we process deletes. (Rule: If move or 
                            ' delete exists in a cell, then it's the first one.
                            processedTableIndexLookup(fieldValueInfo.Name) = processedTables.Count() - 1

                            ' USe the firstCell as the lastCell the next time through.
                            firstCellInLastSegment = firstCell

                        End If
                        ' No default
                End Select

                i += 1
            Loop

            '***********************************************************'
            ' Phase 3
            ' Note: This phase is still needed. So no speed optimization
            ' like in phase for ChildTable is applicable here
            '***********************************************************'
            firstTableCellInSegmentIndex = 0

            ' forEach field info do
            i = 0
            firstCellInLastSegment = Nothing
            currentTableCell = Nothing

            Do While i < 1000000
                ' Phase 3 walks the values with GetFieldValueByOrder rather than by index. This is
                ' the order the segments must end up in.
                Dim fieldValueInfo As FieldValueInfo = [record].GetFieldValueByOrder(i)

                ' No more fieldValueInfo available
                If IsNothing(fieldValueInfo) Then
                    ' The end of the list ends the whole method, not just the loop.
                    Return
                End If

                'Do the work
                errorInfo.Action = "phase 3 of reordering field value"
                errorInfo.TableName = fieldValueInfo.TableAlias
                errorInfo.FieldName = fieldValueInfo.FieldName

                Dim fieldValueActionType As BaseInfo.ActionType = fieldValueInfo.GetActionType()
                Select Case fieldValueActionType

                    Case BaseInfo.ActionType.None, BaseInfo.ActionType.Create, BaseInfo.ActionType.Delete, BaseInfo.ActionType.Move
                        If Not IsNothing(fieldValueInfo.Item) AndAlso Not IsNothing(fieldValueInfo.Item.FindNearestCell()) Then
                            ' TableCell
                            Dim firstCell As BaseItem = fieldValueInfo.Item.FindNearestCell()

                            ' Every value that reaches this point passed the same Item check in
                            ' phase 2, so its name has an entry in the lookup.
                            Dim currentProcessedTableIndex As Integer = processedTableIndexLookup(fieldValueInfo.Name)
                            ' Retrieve the firstCell for the current segment
                            firstCellInLastSegment = DirectCast(firstTableCellInSegment(currentProcessedTableIndex), BaseItem)


                            Dim okSofar As Boolean
                            okSofar = False


                            ' There is no way a cell can not be processed at this point
                            If firstCell.TagName = "" Then
                                ' A cell with an empty tag name is treated as processable.
                                okSofar = True

                                ' Try to determine if the firstCell is in a same cell as
                                ' the very first segment
                            ElseIf IsNothing(fieldValueInfo.Item) OrElse IsNothing(fieldValueInfo.Item.RecordPanel) OrElse IsNothing(firstCell.RecordPanel) OrElse firstCell.RecordPanel Is fieldValueInfo.Item.RecordPanel Then
                                ' Not sure about this. Just assume that it's true
                                okSofar = True
                            Else
                                ' The value sits in a different record panel from its cell, so it
                                ' is left where it is.
                                okSofar = False
                            End If


                            ' If there is no problem processing or if the problem processing
                            ' is solvable then, we move the selected GEN tags to a new
                            ' cell.
                            If okSofar Then
                                ' Is this the first item in the folder
                                If IsNothing(firstCellInLastSegment) Then
                                    ' Yes, this the first time, we have seen this
                                    ' chunk name.  Place the corresponding cell
                                    ' into the array.

                                    firstTableCellInSegment(currentProcessedTableIndex) = processedTables(firstTableCellInSegmentIndex)

                                    ' This advances once per segment, so no cell is handed out
                                    ' twice.
                                    firstTableCellInSegmentIndex += 1

                                    ' Use the firstCell as the lastCell the next time through.
                                    firstCellInLastSegment = DirectCast(firstTableCellInSegment(currentProcessedTableIndex), BaseItem)


                                    ' What kind of operation: Move or Insert or Delete
                                    ' Is this the cell
                                    If firstCellInLastSegment IsNot firstCell OrElse firstCell.GENStartTagIndex(fieldValueInfo.Item) <> 0 Then
                                        ' No, this is not the cell where we should do the insertion,
                                        ' Why not? Well remember that the sort need to clump together the insertions.
                                        ' So If a Move or Insert needs to be made before, this the cell into which they will be moved.
                                        ' Is this the cell
                                        ' Yes, re-order the tags.
                                        If fieldValueActionType = BaseInfo.ActionType.Move OrElse fieldValueActionType = BaseInfo.ActionType.Create OrElse Not IsNothing(firstCell.RecordPanel) Then
                                            ' If the action requires that the tag be moved then,
                                            ' move the tag to the proper insert cell.
                                            MoveGenTagCollection(fieldValueInfo.Item, DirectCast(firstTableCellInSegment(currentProcessedTableIndex), NestedHTMLItem))

                                        End If
                                    End If
                                Else
                                    ' I suppose that if firstCellInLastSegment is not null then
                                    '    the corresponding tableCell should be not null either

                                    If firstCell Is firstCellInLastSegment Then
                                        ' we only reordering the tags that are deleted and inserted
                                        ' do not do reorder for those kept same

                                        If outerCellInSegment.IndexOf(firstCell) >= 0 Then
                                            ' Is this the cell
                                            ' Yes, re-order the tags.
                                            If fieldValueActionType = BaseInfo.ActionType.Move OrElse fieldValueActionType = BaseInfo.ActionType.Create OrElse Not IsNothing(firstCell.RecordPanel) Then

                                                ' If the action requires that the tag be moved then,
                                                ' move the tag to the proper insert cell.
                                                MoveGenTagCollection(fieldValueInfo.Item, DirectCast(firstTableCellInSegment(currentProcessedTableIndex), NestedHTMLItem))

                                            End If
                                        End If
                                    Else

                                        ' if current cell is different from the cell of the current segment 
                                        ' then always do move
                                        ' Is this the cell
                                        ' Yes, re-order the tags.
                                        If fieldValueActionType = BaseInfo.ActionType.Move OrElse fieldValueActionType = BaseInfo.ActionType.Create OrElse Not IsNothing(firstCell.RecordPanel) Then

                                            ' If the action requires that the tag be moved then,
                                            ' move the tag to the proper insert cell.
                                            MoveGenTagCollection(fieldValueInfo.Item, DirectCast(firstTableCellInSegment(currentProcessedTableIndex), NestedHTMLItem))

                                        End If
                                    End If


                                End If
                            End If
                        End If
                        ' No default
                End Select
                i += 1
            Loop

        Catch e As Exception
            ' Any failure marks the whole step failed. The caller skips the later steps that check
            ' Success.
            HandleException(e)
            errorInfo.Success = False

        End Try
    End Sub

#End Region


	''' <summary>
	''' Runs the field-value steps in a fixed order: match, orientation, capture alignment, insert,
	''' collect cells, reorder, delete, restore alignment, clear empty cells. Each step after the
	''' insertion runs only while Success is still True. The alignment restore is the exception: it
	''' always runs.
	''' </summary>
	Private Sub FieldValuesFinishProcessing(ByVal [record] As RecordInfo, ByVal cbfEdit As CBFEditor, ByVal errorInfo As ErrorInformation)
		Try
			'Find the master html table
			Dim parentTable As NestedHTMLItem = DeterminePrimaryHTMLTableForRecord([record])

			'*****************************************************'
			errorInfo.ProblematicStep = "FieldsStep"
			errorInfo.Action = "determining number of field values columns"
			'*****************************************************'

			Dim numberOfColumns As Integer

			'Determine the number of field values columns [record]
			numberOfColumns = DetermineNumberOfFieldValueColumns([record], parentTable)

			' At least one column is always used, even when none can be determined from the table.
			If numberOfColumns < 1 Then numberOfColumns = 1

            '*****************************************************'
            errorInfo.Action = "matching up field values"
            '*****************************************************'

            ' Match up the field values with the existing field label.
            ' This is used to:
            ' 1) determine if a field label is alone.
            ' 2) determine if a field value is alone and what cell it should be inserted into.
            MatchupFieldValuesWithFieldLabels([record])

            '*****************************************************'
            errorInfo.Action = "determining orientation of field values"
            '*****************************************************'

            ' Determine if the field values are laid out in multiple(column) or single(row) format.
            ' (to the left of the field label or above the field label)
            [record].FieldValueFormat = DetermineFieldValuesFieldLabelsFormat([record], Nothing)

            '*****************************************************'
            errorInfo.Action = "determining if field values are alone"
            '*****************************************************'

            ' Determine if the field values are alone in the table cell
            ' If yes, then calculate which cell they are in
            DetermineIfFieldValuesAreAlone([record])

            '*****************************************************'
            errorInfo.Action = "determining if field labels are alone"
            '*****************************************************'

            ' Determine if the field labels are alone first
            DetermineIfFieldLabelsAreAlone([record])


            '*****************************************************'
            ' Save a list for the cell that has a text alignment property.
            ' The cause of this problem is because PageBuiding puts tag
            ' like this: 
            '   <td align="center">
            '       <p GEN:FIELD .../>
            '   </td>
            ' the align property will make the p tag in the center as well
            ' So after the insert, we will have a list of FieldValue tags that
            '   inside cells with align property AND
            '   the corresponds aligns of these cells
            '*****************************************************'

            Dim list As New Hashtable

			' Alignment is read before any tag moves, because after insertion or reordering a tag
			' may sit in a different cell. An aligned cell would otherwise carry its alignment
			' over to the tags moved into it.
			Dim i As Integer = 0

			Do While i < 1000000
				Dim fieldValueInfo As FieldValueInfo = [record].GetFieldValue(i)

                ' No more fieldValueInfo available
                If IsNothing(fieldValueInfo) Then
                    Exit Do
                End If

                'Do the work
                errorInfo.Action = "retrieving field value text alignment"
                errorInfo.TableName = fieldValueInfo.TableAlias
                errorInfo.FieldName = fieldValueInfo.FieldName

                Dim fieldValueActionType As BaseInfo.ActionType = fieldValueInfo.GetActionType()
                Select Case fieldValueActionType

                    Case BaseInfo.ActionType.None, BaseInfo.ActionType.Create, BaseInfo.ActionType.Delete, BaseInfo.ActionType.Move
                        If Not IsNothing(fieldValueInfo.Item) Then
                            ' TableCell
                            Dim firstCell As BaseItem = fieldValueInfo.Item.FindNearestCell()
                            ' The key is the tag item, not the cell, so the saved alignment
                            ' follows the tag to its new cell. Hashtable.Add throws if the same
                            ' item appears twice, and the outer Catch then fails the whole step.
                            list.Add(fieldValueInfo.Item, GetTextAlignment(firstCell))
                        End If
                        ' No default
                End Select

                i += 1
            Loop

            '*****************************************************'
            errorInfo.Action = "inserting the field value"
            '*****************************************************'

            ' finish processing for field value insertions.
            If errorInfo.Success Then
                ' dont do anything for tables that u dont have
                FieldValueInsertionFinishProcessing([record], cbfEdit, errorInfo)
            End If

            ' This list will hold all the table cell that contains field value table
            ' - At this point the table cell may have more than 1 tag: for example
            '        <td>
            '           <p gen:field ...>
            '           <p gen:field.foreach ...>
            '           <p gen:field ...>
            '               <p gen:field.foreach ...>                
            'so this list may have many items that point to the same cell, we will initialize the size with small number 50
            Dim listOfTableCells As New ArrayList(50)

			If errorInfo.Success Then
				Try
					errorInfo.Action = "getting field value table cell list"

					i = 0
					Do While i < 1000000
						Dim fieldValueInfo As FieldValueInfo = [record].GetFieldValue(i)

						If IsNothing(fieldValueInfo) Then
							Exit Do
						End If

						If Not IsNothing(fieldValueInfo.Item) AndAlso Not IsNothing(fieldValueInfo.Item.ParentItem) Then
							' The parent cells are collected before reorder and delete run. Cells
							' those steps empty are then still checked at the end. The same cell
							' can appear more than once.
							listOfTableCells.Add(fieldValueInfo.Item.ParentItem)
						End If

						i += 1
					Loop
				Catch e As Exception
					errorInfo.Success = False
				End Try
			End If

			If errorInfo.Success Then
				'*****************************************************'
				errorInfo.Action = "reordering the field value"
				'*****************************************************'

				ReorderFieldValuesFinishProcessing([record], cbfEdit, errorInfo)
			End If

			If errorInfo.Success Then

				'*****************************************************'
				errorInfo.Action = "deleting the field value"
				'*****************************************************'

                DeleteFieldValuesFinishProcessing([record], cbfEdit, errorInfo)
            End If

			' This pass does not check errorInfo.Success, so alignment is put back even after a
			' failed step.
			i = 0
			Do While i < 1000000
				Dim fieldValueInfo As FieldValueInfo = [record].GetFieldValue(i)

                ' No more fieldValueInfo available
                If IsNothing(fieldValueInfo) Then
                    Exit Do
                End If

                'Do the work
                errorInfo.Action = "restoring field value text alignment"
                errorInfo.TableName = fieldValueInfo.TableAlias
                errorInfo.FieldName = fieldValueInfo.FieldName

                Dim fieldValueActionType As BaseInfo.ActionType = fieldValueInfo.GetActionType()
                Select Case fieldValueActionType

                    ' Only unchanged and moved values get their alignment restored. Created and
                    ' deleted values keep whatever their cell now has.
                    Case BaseInfo.ActionType.None, BaseInfo.ActionType.Move

                        If Not IsNothing(fieldValueInfo.Item) Then
                            Dim firstCell As BaseItem = fieldValueInfo.Item.FindNearestCell()
                            ' restore the text alignment
                            If Not IsNothing(firstCell) Then
                                Dim alignment As TextAlignmentType = TextAlignmentType.Unknown
                                ' A tag with no saved entry gets TextAlignmentType.Unknown.
                                Dim o As Object = list.Item(fieldValueInfo.Item)
                                If Not IsNothing(o) Then
                                    alignment = o
                                End If
                                SetTextAlignment(firstCell, alignment)
                            End If

                        End If
                        ' No default
                End Select
                i += 1
            Loop

            If errorInfo.Success Then
                Try
                    errorInfo.Action = "clearing empty field value table cells"
                    ' For performance reason, we will only care about table cell
                    ' that contains all tags
                    Dim counter As Integer = 0
                    For Each firstCell As BaseItem In listOfTableCells
                        ' finally if there is a cell that's empty then we delete the cell
                        If firstCell.AreAllGENStartTagsSelected() Then
                            firstCell.Selected = True
                            counter += 1
                        End If
                    Next
                Catch e As Exception
                    errorInfo.Success = False
                End Try
            End If

		Catch e As Exception
			HandleException(e)
			errorInfo.Success = False

		End Try
	End Sub

#End Region

	''' <summary>
	''' Sets the filter label format, then inserts and deletes filters. Both steps are skipped when
	''' the record has no filters.
	''' </summary>
	Private Sub FiltersFinishProcessing(ByVal [record] As RecordInfo, ByVal cbfEdit As CBFEditor, ByVal errorInfo As ErrorInformation)
		Try
			'*****************************************************'
			errorInfo.ProblematicStep = "FiltersStep"
			errorInfo.Action = "determining filter orientation"
			'*****************************************************'

			[record].FilterFormat = DetermineFilterFieldLabelsFormat([record], Nothing)

			If errorInfo.Success AndAlso [record].GetFilterCount() > 0 Then
				'*****************************************************'
				errorInfo.Action = "inserting the filter"
				'*****************************************************'

				InsertFiltersFinishProcessing([record], cbfEdit, errorInfo)
			End If

			If errorInfo.Success AndAlso [record].GetFilterCount() > 0 Then
				'*****************************************************'
				errorInfo.Action = "deleting the filter"
				'*****************************************************'

				DeleteFiltersFinishProcessing([record], cbfEdit, errorInfo)
			End If

		Catch e As Exception
			HandleException(e)
			errorInfo.Success = False

		End Try
	End Sub

	Private Sub TotalsFinishProcessing(ByVal [record] As RecordInfo, ByVal cbfEdit As CBFEditor, ByVal errorInfo As ErrorInformation)
		Try
			'*****************************************************'
			errorInfo.ProblematicStep = "TotalsStep"
			errorInfo.Action = "updating totals"
			'*****************************************************'

			If errorInfo.Success Then
				'*****************************************************'
				errorInfo.Action = "inserting totals"
				'*****************************************************'

				[record].FilterFormat = DetermineFilterFieldLabelsFormat([record], Nothing)
				InsertTotalsFinishProcessing([record], cbfEdit, errorInfo)
			End If

			If errorInfo.Success Then
				'*****************************************************'
				errorInfo.Action = "deleting totals"
				'*****************************************************'

				DeleteTotalsFinishProcessing([record], cbfEdit, errorInfo)
			End If
		Catch e As Exception
			HandleException(e)
			errorInfo.Success = False

		End Try
	End Sub

	''' <summary>
	''' Returns Nothing when given an end tag, or when no matching end tag is found. The match is
	''' the first end tag with the same tag name that the lookup table yields after the start tag.
	''' Nested tags of the same name are not counted.
	''' </summary>
	Private Function FindCorrespondingEndTag(ByVal insertTag As HTMLItem) As HTMLItem
		If Not insertTag.IsStartTag Then
			Return Nothing
		End If

		Dim passedInsertTag As Boolean = False
		Dim item As BaseItem
		Dim node As Object
		Dim enumerator As IDictionaryEnumerator = _lookupTable.GetEnumerator()

		While enumerator.MoveNext()
			node = enumerator.Current

			item = node.Value

			If item.ID = insertTag.ID Then
				passedInsertTag = True
			Else
				If passedInsertTag Then
					If Not item.IsStartTag Then
						If item.TagName = insertTag.TagName Then
							Return item
						End If
					End If
				End If
			End If

		End While

		Return Nothing
	End Function

	' This function is actually a replacement of DeleteInsertTags()
	' Instead of delete the insert segment then add a panel somewhere else
	' we insert the panel right at the insert segment
	Private Function ReplaceInsertTagWithPanel(ByVal pnlCreator As PanelCreator, ByVal recordName As String) As Boolean
		' Puts the panel where the first GEN:INSERT tag is. The insert tag's end tag is deleted,
		' and the start tag's ID becomes the anchor where the panel HTML is written. It returns
		' False when the page has no GEN:INSERT tag, so the caller can fall back to another
		' placement.
		Dim insertTag As HTMLItem = FindFirstGENItemByTagname("GEN:INSERT")
		If IsNothing(insertTag) Then
			Return False
		End If

		Dim sb As New StringBuilder

		Dim endTag As HTMLItem = FindCorrespondingEndTag(insertTag)
		' there is no end tag - like in the case where insert is inside
		'   input tag for example - delete the start tag only
		If Not IsNothing(endTag) AndAlso endTag IsNot insertTag Then
			' An insert tag without an end tag, for example inside an input tag, leaves only the
			' start tag to replace.
			endTag.Delete()
		End If

		_HTML.AppendLayoutHTML(sb, insertTag.ID, pnlCreator.HTML)

		' The page is reloaded from the rebuilt text. The scroll flags are set afterwards.
		ReloadHTML(sb.ToString())
        _scrollIntoView = True
        _scrollIntoViewFlag = False
        ' all done

		Return True
	End Function


	' This function inserts the panel that represents childtable
	' It is called when childtable is created in either MasterDetail step
	' or ChildEdit step
	Private Function InsertChildPanel(ByVal pnlCreator As PanelCreator, ByVal recordName As String) As Boolean

		' Placement is tried in this order: a GEN:INSERT tag first, then after the insert range of
		' the record's panel, then inside the cell holding the end tag of the record panel named
		' recordName. The function returns False only when none of these succeeds.
		If ReplaceInsertTagWithPanel(pnlCreator, recordName) Then
			Return True
		End If

		Dim passed As Boolean = False
		Dim enumerator As IDictionaryEnumerator = _lookupTable.GetEnumerator()

		Dim item As BaseItem
		Dim passedRecordPanel As Boolean = False
		Dim startTag As BaseItem = Nothing
		Dim endTag As BaseItem = Nothing
		Dim recordNesting As Integer = 0
		Dim insertHTMLPanel As BaseItem = Nothing
        Dim lastRecordPanelIndex As Integer
        Dim substitutionEndID As String
        Dim insertTag As HTMLItem
        Dim insertHTMLRange As String
        Dim insertHTMLRangeEndID As String


        ' If the cursor is inside a record (by checking selectedItems that contains at least a cell)
        '   and if the selectedItems is inside a cell that already contains a panel
        '   then instead of find the record backward, we need to find the panel backward
        ' The find in the selected items may not find the record (because the record
        '   border may be deselected). So we use GetPanelIndex() function. This function
        '   returns the index of the panel (Not record) that the selectedItem belong to.
        '   Once we have the index of the beginning tag of the panel, we can retrieve the
        '   substitutionEndID of the panel 

        ' in the following part, looping the _lookupTable to find the record is replaced by
        '  finding the previous panel of the record

        lastRecordPanelIndex = GetPanelIndex(FindGENItemByName(recordName))
        ' A negative index means the record has no enclosing panel, so the fallback scan is used.
        If Not lastRecordPanelIndex >= 0 Then
            GoTo InsertToLastRecordPanel
        End If


        ' lastRecordPanelIndex has been found, now find INSERTHTML inside

        Dim currentSelectedItem As BaseItem = MostRecentlySelectedItem

        substitutionEndID = ""
        insertHTMLRangeEndID = ""
        ' The panel's insert range end ID is needed as the anchor. Without it, the fallback scan
        ' is used.
        If Not GetPanelTagIDRange(lastRecordPanelIndex, substitutionEndID, insertHTMLRangeEndID) Then
            GoTo InsertToLastRecordPanel
        End If

        Dim rootPanelEndTag As BaseItem = _lookupTable.Item(insertHTMLRangeEndID)

        If IsNothing(rootPanelEndTag) Then
            GoTo InsertToLastRecordPanel
        End If

        Dim parentTable As NestedHTMLItem = rootPanelEndTag.ParentItem

        If IsNothing(parentTable) Then
            GoTo InsertToLastRecordPanel
        End If

        ' ok, everything look fine create a new ISD
        Dim isdTag As HTMLItem = New HTMLItem(Me, Nothing, "ISD" + NewID().ToString(), "", True, "")

        Dim sb As New StringBuilder

        Dim isdTagIndex As Integer

        ' The new ISD tag goes right after the panel's insert range end tag, in the same parent.
        isdTagIndex = rootPanelEndTag.ItemIndex() + 1
        parentTable.InsertItem(isdTagIndex, isdTag)

        _HTML.AppendLayoutHTML(sb, isdTag.ID, pnlCreator.HTML)

        ReloadHTML(sb.ToString())
        _scrollIntoView = True
        _scrollIntoViewFlag = False

        passed = True
        Return passed


InsertToLastRecordPanel:

		' This scan finds the start tag of the panel whose NAME equals recordName. It then counts
		' nesting on the same tag name until the matching end tag is reached.
		While enumerator.moveNext()
			item = CType(enumerator.Value, BaseItem)


			If passedRecordPanel Then
				' look for the matching endtag
				If item.TagName = startTag.TagName Then
					If item.IsStartTag Then
						recordNesting += 1
					Else
						recordNesting -= 1
						If recordNesting = 0 Then
							endTag = item
							Dim firstCell As NestedHTMLItem
							firstCell = endTag.FindNearestCell
							If Not IsNothing(firstCell) Then

								' ok, everything look fine create a new ISD
								Dim isdTag2 As HTMLItem = New HTMLItem(Me, Nothing, "ISD" & NewID().ToString(), "", True, "")

								Dim sb2 As New StringBuilder

								Dim isdTagIndex2 As Integer

								' The ISD tag takes the end tag's own index.
								isdTagIndex2 = endTag.ItemIndex()


								firstCell.InsertItem(isdTagIndex2, isdTag2)

								_HTML.AppendLayoutHTML(sb2, isdTag2.ID, pnlCreator.HTML)

								ReloadHTML(sb2.ToString())
								' all done
								passed = True

								' Only the first matching panel receives the new panel.
								Exit While
							End If
						End If
					End If
				End If

			Else
				If item.IsStartTag AndAlso item.IsAPanel Then
					insertTag = CType(item, HTMLItem)

					' find the insert tag. ie. find the beginning tag
					' the one and only should be the one that matches with the tagName
					If insertTag("NAME") = recordName Then
						passedRecordPanel = True
						startTag = item
						recordNesting += 1
					End If
				End If

			End If
		End While

		' Returns False when no panel named recordName was found, or when its end tag has no
		' enclosing cell.
		Return passed
	End Function


	' This function inserts the panel that represents childtable
	' It is called when childtable is created in either MasterDetail step
	' or ChildEdit step
	Private Function InsertStandalonePanel(ByVal pnlCreator As PanelCreator, ByVal recordName As String)

		' If there is no GEN:INSERT tag, the panel goes into the selected cell, unless that cell
		' belongs to a panel. The fallback is the cell around the last panel end tag met in the
		' lookup table, and the page root after that. This function always returns True once it
		' gets past the GEN:INSERT attempt.
		If ReplaceInsertTagWithPanel(pnlCreator, recordName) Then
			Return True
		End If

		Dim passed As Boolean = False
		Dim enumerator As IDictionaryEnumerator = _lookupTable.GetEnumerator()

		Dim item As BaseItem
		Dim passedRecordPanel As Boolean = False
		Dim startTag As BaseItem
		Dim endTag As BaseItem
		Dim recordNesting As Integer = 0
		Dim insertHTMLPanel As NestedHTMLItem = Nothing

		' if a cell is selected then we should insert after the selected cell
		'   if there is a panel in that selected cell then we keep expand in that panel
		Dim MRSI As BaseItem = MostRecentlySelectedItem

		If Not IsNothing(MRSI) Then
            insertHTMLPanel = MRSI.FindNearestCell()

            ' if selected cell contains a record then dont insert in, put it outside (after the end tag)
            If Not IsNothing(insertHTMLPanel) Then
                Dim currentPanelIndex As Integer = GetPanelIndex(insertHTMLPanel)
                ' A selected cell that belongs to a panel is not used, so the new panel is not
                ' nested inside that record.
                If currentPanelIndex <> -1 Then
                    insertHTMLPanel = Nothing
                End If
            End If
		End If

		If IsNothing(insertHTMLPanel) Then
			' if no cell is selected, either insertHTMLPanel is not yet set
			'   or we got a cell but it's containing a record, so insert the chunk after the recordEndtag
			Dim endTag2 As BaseItem = Nothing
			While enumerator.moveNext()
				item = CType(enumerator.Value, BaseItem)

				' The loop does not stop at the first match, so the last panel end tag seen
				' decides the cell.
				If Not item.IsStartTag AndAlso item.IsAPanel Then
					endTag2 = item
					insertHTMLPanel = endTag2.FindNearestCell

				End If
			End While
		End If


		If IsNothing(insertHTMLPanel) Then
			' With no usable cell at all, the new tag is anchored at the page root.
			insertHTMLPanel = _HTML
		End If


		Dim isdTag As HTMLItem = New HTMLItem(Me, insertHTMLPanel, "ISD" & NewID().ToString(), "", True, "")
		Dim sb As New StringBuilder

		_HTML.AppendLayoutHTML(sb, isdTag.ID, pnlCreator.HTML)

		ReloadHTML(sb.ToString())

		passed = True

		Return passed
	End Function

	''' <summary>
	''' Deletes marked child tables, then creates new ones and places their panels. Markers are
	''' turned off for the whole run and put back in Finally, even when an exception occurs.
	''' </summary>
	Private Sub ChildTablesFinishProcessing(ByVal [record] As RecordInfo, ByVal cbfEdit As CBFEditor, ByRef schemaMgr As GalvaVik.Designer.SchemaManagement.SchemaManager, ByVal errorInfo As ErrorInformation)

		' Temporarily disabling Markers so child tables can be
		'	placed in the "GEN:BODY" tag.
		Dim insertingMarkersTemp As Boolean = DoNotInsertMarkers

		Try
			'*****************************************************'
			errorInfo.ProblematicStep = "MasterDetailStep"
			errorInfo.Action = "searching for master HTML table"
			'*****************************************************'

			' Should not be inserting markers when child
			' tables are being created.
			DoNotInsertMarkers = True

			'Find the master html table
			Dim parentTable As NestedHTMLItem = DeterminePrimaryHTMLTableForRecord([record])

			Dim doSelectionSwitch As Boolean

			If IsNothing(parentTable) Then
				errorInfo.Success = False
				Return
			End If

			doSelectionSwitch = True

			Dim i As Integer = 0

			Do While i < 1000000
				If errorInfo.Success = False Then
					Exit Do
				End If

				Dim childTableInfo As ChildTableInfo = [record].GetChildTable(i)

				If IsNothing(childTableInfo) Then
					' i steps back to the last valid index. Example: with child tables 0 to 2, the
					' loop stops at 3 and offset becomes 2. With no child tables, offset is -1 and
					' both loops below do nothing.
					i -= 1
					Exit Do
				End If

				i += 1
			Loop
			Dim offset As Integer = i

			' Delete all the child tables that have been marked for deletion
			'  One issue here is that if a childtable A is moved above or bellow
			'  childtable B, there will be 4 chilTableInfo: MoveStart and MoveEnd from
			'  A's info and the same for B's info. 
			'
			' what will be worst are the recursives case
			'  if a child table X has 3 children: A, B, AND C, (ie: the childTable X is not
			'  moved but its childs are moved) 
			'  then there will be 12 childTableInfo
			'
			'    tableInfo for X: 1 childTableInfo has the ActionType = None
			'    tableInfo for A: 2 childTableInfo: MoveStart AND MoveEnd
			'    tableInfo for B: 2 childTableInfo: MoveStart AND MoveEnd         so on and so forth
			'    tableInfo for C: 2 childTableInfo: MoveStart AND MoveEnd
			'
			' we will need to loop thru those 12 actions multiple times. 
			'
			' So a better way will be to collect all the tables that will be deleted (A, B, AND C) then
			'   filter those tables from the list (the table being above/bellow or being deleted) OR
			'   (the tables that are children of the deleted tables)
			' -- This is not yet applicable

			' For performance reason, we have to loop thru the all the childtableinfo
			' backward ( because the recursive childtable list are built by user action and their
			' order are reversed in the list), then for delete or creaate actions on the 
			' first found parentchildtableInfo, we will not care about the childTableInfo that follows
			' that childTableInfo so we exit
			For i = offset To 0 Step -1
				If errorInfo.Success = False Then
					Exit For
				End If

				' Deletes are walked backward and all run before any create. A panel that is
				' removed is then gone before new panels are inserted.
				Dim childTableInfo As ChildTableInfo = [record].GetChildTable(i)

				If IsNothing(childTableInfo) Then
					Exit For
				End If

				Dim childTableActionType As BaseInfo.ActionType = childTableInfo.GetActionType()
				Select Case childTableActionType
					Case BaseInfo.ActionType.Delete
						'Do the work
						errorInfo.Action = "deleting the child table"
						errorInfo.TableName = childTableInfo.TableAlias
						errorInfo.FieldName = childTableInfo.FieldName

						If Not IsNothing(childTableInfo.Item) Then
                            ' The detail panel goes whole: the table of the template it was
                            ' added on (GEN:TYPE), with its title, header and pagination.
                            Dim panelTable As HTMLItem = TryCast(childTableInfo.Item, HTMLItem)
                            Do Until IsNothing(panelTable) OrElse panelTable("GEN:TYPE") <> ""
                                panelTable = TryCast(panelTable.ParentItem, HTMLItem)
                            Loop
                            If IsNothing(panelTable) Then
                                DeletePanel(childTableInfo.Item, Nothing)
                            Else
                                Dim sb As New StringBuilder
                                _HTML.AppendLayoutHTML(sb, panelTable.ID, "")
                                ReloadHTML(sb.ToString())
                            End If
                        End If

                End Select

            Next

            For i = 0 To offset
                If errorInfo.Success = False Then
                    ' A failed step, including a failed panel build, stops the remaining creates.
                    Return
                End If

                Dim childTableInfo As ChildTableInfo = [record].GetChildTable(i)

                If IsNothing(childTableInfo) Then
                    Return
                End If

                Dim childTableActionType As BaseInfo.ActionType = childTableInfo.GetActionType()
                Select Case childTableActionType

                    Case BaseInfo.ActionType.Create
                        ' A Create entry without a table alias is ignored.
                        If childTableInfo.TableAlias <> "" Then
                            'Do the work
                            errorInfo.Action = "creating the child table"
                            errorInfo.TableName = childTableInfo.TableAlias
                            errorInfo.FieldName = childTableInfo.FieldName

                            ' The selection is cleared once, before the first child table is
                            ' created, and not for each one.
                            If doSelectionSwitch Then
                                doSelectionSwitch = False
                                DeselectAll(False)
                            End If

                            Dim currentPage As PageInfo = [record].ParentPage
                            ' The child record name is built from "Record" plus the child table
                            ' name, passed through GetTemporaryAutoGeneratedName. It is a table
                            ' panel on the theme's table template, showing its table's fields.
                            Dim childRecord As RecordInfo = currentPage.CreateRecord([record].ParentPage.GetTemporaryAutoGeneratedName("Record" + childTableInfo.Name), "Show Multiple Records", "Table_View.html", "ISD" & "0", childTableInfo.TableAlias, Nothing, True, False, Nothing, "", "", ComponentBinding)

                            childRecord.TableDefinition = schemaMgr.GetCurrentlyLinkedTableDefinition(childTableInfo.TableAlias)
                            For Each column As GalvaVik.Designer.SchemaManagement.ColumnDefinition In childRecord.TableDefinition.GetColumns()
                                childRecord.CreateFieldValue(childTableInfo.TableAlias, column.UniqueName)
                                childRecord.CreateFieldLabel(childTableInfo.TableAlias, column.UniqueName)
                            Next
                            childRecord.ParentRecord = [record]
                            ' Child record should have a default value of ""
                            childRecord.ForeignKeyName = childTableInfo.ForeignKeyName
                            childRecord.TemplateName = ""

                            [record].ParentPage.Initializing = False

                            Dim pnlCreator As PanelCreator
                            pnlCreator = New PanelCreator(childRecord, ComponentBinding, schemaMgr)

                            'Do the work
                            errorInfo.Action = "creating child panel"

                            Try
                                ' A failure while building the panel is kept in ErrorMessage and
                                ' does not reach the outer handler. The panel is then not
                                ' inserted.
                                pnlCreator.Process()

                                errorInfo.Success = True

                            Catch error1 As Exception
                                errorInfo.ErrorMessage = error1.Message
                                errorInfo.Success = False

                            End Try

                            If errorInfo.Success Then
                                ' The panel is bound to its table, under the record through the
                                ' relation's key, and its fields and their labels to their columns.
                                Dim childBinder As New CBFEditor(ComponentBinding, childRecord)
                                childBinder.UpdateRecord(childRecord)
                                For fieldIndex As Integer = 0 To 9999
                                    If IsNothing(childRecord.GetFieldValue(fieldIndex)) Then Exit For
                                    childBinder.AddFieldValue(childRecord.GetFieldValue(fieldIndex))
                                    childBinder.AddFieldLabel(childRecord.GetFieldLabel(fieldIndex))
                                Next

                                'Do the work
                                errorInfo.Action = "inserting child panel"

                                InsertChildPanel(pnlCreator, [record].Name)
                            End If

                        End If

                End Select
            Next

        Catch e As Exception
            HandleException(e)
            errorInfo.Success = False
        Finally
            ' DoNotInsertMarkers is restored on every exit path, including the early Returns and
            ' any exception.
            DoNotInsertMarkers = insertingMarkersTemp
        End Try
    End Sub

    '*****************************************************\
    '*****************************************************\
    '*****************************************************\


    Private Sub ButtonFinishProcessing(ByVal [record] As RecordInfo, ByVal cbfEdit As CBFEditor, ByVal errorInfo As ErrorInformation)
        ' Deleted buttons are removed from the binding file and their tags selected for deletion.
        ' Other buttons are added only when they need binding; their items are marked dirty so
        ' their markers are inserted again.
        ' This loop stops after 10000 buttons.
        Try
            errorInfo.ProblematicStep = "ButtonsStep"
            errorInfo.Action = "updating buttons"

            Dim i As Integer = 0


            Do While i < 10000
                Dim buttonInfo As ButtonInfo = [record].GetButton(i)

                If IsNothing(buttonInfo) Then
                    Exit Do
                End If

                If buttonInfo.GetActionType() = BaseInfo.ActionType.Delete Then
                    'Do the work
                    errorInfo.Action = "deleting the button XML"
                    errorInfo.TableName = buttonInfo.Name
                    errorInfo.FieldName = ""

                    cbfEdit.DeleteButton(buttonInfo)
                    ' Selected, its tag is deleted with the panel's other deleted tags.
                    If Not IsNothing(buttonInfo.Item) Then
                        buttonInfo.Item.Selected = True
                    End If

                Else
                    'Do the work
                    errorInfo.Action = "inserting the button XML"
                    errorInfo.TableName = buttonInfo.Name
                    errorInfo.FieldName = ""

                    If buttonInfo.NeedsBinding Then
                        ' When the table name changed on a record that can show multiple rows, the
                        ' existing compositor with the button's name is removed before AddButton.
                        If [record].TableNameWasChanged AndAlso [record].CanHaveMultipleRecords AndAlso _componentBinding.IsCompositorExisting(buttonInfo.Name) Then
                            _componentBinding.RemoveCompositor(buttonInfo.Name)
                        End If

                        cbfEdit.AddButton(buttonInfo)

                        'After adding the buttons, mark them as needing marker reinsertion
                        If Not IsNothing(buttonInfo.Item) Then
                            buttonInfo.Item.IsDirty = True
                        End If
                    End If

                End If

                i += 1
            Loop

        Catch e As Exception
            HandleException(e)
            errorInfo.Success = False

        End Try
    End Sub

    Private Sub SearchFinishProcessing(ByVal [record] As RecordInfo, ByVal cbfEdit As CBFEditor, ByVal errorInfo As ErrorInformation)
        Try
            errorInfo.ProblematicStep = "SearchStep"
            errorInfo.Action = "updating search"

            Dim i As Integer = 0

            Do While i < 1000000
                Dim searchInfo As SearchInfo = [record].GetSearch(i)

                If IsNothing(searchInfo) Then
                    Exit Do
                End If

                If searchInfo.GetActionType() = BaseInfo.ActionType.Delete Then
                    errorInfo.Action = "deleting the search"
                    errorInfo.TableName = searchInfo.TableAlias
                    errorInfo.FieldName = ""

                    ' Before the search is deleted, the compositors named after its label and
                    ' button are removed. Their items are marked dirty as well.
                    If Not IsNothing(searchInfo.CorrespondingLabel) Then
                        searchInfo.CorrespondingLabel.IsDirty = True
                        If ComponentBinding.IsCompositorExisting(searchInfo.CorrespondingLabel("NAME")) Then
                            ComponentBinding.RemoveCompositor(searchInfo.CorrespondingLabel("NAME"))
                        End If
                    End If

                    If Not IsNothing(searchInfo.CorrespondingButton) Then
                        searchInfo.CorrespondingButton.IsDirty = True
                        If ComponentBinding.IsCompositorExisting(searchInfo.CorrespondingButton("NAME")) Then
                            ComponentBinding.RemoveCompositor(searchInfo.CorrespondingButton("NAME"))
                        End If
                    End If

                    If Not IsNothing(searchInfo.Item) Then
                        searchInfo.Item.IsDirty = True
                    End If

                    errorInfo.Action = "deleting the search XML"

                    cbfEdit.DeleteSearch(searchInfo)

                ElseIf searchInfo.NeedsBinding() AndAlso searchInfo.TableAlias <> "" Then
                    errorInfo.Action = "inserting the search"
                    errorInfo.TableName = searchInfo.TableAlias
                    errorInfo.FieldName = ""

                    errorInfo.Action = "inserting the search XML"

                    cbfEdit.AddSearch(searchInfo)

                    'After adding the search, mark the HTML panel as needing marker reinsertion
                    If Not IsNothing(searchInfo.Item) Then
                        ' The search panel and its label and button are marked dirty, so their
                        ' markers are inserted again.
                        searchInfo.Item.IsDirty = True
                    End If

                    'Also mark any associated buttons or labels
                    If Not IsNothing(searchInfo.CorrespondingLabel) Then
                        searchInfo.CorrespondingLabel.IsDirty = True
                    End If
                    If Not IsNothing(searchInfo.CorrespondingButton) Then
                        searchInfo.CorrespondingButton.IsDirty = True
                    End If

                End If

                i += 1
            Loop

        Catch e As Exception
            HandleException(e)
            errorInfo.Success = False
        End Try
    End Sub


End Class
End Namespace
