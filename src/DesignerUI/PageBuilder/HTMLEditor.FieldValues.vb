' Works out where a record panel's filter labels, field labels and field values sit in the page's
' HTML tables, and inserts new field value and field label tags into table cells. Each routine
' walks one of the record's indexed lists (filters, field labels or field values) from index 0
' until the getter returns nothing, with a hard stop once the index passes 999999.
' DeterminePrimaryHTMLTableForRecord chooses the table that FieldValueInsertionFinishProcessing
' then fills, and that routine writes the label and value XML through the CBFEditor before it
' creates the matching HTMLItem tags. Both finishing routines report through the caller's
' ErrorInformation: Action, TableName and FieldName describe the current step, and Success is set
' to False when a step fails.
Imports System.IO
Imports System.Text.RegularExpressions
Imports GalvaVik.Designer
Imports GalvaVik.Designer.HTMLScreenScraper
Imports GalvaVik.BaseObjects
Imports GalvaVik.Controls
Imports GalvaVik.Util

Namespace DesignerUI.PageBuilder

  Partial Public Class HTMLEditor
    Inherits HTMLUpdator

    ''' <summary>
    ''' Scores how the filter labels sit against their filter inputs and returns the best-scoring
    ''' orientation. A label one column to the left on the same row counts toward SideBySide, one
    ''' row above in the same column toward AboveAndBelowVertical, and the same cell toward
    ''' SingleCell. Each match adds the current streak and then raises it by one, so later matches
    ''' weigh more. For example, three labels all to the left score 1+2+3=6 for the left bucket.
    ''' </summary>
    Private Function DetermineFilterFieldLabelsFormat(ByRef record As RecordInfo, Optional ByVal selectedItem As BaseItem = Nothing) As RecordInfo.FilterOrientationType

      Dim nearestTable As BaseItem
      Dim bestContiguousFieldLabelsToLeft As Integer
      Dim bestContiguousFieldLabelsToTop As Integer
      Dim bestNonContiguousFieldLabels As Integer
      Dim maxOccurances As Integer
      Dim filterIndex As Integer
      Dim filterInfo As FilterInfo
      Dim item As HTMLItem
      Dim contiguousMatchStreak As Integer

      maxOccurances = 0
      bestContiguousFieldLabelsToLeft = 0
      bestContiguousFieldLabelsToTop = 0
      bestNonContiguousFieldLabels = 0
      nearestTable = Nothing
      ' The streak starts at 1 and is never reset, so a non-matching filter between two matches
      ' does not lower the weight of the later match.
      contiguousMatchStreak = 1

      ' When a selected item is given, only labels in the same table as that item's nearest table
      ' are scored; otherwise any table qualifies.
      If (Not IsNothing(selectedItem)) Then
        nearestTable = selectedItem.FindNearestTable()
      End If

      filterIndex = 0
      Do

        'Get a handle to one of the record's filters.  If this handle is bogus, then stop processing.
        filterInfo = record.GetFilter(filterIndex)
        ' The walk stops at the first filter without an Item, so filters after it are never
        ' scored.
        If (IsNothing(filterInfo) OrElse IsNothing(filterInfo.Item)) Then
          Exit Do
        End If

        'Try to find a GEN tag within the HTML file that corresponds to the properties of this filter.
        item = FindCorrespondingFilterFieldLabel(record, filterInfo.Item, filterInfo.TableAlias, filterInfo.FieldName)

        ' A label counts only when it shares its nearest table with the filter's own input;
        ' positions are compared within that table.
        If (Not IsNothing(item) AndAlso _
            Not IsNothing(item) AndAlso _
            (Not IsNothing(filterInfo.Item)) AndAlso _
            item.FindNearestTable() Is filterInfo.Item.FindNearestTable()) Then

          If (IsNothing(nearestTable) OrElse (item.FindNearestTable() Is nearestTable)) Then

            'Determine the weight of a group of field labels which are contiguous and to the left or above their matching field values.
            If (item.RowIndex() = filterInfo.Item.RowIndex()) AndAlso _
              (item.ColumnIndex() = filterInfo.Item.ColumnIndex() - 1) Then
              ' Worked case: left, top, left in order gives left = 1+3 = 4 and top = 2, so
              ' SideBySide wins.
              bestContiguousFieldLabelsToLeft = (bestContiguousFieldLabelsToLeft + contiguousMatchStreak)
              contiguousMatchStreak = (contiguousMatchStreak + 1)

            ElseIf (item.RowIndex() = filterInfo.Item.RowIndex() - 1) AndAlso _
              (item.ColumnIndex() = filterInfo.Item.ColumnIndex()) Then
              bestContiguousFieldLabelsToTop = (bestContiguousFieldLabelsToTop + contiguousMatchStreak)
              contiguousMatchStreak = (contiguousMatchStreak + 1)

            ElseIf (item.RowIndex() = filterInfo.Item.RowIndex()) AndAlso _
              (item.ColumnIndex() = filterInfo.Item.ColumnIndex()) Then
              bestNonContiguousFieldLabels = (bestNonContiguousFieldLabels + contiguousMatchStreak)
              contiguousMatchStreak = (contiguousMatchStreak + 1)
            End If

          End If

        End If

        filterIndex = filterIndex + 1

        'Check for an infinite loop.
        If (filterIndex > 999999) Then Exit Do

      Loop

      ' On ties, the order of the checks below decides: left beats top, and top beats single cell.
      maxOccurances = Math.Max(Math.Max(bestContiguousFieldLabelsToLeft, bestContiguousFieldLabelsToTop), bestNonContiguousFieldLabels)

      If (bestContiguousFieldLabelsToLeft = 0) AndAlso (bestContiguousFieldLabelsToTop = 0) AndAlso (bestNonContiguousFieldLabels = 0) Then
        ' Nothing matched, so the default side-by-side layout is used.
        Return RecordInfo.FilterOrientationType.SideBySide

      ElseIf (maxOccurances = bestContiguousFieldLabelsToLeft) Then
        Return RecordInfo.FilterOrientationType.SideBySide

      ElseIf (maxOccurances = bestContiguousFieldLabelsToTop) Then
        Return RecordInfo.FilterOrientationType.AboveAndBelowVertical

      Else
        ' Reached only when the same-cell score is strictly greater than both other scores.
        Return RecordInfo.FilterOrientationType.SingleCell
      End If

    End Function


    ''' <summary>
    ''' Sets SoleGENTag on every field value to whether its tag's parent holds exactly one GEN start
    ''' tag. It always returns True.
    ''' </summary>
    Private Function DetermineIfFieldValuesAreAlone(ByRef record As RecordInfo) As Boolean

      Dim fieldValueIndex As Integer
      Dim fieldValueInfo As FieldValueInfo

      fieldValueIndex = 0
      Do

        'Get a handle to one of the record's field values.  If this handle is bogus, then stop processing.
        fieldValueInfo = record.GetFieldValue(fieldValueIndex)
        If (IsNothing(fieldValueInfo)) Then Exit Do

        ' Defaults to True, so a value with no tag or no parent is treated as alone.
        fieldValueInfo.SoleGENTag = True

        If Not IsNothing(fieldValueInfo) AndAlso _
           Not IsNothing(fieldValueInfo.Item) AndAlso _
           Not IsNothing(fieldValueInfo.Item.ParentItem) Then

          fieldValueInfo.SoleGENTag = (fieldValueInfo.Item.ParentItem.GetNumberOfGENStartTags() = 1)

        End If

        fieldValueIndex = fieldValueIndex + 1

        'Check for an infinite loop.
        If (fieldValueIndex > 999999) Then Exit Do

      Loop

      Return True

    End Function


    ''' <summary>
    ''' Same as DetermineIfFieldValuesAreAlone, but applied to the record's field labels.
    ''' </summary>
    Private Function DetermineIfFieldLabelsAreAlone(ByRef record As RecordInfo) As Boolean

      Dim fieldLabelIndex As Integer
      Dim fieldLabelInfo As FieldLabelInfo

      fieldLabelIndex = 0
      Do

        'Get a handle to one of the record's field labels.  If this handle is bogus, then stop processing.
        fieldLabelInfo = record.GetFieldLabel(fieldLabelIndex)
        If (IsNothing(fieldLabelInfo)) Then Exit Do

        ' Defaults to True when the label has no tag or parent to inspect.
        fieldLabelInfo.SoleGENTag = True

        If Not IsNothing(fieldLabelInfo) AndAlso _
           Not IsNothing(fieldLabelInfo.Item) AndAlso _
           Not IsNothing(fieldLabelInfo.Item.ParentItem) Then

          fieldLabelInfo.SoleGENTag = (fieldLabelInfo.Item.ParentItem.GetNumberOfGENStartTags() = 1)

        End If

        fieldLabelIndex = fieldLabelIndex + 1

        'Check for an infinite loop.
        If (fieldLabelIndex > 999999) Then Exit Do

      Loop

      Return True

    End Function

    ''' <summary>
    ''' Clears the editor's selection, then selects the tag of each field value whose action is
    ''' Delete. Afterwards the selection holds those tags, and numItemsDeleted counts them.
    ''' </summary>
    Private Sub DeleteFieldValuesFinishProcessing(ByVal record As RecordInfo, _
                                                  ByVal cbfEdit As CBFEditor, _
                                                  ByVal errorInfo As ErrorInformation)

      Dim numItemsDeleted As Integer
      Dim fieldValueIndex As Integer
      Dim fieldValueInfo As FieldValueInfo

      Try
        numItemsDeleted = 0

        DeselectAll(False)

        fieldValueIndex = 0
        Do

          fieldValueInfo = record.GetFieldValue(fieldValueIndex)
          If (IsNothing(fieldValueInfo)) Then Exit Do

          ' Updated on each pass so that an exception reports which field value was being
          ' processed.
          errorInfo.Action = "deleting the field value"
          errorInfo.TableName = fieldValueInfo.TableAlias
          errorInfo.FieldName = fieldValueInfo.FieldName

          If (fieldValueInfo.GetActionType() = BaseInfo.ActionType.Delete) Then
            If (Not IsNothing(fieldValueInfo.Item)) Then
              fieldValueInfo.Item.Selected = True
              numItemsDeleted = numItemsDeleted + 1
            End If
          End If

          fieldValueIndex = fieldValueIndex + 1

          'Check for an infinite loop.
          If (fieldValueIndex > 999999) Then Exit Do

        Loop

      Catch exp As Exception
        ' Any exception is passed to HandleException and turned into a failed result instead of
        ' propagating to the caller.
        Call HandleException(exp)
        errorInfo.Success = False
      End Try

    End Sub

    ''' <summary>
    ''' Tallies, per HTML table, the field value tags it contains, and picks one table as the
    ''' record's main table. A value adds 1 to its nearest table, or 1000 when that table's
    ''' RecordPanel is this record. For example, an owned table with 2 values scores 2000, while a
    ''' foreign table with 5 scores 5.
    ''' </summary>
    Private Function DeterminePrimaryHTMLTableForRecord(ByRef record As RecordInfo) As NestedHTMLItem

      Dim tableInfo As Hashtable
      Dim iter As IDictionaryEnumerator
      Dim fieldValueIndex As Integer
      Dim fieldValueInfo As FieldValueInfo
      Dim primaryTableItem As BaseItem
      Dim nearestTable As NestedHTMLItem
      Dim thisTable As BaseItem
      Dim weight As Integer

      ' Keyed by table item, with the accumulated weight as value.
      tableInfo = New Hashtable(2)
      fieldValueIndex = 0
      Do

        fieldValueInfo = record.GetFieldValue(fieldValueIndex)
        ' The walk ends at the first field value without a tag, so later values do not vote.
        If (IsNothing(fieldValueInfo) OrElse IsNothing(fieldValueInfo.Item)) Then Exit Do

        If (Not IsNothing(fieldValueInfo.Item)) Then
          nearestTable = fieldValueInfo.Item.FindNearestTable()

          If (Not IsNothing(nearestTable)) Then
            weight = 1
            If ((nearestTable.RecordPanel Is record)) Then
              weight = 1000
            End If

            If (tableInfo.Contains(nearestTable)) Then
              ' The Hashtable returns Object, so this addition relies on late binding to add the
              ' Integer weight.
              tableInfo.Item(nearestTable) = (tableInfo.Item(nearestTable) + weight)
            Else
              tableInfo.Add(nearestTable, weight)
            End If
          End If

        End If

        fieldValueIndex = fieldValueIndex + 1

        'Check for an infinite loop.
        If (fieldValueIndex > 999999) Then Exit Do

      Loop

      ' Hashtable enumeration order is unspecified, so which table starts as the candidate depends
      ' on it.
      iter = tableInfo.GetEnumerator()
      primaryTableItem = Nothing

      Do While (iter.MoveNext())

        thisTable = iter.Key
        weight = CType(iter.Value, Integer)

        If (IsNothing(primaryTableItem)) Then
          primaryTableItem = thisTable

        Else

          ' A table owned by this record replaces the candidate when IsItemADescendent(thisTable,
          ' primaryTableItem) holds, or when it outweighs the candidate.
          If (thisTable.RecordPanel Is record) Then

            If (IsItemADescendent(thisTable, primaryTableItem)) Then
              primaryTableItem = thisTable
            ElseIf (weight > tableInfo.Item(primaryTableItem)) Then
              primaryTableItem = thisTable
            End If

          Else
            ' A foreign table can replace only a foreign candidate, and only by outweighing it, so
            ' an owned candidate is never displaced by a foreign table.
            If (Not (primaryTableItem.RecordPanel Is record)) AndAlso (weight > tableInfo.Item(primaryTableItem)) Then
              primaryTableItem = thisTable
            End If
          End If

        End If

      Loop

      ' Returns Nothing when no field value tag lies inside any table.
      Return primaryTableItem

    End Function

    ''' <summary>
    ''' Returns the nearest table of the first filter formatted AboveTable that has one. It returns
    ''' Nothing if the walk ends first, including at a filter that has no Item.
    ''' </summary>
    Private Function DeterminePrimaryFilterHTMLTableForRecord(ByRef record As RecordInfo) As NestedHTMLItem

      Dim filterIndex As Integer
      Dim filterInfo As FilterInfo
      Dim primaryTableItem As NestedHTMLItem

      filterIndex = 0
      Do

        'Get a handle to one of the record's filters.  If this handle is bogus, then stop processing.
        filterInfo = record.GetFilter(filterIndex)
        If (IsNothing(filterInfo) OrElse IsNothing(filterInfo.Item)) Then
          Exit Do
        End If

        If ((filterInfo.Format = FilterInfo.FilterFormatType.AboveTable) AndAlso _
            (Not IsNothing(filterInfo.Item))) Then
          primaryTableItem = filterInfo.Item.FindNearestTable()
          If (Not IsNothing(primaryTableItem)) Then
            Return primaryTableItem
          End If
        End If

        filterIndex = filterIndex + 1

        'Check for an infinite loop.
        If (filterIndex > 999999) Then Exit Do

      Loop

      Return Nothing

    End Function


    ''' <summary>
    ''' Binds the record's field labels and values in the generated XML and then, for each value
    ''' marked Create, creates cells and tags in the main table. The field value format decides
    ''' whether label and value share a row, use stacked rows, or get a new column. New rows are
    ''' added only when the current row has no free label/value slot. Errors are recorded in
    ''' errorInfo, and any tag insertion requests scrolling into view.
    ''' </summary>
    Private Sub FieldValueInsertionFinishProcessing(ByVal record As RecordInfo, _
                                                    ByVal cbfEdit As CBFEditor, _
                                                    ByVal errorInfo As ErrorInformation)

      Dim primaryHTMLTable As NestedHTMLItem
      Dim fieldLabelIndex As Integer
      Dim moveDown As Boolean
      Dim fieldLabelColumnIndices As ArrayList
      Dim labelColumnIndex As Integer
      Dim fieldValueColumnIndices As ArrayList
      Dim valueColumnIndex As Integer
      Dim fieldValueIndex As Integer
      Dim openRows As Integer
      Dim fieldLabelInfo As FieldLabelInfo
      Dim rowIdx As Integer
      Dim openRowIdx As Integer
      Dim openRow As NestedHTMLItem
      Dim openCol As NestedHTMLItem
      Dim columnIndex As Integer
      Dim lastFieldValueTag As BaseItem
      Dim lastFieldValueNearestTable As BaseItem
      Dim lastRowIndex As Integer
      Dim fieldValueInfo As FieldValueInfo
      Dim previousRow As NestedHTMLItem
      Dim lastRow As NestedHTMLItem
      Dim itemStartRow As NestedHTMLItem
      Dim itemStartCol As NestedHTMLItem
      Dim itemEndRow As NestedHTMLItem
      Dim itemEndCol As NestedHTMLItem
      Dim itemStartRowIndex As Integer
      Dim itemStartColIndex As Integer
      Dim label As TableProperties.JustificationChoices
      Dim fieldLabelName As String
      Dim newItemLabel As HTMLItem
      Dim fieldValueName As String
      Dim newItem As HTMLItem
      Dim oneOrMoreFieldLabelsInserted As Boolean

      Try
        'Determine whether or not we should add/attach the field labels and/or field values.
        'Create/attach the field labels.
        errorInfo.Action = "searching for field values HTML table"
        ' The table is chosen before anything is inserted, so it reflects the existing layout.
        primaryHTMLTable = DeterminePrimaryHTMLTableForRecord(record)
        oneOrMoreFieldLabelsInserted = False

        'Insert the field label XML into the generated XML file, *before* the HTML is built!
        errorInfo.Action = "inserting the field label XML"

        fieldLabelIndex = 0
        Do

          fieldLabelInfo = record.GetFieldLabel(fieldLabelIndex)
          If (IsNothing(fieldLabelInfo)) Then Exit Do

          errorInfo.TableName = fieldLabelInfo.TableAlias
          errorInfo.FieldName = fieldLabelInfo.FieldName
          ' Labels with an empty alias or field name are skipped entirely.
          If (fieldLabelInfo.TableAlias <> "") AndAlso (fieldLabelInfo.FieldName <> "") Then


            ' Only labels that need binding are added to the XML, and their existing tags are
            ' marked dirty.
            If (fieldLabelInfo.NeedsBinding()) Then
              cbfEdit.AddFieldLabel(fieldLabelInfo)

              If (Not IsNothing(fieldLabelInfo.Item)) Then
                fieldLabelInfo.Item.IsDirty = True
              End If
            End If

          End If

          fieldLabelIndex = fieldLabelIndex + 1

          'Check for an infinite loop.
          If (fieldLabelIndex > 999999) Then Exit Do

        Loop

        ' Adding fields requires a main table. When fields need neither adding nor binding, the
        ' routine succeeds without touching the HTML.
        If (record.NeedToAddFields) Then
          If (IsNothing(primaryHTMLTable)) Then
            errorInfo.Success = False
            Exit Sub
          End If

        ElseIf (Not record.NeedToBindFields) Then
          errorInfo.Success = True
          Exit Sub

        End If

        errorInfo.Action = "determining field values' label column indices"
        fieldLabelColumnIndices = DetermineFieldLabelColumnIndices(record, primaryHTMLTable)

        errorInfo.Action = "determining field values' value column indices"
        fieldValueColumnIndices = DetermineFieldValueColumnIndices(record, primaryHTMLTable)

        'Remove any excess field labels beyond the field values.
        Do While (fieldLabelColumnIndices.Count > fieldValueColumnIndices.Count)
          ' Trims trailing label columns so the label and value lists pair up index by index.
          fieldLabelColumnIndices.RemoveAt(fieldLabelColumnIndices.Count - 1)
        Loop

        ' These defaults apply when the column lists are empty: label in column 0, value in column
        ' 1.
        labelColumnIndex = 0
        valueColumnIndex = 1

        'Add the field labels/values.
        fieldValueIndex = 0
        ' openRows is the number of label/value column pairs that fit side by side in one row. A
        ' multi-record panel always uses a single slot.
        openRows = Math.Min(fieldLabelColumnIndices.Count, fieldValueColumnIndices.Count)
        If (record.CanHaveMultipleRecords = True) Then openRows = 1
        moveDown = False

        ' With two or more slots, look in the row of the last field value for the first empty
        ' value column, so new values fill that row before a new one is started.
        If (openRows >= 2) Then


          'Find the first open row.
          If (fieldValueIndex < fieldLabelColumnIndices.Count) Then
            labelColumnIndex = CType(fieldLabelColumnIndices.Item(fieldValueIndex), Integer)
          End If

          ' Falls back to the table's last row when no field value tag exists yet, clamped to 0
          ' below.
          lastRowIndex = primaryHTMLTable.GetNumberOfRows() - 1
          lastFieldValueTag = FindLastFieldValueTagInPanel(record)
          If (Not IsNothing(lastFieldValueTag)) Then
            lastFieldValueNearestTable = lastFieldValueTag.FindNearestTable()
            If (Not IsNothing(lastFieldValueNearestTable)) Then
              lastRowIndex = lastFieldValueTag.RowIndex()
            End If
          End If

          If (lastRowIndex < 0) Then
            lastRowIndex = 0
          End If

          itemStartRow = Nothing
          openRow = Nothing


          primaryHTMLTable.FindRowByIndex(lastRowIndex, openRow, False)

          rowIdx = 0

          ' Defaults to openRows, meaning no free slot, so the first created value starts a new
          ' row.
          openRowIdx = openRows
          For Each columnIndex In fieldValueColumnIndices

            If openRow.FindColumnByIndex(columnIndex, openCol, False) Then
              ' For example, with value columns [1,3,5] and column 1 filled but column 3 empty,
              ' openRowIdx becomes 1, and the first new value uses column 3.
              If (openCol.AreAllChildrenEmpty(False)) Then

                openRowIdx = rowIdx
                Exit For
              End If
            End If

            rowIdx = (rowIdx + 1)

          Next columnIndex


        End If

        fieldValueIndex = 0
        Do

          fieldValueInfo = record.GetFieldValue(fieldValueIndex)
          If (IsNothing(fieldValueInfo)) Then Exit Do

          errorInfo.TableName = fieldValueInfo.TableAlias
          errorInfo.FieldName = fieldValueInfo.FieldName
          If (fieldValueInfo.TableAlias <> "") AndAlso (fieldValueInfo.FieldName <> "") Then

            If (fieldValueInfo.NeedsBinding()) Then
              errorInfo.Action = "inserting the field value XML"
              cbfEdit.AddFieldValue(fieldValueInfo)

              If (Not IsNothing(fieldValueInfo.Item)) Then
                fieldValueInfo.Item.IsDirty = True
              End If
            End If

            If (fieldValueInfo.GetActionType() = BaseInfo.ActionType.Create) Then
              errorInfo.Action = "inserting the field value HTML"

              ' With one slot, every created value gets a new row. With several, a new row is
              ' started only once all slots are used, and the slot index wraps to 0.
              If (openRows <= 1) Then
                moveDown = True
              ElseIf (openRowIdx >= openRows) Then
                openRowIdx = 0
                moveDown = True
              Else
                moveDown = False
              End If

              ' Slot openRowIdx selects both the label and the value column; an out-of-range slot
              ' keeps the previous columns.
              If (fieldLabelColumnIndices.Count > 0) AndAlso (openRowIdx < fieldLabelColumnIndices.Count) Then
                labelColumnIndex = CType(fieldLabelColumnIndices.Item(openRowIdx), Integer)
              End If

              If (fieldValueColumnIndices.Count > 0) AndAlso (openRowIdx < fieldValueColumnIndices.Count) Then
                valueColumnIndex = CType(fieldValueColumnIndices.Item(openRowIdx), Integer)
              End If

              openRowIdx = (openRowIdx + 1)

              ' Multi-record panels never add rows; values are placed in the existing last row.
              If (record.CanHaveMultipleRecords) Then
                moveDown = False
              End If

              ' Recomputed for each value because earlier insertions change the row count and
              ' which tag is last.
              lastRowIndex = primaryHTMLTable.GetNumberOfRows() - 1
              lastFieldValueTag = FindLastFieldValueTagInPanel(record)
              If (Not IsNothing(lastFieldValueTag)) Then
                lastFieldValueNearestTable = lastFieldValueTag.FindNearestTable()
                If (Not IsNothing(lastFieldValueNearestTable)) Then
                  lastRowIndex = lastFieldValueTag.RowIndex()
                End If
              End If

              If (lastRowIndex < 0) Then
                lastRowIndex = 0
              End If

              lastRow = Nothing
              previousRow = Nothing

              ' The row above the last row holds the label in stacked layouts. It is clamped to 0,
              ' so in a one-row table both rows are the same row.
              itemStartRowIndex = lastRowIndex - 1
              If (itemStartRowIndex < 0) Then
                itemStartRowIndex = 0
              End If

              primaryHTMLTable.FindRowByIndex(itemStartRowIndex, previousRow, False)
              primaryHTMLTable.FindRowByIndex(lastRowIndex, lastRow, False)

              ' Without a last row there is nowhere to insert, so the routine reports failure and
              ' stops.
              If (IsNothing(lastRow)) Then
                errorInfo.Success = False
                Exit Sub
              End If

              itemStartRow = Nothing
              itemEndRow = Nothing
              itemStartCol = Nothing
              itemEndCol = Nothing

              Select Case record.FieldValueFormat
                Case RecordInfo.FieldValueOrientationType.AboveAndBelowHorizontal
                  'Create the cell under the field label and put the field value into that cell.
                  errorInfo.Action = "inserting the label-on-top horizontal field value"
                  ' Adds a column after the last column of the narrowest row; the label goes in
                  ' the previous row and the value in the last row. If InsertColumn fails,
                  ' itemStartCol stays Nothing and the check below skips this value.
                  itemStartColIndex = primaryHTMLTable.GetMinimumNumberOfColumns() - 1

                  primaryHTMLTable.FindRowByIndex(itemStartRowIndex, itemStartRow, False)
                  primaryHTMLTable.FindRowByIndex(lastRowIndex, itemEndRow, False)

                  If primaryHTMLTable.InsertColumn(itemStartColIndex, True, False) Then
                    itemStartRow.FindColumnByIndex(itemStartColIndex + 1, itemStartCol, False)
                  End If

                  itemEndRow.FindColumnByIndex(itemStartColIndex + 1, itemEndCol, False)

                Case RecordInfo.FieldValueOrientationType.AboveAndBelowVertical
                  errorInfo.Action = "inserting the label-on-top field value"

                  ' With moveDown, new rows are inserted at the positions of the previous and last
                  ' rows; otherwise those rows are reused.
                  If (moveDown) Then
                    itemStartRow = primaryHTMLTable.InsertRow(CType(previousRow, HTMLItem).ItemIndex(), True, False)
                  Else
                    itemStartRow = previousRow
                  End If
                  primaryHTMLTable.AddItem(CType(itemStartRow, BaseItem))

                  If (moveDown) Then
                    itemEndRow = primaryHTMLTable.InsertRow(CType(lastRow, HTMLItem).ItemIndex(), True, False)
                  Else
                    itemEndRow = lastRow
                  End If
                  primaryHTMLTable.AddItem(CType(itemEndRow, BaseItem))

                  itemStartRow.FindColumnByIndex(labelColumnIndex, itemStartCol, False)
                  itemEndRow.FindColumnByIndex(valueColumnIndex, itemEndCol, False)

                Case RecordInfo.FieldValueOrientationType.SideBySide
                  errorInfo.Action = "inserting the label-on-side field value"

                  ' Label and value share one row, in the label and value columns of the current
                  ' slot.
                  If (moveDown) Then
                    itemStartRow = primaryHTMLTable.InsertRow(CType(lastRow, HTMLItem).ItemIndex(), True, False)
                  Else
                    itemStartRow = lastRow
                  End If
                  itemEndRow = itemStartRow

                  itemStartRow.FindColumnByIndex(labelColumnIndex, itemStartCol, False)
                  itemEndRow.FindColumnByIndex(valueColumnIndex, itemEndCol, False)

                Case RecordInfo.FieldValueOrientationType.SingleCell
                  errorInfo.Action = "inserting the single cell field value"

                  ' Treated the same as SideBySide here: one row, with separate label and value
                  ' columns.
                  If (moveDown) Then
                    itemStartRow = primaryHTMLTable.InsertRow(CType(lastRow, HTMLItem).ItemIndex(), True, False)
                  Else
                    itemStartRow = lastRow
                  End If
                  itemEndRow = itemStartRow

                  itemStartRow.FindColumnByIndex(labelColumnIndex, itemStartCol, False)
                  itemEndRow.FindColumnByIndex(valueColumnIndex, itemEndCol, False)

              End Select 'record.FieldValueFormat

              ' Tags are created only when both target cells were found; otherwise this value gets
              ' no HTML.
              If (Not IsNothing(itemStartCol)) AndAlso (Not IsNothing(itemEndCol)) Then

                'Set the justification value.
                label = TableProperties.JustificationChoices.Left
                ' Justification is applied only for multi-record panels, and Left maps to the
                ' Unknown alignment. Other panels keep the cell's alignment.
                If (record.CanHaveMultipleRecords) Then
                  label = record.ParentPage.GetJustification(record, fieldValueInfo.FieldName)

                  Select Case label
                    Case TableProperties.JustificationChoices.Center
                      SetTextAlignment(itemEndCol, TextAlignmentType.Center)

                    Case TableProperties.JustificationChoices.Left
                      SetTextAlignment(itemEndCol, TextAlignmentType.Unknown)

                    Case TableProperties.JustificationChoices.Right
                      SetTextAlignment(itemEndCol, TextAlignmentType.Right)

                  End Select

                End If

                'Does this field value NOT have a matching field label?  If so, add a "temporary" one.
                fieldLabelInfo = record.GetFieldLabel(fieldValueInfo.TableAlias, fieldValueInfo.FieldName)

                ' A label that exists in the record but has no tag gets a new one in the label
                ' cell; a record without a matching label gets none.
                If (Not IsNothing(fieldLabelInfo)) AndAlso _
                   (IsNothing(fieldLabelInfo.Item)) Then
                  fieldLabelName = fieldLabelInfo.Name
                  ' The new tag's id is "ISD" followed by a fresh NewID, and its markup carries
                  ' the label's Name.
                  newItemLabel = New HTMLItem(Me, itemStartCol, "ISD" & NewID().ToString(), "GEN:FIELDLABEL", True, _
                                      "<GEN:FieldLabel Name=""" & fieldLabelName & """ />")
                  fieldLabelInfo.Item = newItemLabel
                  oneOrMoreFieldLabelsInserted = True
                End If

                fieldValueName = fieldValueInfo.Name
                newItem = New HTMLItem(Me, itemEndCol, "ISD" & NewID().ToString(), "GEN:FIELDVALUE", True, _
                                "<GEN:FieldValue Name=""" & fieldValueName & """ />")
                fieldValueInfo.Item = newItem
                ' Set for values too, so any inserted tag triggers the scroll below.
                oneOrMoreFieldLabelsInserted = True
              End If

            End If

          End If

          fieldValueIndex = fieldValueIndex + 1

          'Check for an infinite loop.
          If (fieldValueIndex > 999999) Then Exit Do

        Loop

        ' Both flags are set so the editor scrolls the newly inserted tags into view.
        If (oneOrMoreFieldLabelsInserted) Then
          _scrollIntoView = True
          _scrollIntoViewFlag = True
        End If

      Catch exp As Exception
        ' Exceptions are handled here and reported as failure instead of propagating.
        Call HandleException(exp)
        errorInfo.Success = False
      End Try

    End Sub

  End Class ' HTMLEditor

End Namespace
