Option Strict Off
Option Explicit On

Namespace DesignerUI.PageBuilder

   Partial Public Class HTMLEditor
      Inherits HTMLUpdator

      ''' ----------------------------------
      ''' <summary>
      ''' Do the processing after the insertion of the filters have been done.
      ''' </summary>
      ''' <param name="cbfEdit">the CBFEditor object to add the filters to</param>
      ''' <param name="errorInfo">the ErrorInformation object to record any errors in</param>
      ''' ----------------------------------
      Private Sub InsertFiltersFinishProcessing(ByVal [record] As RecordInfo, _
         ByVal cbfEdit As CBFEditor, _
         ByVal errorInfo As ErrorInformation)
         'We should never be inside this Sub if the active Page Template sync status is DOTNET_2_0 or Updating
         Try
            ' Action is updated before each step so that a failure reports the step that was
            ' running.
            errorInfo.Action = "searching for filters' HTML table"

            Dim primaryFilterHTMLTable As NestedHTMLItem = DeterminePrimaryFilterHTMLTableForRecord([record])
            Dim bInsertedAFilter As Boolean = False
            ' Without the filter table nothing can be placed, so the whole pass fails before any
            ' filter is processed.
            If IsNothing(primaryFilterHTMLTable) Then
               errorInfo.Success = False
               Exit Sub
            End If

            errorInfo.Action = "determining filter label column indices"
            Dim filterFieldLabelColumnIndices As ArrayList
            filterFieldLabelColumnIndices = DetermineFilterFieldLabelColumnIndices([record], primaryFilterHTMLTable)

            errorInfo.Action = "determining filter column indices"
            Dim filterColumnIndices As ArrayList
            filterColumnIndices = DetermineFilterColumnIndices([record], primaryFilterHTMLTable)

            ' These defaults, label column 0 and filter column 1, are used when the index lists
            ' have no entry for the slot.
            Dim filterFieldLabelColumnIndex As Integer = 0
            Dim filterColumnIndex As Integer = 1
            Dim iTemp As Integer = 0 'For Iterating through the Filter Field Label ArrayList

            ' Only column pairs present in both index lists count. For example, 3 label columns
            ' and 2 filter columns give 2 usable slots.
            Dim numTableColumns As Integer = Math.Min(filterFieldLabelColumnIndices.Count, _
                                          filterColumnIndices.Count)
            Dim insertAsRange As Boolean = False
            ' With fewer than two slots there is no spare column to check. iTemp stays 0, and
            ' later above-table filters always insert new rows.
            If numTableColumns >= 2 Then
               ' we only have two columns to place filters on.
               ' for now only modify the first row, as we need to smarter about
               ' inserting multiple filter rows.  For example if the first row of
               ' filters contains 3 filters, and the main table only has 2 columns
               ' we will need to do a new row modification to extend the number of
               ' columns in the main table.
               ' for now, all below table filters have the same size cells.
               If iTemp < filterFieldLabelColumnIndices.Count Then
                  filterFieldLabelColumnIndex = filterFieldLabelColumnIndices.Item(iTemp)
               End If

               ' First determine where to insert the filters.  They should be
               ' inserted after the last FilterAccess table if a filter access
               ' table already exists.  However, due to the current designer design
               ' the user could also delete the filter access table.  In that case
               ' the filters should be inserted between the Title table and the FieldValue
               ' table.
               Dim lastFilterRowIndex As Integer = primaryFilterHTMLTable.GetNumberOfRows() - 1
               Dim lastFilterTag As BaseItem = FindLastFilterTagInPanel([record])
               If Not IsNothing(lastFilterTag) Then
                  Dim tab As BaseItem
                  tab = lastFilterTag.FindNearestTable()
                  If Not IsNothing(tab) Then
                     lastFilterRowIndex = lastFilterTag.RowIndex()
                  End If
               End If
               ' A negative row index from an empty table or a missing filter tag is clamped to
               ' the first row.
               If lastFilterRowIndex < 0 Then lastFilterRowIndex = 0

               Dim prevRowUpToChk As NestedHTMLItem = Nothing
               Dim rowUpTo As NestedHTMLItem = Nothing ' th rows where we want to add the column
               Dim prevHTMLTableIndex As Integer = lastFilterRowIndex - 1
               If prevHTMLTableIndex < 0 Then
                  prevHTMLTableIndex = 0
               End If

               primaryFilterHTMLTable.FindRowByIndex(lastFilterRowIndex, rowUpTo, False)

               ' now that the rows are optimized based on MIN_NUMBER_OF_COLUMNS
               ' filter placement is no longer contingent on DPT sync status
               ' thus no need to check for this logic.

               Dim filterColumnIdx As Integer = 0
               ' Defaulting iTemp to numTableColumns means no empty filter slot was found. If the
               ' loop below finds none, the above-table branch sees iTemp >= numTableColumns,
               ' resets it to 0 and inserts new rows instead of reusing cells.
               iTemp = numTableColumns
               Dim iEnumItem As Integer
               ' Walks the filter columns of the last filter row and stops at the first column
               ' whose cell has only empty children. Its position in filterColumnIndices becomes
               ' the slot for the next above-table filter.
               For Each iEnumItem In filterColumnIndices
                  Dim cellToCheck As NestedHTMLItem
                  If Not IsNothing(rowUpTo) AndAlso rowUpTo.FindColumnByIndex(iEnumItem, cellToCheck, False) Then
                     If cellToCheck.AreAllChildrenEmpty(False) Then
                        ' this logic only holds if row count prior to grouping
                        ' matched expectation.
                        iTemp = filterColumnIdx
                        Exit For
                     End If
                  End If
                  filterColumnIdx = filterColumnIdx + 1
               Next iEnumItem
            End If


            Dim filterIndex As Integer = 0
            Dim filter As FilterInfo

            Do
               ' GetFilter returns Nothing past the last filter, which ends the loop. The 999999
               ' bound only caps the count.
               filter = [record].GetFilter(filterIndex)
               If IsNothing(filter) Then
                  Exit Do
               Else
                  errorInfo.Action = "inserting the filter"
                  errorInfo.TableName = filter.TableAlias
                  errorInfo.FieldName = filter.FieldName

                  errorInfo.TableName = filter.TableAlias
                  errorInfo.FieldName = filter.FieldName

                  ' Filters without a table alias or field name are not added to the CBF editor
                  ' here, but still reach the HTML step below if their action is Create.
                  If filter.TableAlias <> "" AndAlso filter.FieldName <> "" Then

                     ' first get the field label and determine if  the below table
                     ' field label has link
                     If filter.NeedsBinding = True _
                        AndAlso filter.GetActionType() <> BaseInfo.ActionType.Delete Then
                        errorInfo.Action = "inserting the filter XML"
                        Dim tableName As String, fieldName As String
                        tableName = filter.ParentRecord.TableDefinition.TableName
                        fieldName = filter.FieldName
                        Dim fieldValueCorespondingLabel As HTMLItem
                        fieldValueCorespondingLabel = FindCorrespondingFilterFieldLabel([record], filter.Item, tableName, fieldName)
                        Dim fieldNameText As String
                        Dim slLink As Boolean
                        If IsNothing(fieldValueCorespondingLabel) = False Then
                           fieldNameText = fieldValueCorespondingLabel("NAME")
                           slLink = False 'filter don't have links 

                           If filter.Format = FilterInfo.FilterFormatType.AboveColumn Then
                              ' Only the first field label matching this filter's table alias and
                              ' field name supplies the hyperlink flag. The scan stops at the
                              ' first missing label index.
                              For i As Integer = 0 To 9999
                                 Dim fieldLabel As FieldLabelInfo
                                 fieldLabel = [record].GetFieldLabel(i)
                                 If IsNothing(fieldLabel) Then
                                    Exit For
                                 Else
                                    If fieldLabel.TableAlias = filter.TableAlias AndAlso _
                                          fieldLabel.FieldName = filter.FieldName Then
                                       slLink = fieldLabel.Hyperlink
                                       Exit For
                                    End If
                                 End If
                              Next
                           End If
                        End If
                     End If

                     cbfEdit.AddFilter(filter)
                     ' The above-table filter button is marked dirty whenever an above-table
                     ' filter is added, so it is processed again along with the new filter.
                     If filter.Format = FilterInfo.FilterFormatType.AboveTable AndAlso Not [record].AboveTableFilterButtonName() = "" Then
                        Dim abovetablecombobutton As BaseItem = FindGENItemByName([record].AboveTableFilterButtonName)
                        If Not IsNothing(abovetablecombobutton) Then
                           abovetablecombobutton.IsDirty = True
                        End If
                     End If
                  End If

                  If filter.GetActionType() = BaseInfo.ActionType.Create Then
                     errorInfo.Action = "inserting the filter HTML"
                     Select Case filter.Format
                        Case FilterInfo.FilterFormatType.AboveColumn
                           errorInfo.Action = "inserting the above column filter"

                           ' We need to find a place to insert the filter FieldValue and
                           ' the FieldLabel such that they show up in a table cell by themselves.

                           ' First we see if the FieldValue already exists (since this is supposed
                           ' to be an add for a filter). If we can find the corresponding FieldValue,
                           ' then we will insert the filter above it. If we cannot find it, then we
                           ' will find the first column in the table defined by the record FieldValue
                           ' corresponds too. This will be the first filter above column filter so
                           ' we place it in that column.

                           Dim fieldValue As HTMLItem
                           fieldValue = FindCorrespondingFieldValue([record], filter.TableAlias, filter.FieldName)

                           ' An above-column filter whose field value is absent from the record is
                           ' skipped without marking failure.
                           If IsNothing(fieldValue) Then
                              Exit Select
                           End If

                           Dim fieldValueFieldLabel As BaseItem
                           fieldValueFieldLabel = FindCorrespondingFieldValueFieldLabel([record], fieldValue)
                           Dim cellToInsertInto As NestedHTMLItem = Nothing
                           Dim rowIndexToInsertAt As Integer = 0

                           If IsNothing(fieldValueFieldLabel) Then
                              ' Find the cell of the record FieldValue, so that will get replaced
                              ' by the new filter HTML. Ie, we insert the filter just after the
                              ' start tag of the cell containing the record FieldValue tag.

                              Dim tab As NestedHTMLItem
                              Dim row As Integer
                              Dim col As Integer

                              tab = fieldValue.FindNearestTable()
                              ' Without a label above the field value, the filter goes into the
                              ' cell one row above the field value in the same column, appended
                              ' after that cell's existing items. A field value in row 0 has no
                              ' such cell and fails the insert.
                              row = fieldValue.RowIndex() - 1
                              col = fieldValue.ColumnIndex()
                              If Not IsNothing(tab) AndAlso _
                                     row >= 0 Then

                                 If tab.FindColumnByRowAndColumn(row, col, cellToInsertInto) = False Then
                                    errorInfo.Success = False
                                    Exit Sub
                                 Else
                                    rowIndexToInsertAt = cellToInsertInto.ItemList.Count
                                 End If
                              Else
                                 errorInfo.Success = False
                                 Exit Sub
                              End If
                           Else
                              ' Set the item position to ahead of the field label item
                              rowIndexToInsertAt = fieldValueFieldLabel.ItemIndex() + 1
                              cellToInsertInto = fieldValueFieldLabel.FindNearestCell
                           End If

                           If IsNothing(cellToInsertInto) Then
                              errorInfo.Success = False
                              Exit Sub
                           End If

                           ' insert all the filter html here

                           Dim sFilterName As String
                           Dim sSLButtonNameWithQualifiers As String

                           ' The same generated name is used for the GEN:Button tag and for the
                           ' capture target, so the two always refer to one button.
                           sFilterName = [record].ParentPage.GetAutoGeneratedFilterButtonName(filter.FieldName)
                           ' The control name used by FindControl has its record prefix joined
                           ' with "$" under ASP.NET 2.0 and with ":" under 1.x. A wrong separator
                           ' makes the enter-key capture miss the button.
                           If GalvaVik.Designer.DesignerApplicationSettings.Current.FrameworkVersion = GalvaVik.Designer.DesignerSettings.WhichFrameworkVersion.v2_0 Then
                              sSLButtonNameWithQualifiers = [record].Name & "$" & sFilterName
                           Else
                              sSLButtonNameWithQualifiers = [record].Name & ":" & sFilterName
                           End If

                           ' These six items are inserted in this order: open div, capture begin,
                           ' field filter, capture end, button, close div. The capture tags must
                           ' wrap the field filter, so pressing Enter in it triggers the filter
                           ' button named in sSLButtonNameWithQualifiers.
                           Dim slDivFilter As New HTMLItem(Me, cellToInsertInto, "ISD" & NewID().ToString(), "DIV", True, "<div class=""columnHeaderFilterPadding"">")
                           cellToInsertInto.InsertItem(rowIndexToInsertAt, slDivFilter)
                           rowIndexToInsertAt = rowIndexToInsertAt + 1

                           Dim s_CallbackCapAbove As New HTMLItem(Me, cellToInsertInto, "ISD" & NewID().ToString(), "%=", _
                              True, "<%= SystemUtils.GenerateEnterKeyCaptureBeginTag(FindControl(""" & sSLButtonNameWithQualifiers & """)) %>")
                           cellToInsertInto.InsertItem(rowIndexToInsertAt, s_CallbackCapAbove)
                           rowIndexToInsertAt = rowIndexToInsertAt + 1

                           Dim GEN_FieldFilter As New HTMLItem(Me, cellToInsertInto, "ISD" & NewID().ToString(), "GEN:FIELDFILTER", True, _
                              "<GEN:FieldFilter Name=""" & filter.Name & """ />")
                           cellToInsertInto.InsertItem(rowIndexToInsertAt, GEN_FieldFilter)
                           rowIndexToInsertAt = rowIndexToInsertAt + 1

                           Dim s_EndCallbackCapAbove As New HTMLItem(Me, cellToInsertInto, "ISD" & NewID().ToString(), "%=", _
                              True, "<%= SystemUtils.GenerateEnterKeyCaptureEndTag(FindControl(""" & sSLButtonNameWithQualifiers & """)) %>")
                           cellToInsertInto.InsertItem(rowIndexToInsertAt, s_EndCallbackCapAbove)
                           rowIndexToInsertAt = rowIndexToInsertAt + 1

                           Dim GEN_Button As New HTMLItem(Me, cellToInsertInto, "ISD" & NewID().ToString(), "GEN:BUTTON", True, _
                              "<GEN:Button Name=""" & sFilterName & """ FILE=""../Shared/ThemeButton.html"" />")
                           cellToInsertInto.InsertItem(rowIndexToInsertAt, GEN_Button)
                           rowIndexToInsertAt = rowIndexToInsertAt + 1

                           Dim slDivFilterEnd As New HTMLItem(Me, cellToInsertInto, "ISD" & NewID().ToString(), "DIV", False, "</div>")
                           cellToInsertInto.InsertItem(rowIndexToInsertAt, slDivFilterEnd)
                           rowIndexToInsertAt = rowIndexToInsertAt + 1

                           ' filter.Item must point at the GEN:FieldFilter tag, because deletion
                           ' later finds the filter's cell through Item.ParentItem and deletes
                           ' this item.
                           filter.Item = GEN_FieldFilter
                           filter.AboveColumnFilterButtonName = sFilterName

                           cbfEdit.AddFilter(filter)

                        Case FilterInfo.FilterFormatType.AboveTable
                           errorInfo.Action = "inserting the above table filter"

                           ' This code depends on the thead and the tbody to be present and correct in
                           ' the design time html file.
                           Dim abovetableLabelCell As NestedHTMLItem = Nothing
                           Dim abovetableFilterCell As NestedHTMLItem = Nothing

                           Dim placeholderLabel As BaseItem = Nothing
                           Dim placeholderFilter As BaseItem = Nothing
                           Dim alreadyHasLabelAndFilter As Boolean = False

                           ' Both placeholders must exist to take the replace path. With only one
                           ' of them present, the filter is placed as if there were none.
                           placeholderLabel = FindGENItemByNamePrefix("PlaceholderLabel", [record])
                           placeholderFilter = FindGENItemByNamePrefix("PlaceholderFilter", [record])
                           If Not IsNothing(placeholderLabel) AndAlso _
                              Not IsNothing(placeholderFilter) Then
                              alreadyHasLabelAndFilter = True
                           End If

                           ' The placeholders sit in the first row of the table head, so their
                           ' cells are the first filter's cells.
                           If alreadyHasLabelAndFilter Then
                              ' The placeholderfilter and placeholderlabel already exists, in which case
                              ' this is the first filter in the filter list and we can simply merge that.
                              ' Getting the correct parent cell for filter insertion now that
                              ' we make sure that the filter is inserted into the first row of
                              ' the thead.

                              abovetableLabelCell = placeholderLabel.FindNearestCell
                              abovetableFilterCell = placeholderFilter.FindNearestCell
                           Else
                              ' This is not the first one in the filter list. So first we will find
                              ' a spot to insert the new filter and label cells at. We will try to find
                              ' the filter access table first. If it exists, then we will end up
                              ' inserting a new row next to it (no insertion if the special empty
                              ' row is present when the the filteraccess table exists).
                              ' Otherwise, we will try to insert new cells into the thead row.
                              '
                              ' In both cases of inserting the new filter label/field cells, we
                              ' need to handle the case of the edit row.
                              '
                              ' The way this inserting worked was that at compile time we
                              ' search to see if there are more than one filter, we are going to have
                              ' here.  This is because in our above table implementation
                              ' we can have a filter as 
                              ' if we can fit'determine how many above table filters. If it fits into
                              ' the existing number of cells, then we don't need to insert the rows
                              ' because grouping takes care of this.  If the number of rows and
                              ' columns don't allow for all the filters to fit into a grouped set
                              ' of cells(rows), then we need to insert the filters into new rows,
                              ' and insert a table level filter to group the filters and labels
                              ' into the column.
                              ' 
                              ' Before we didn't need to do this because the design always made
                              ' the grouping rows.  Because originally we always proposed to add the
                              ' data by adding and deleting the rows, with ITERATION 12, we no longer
                              ' need to support this, and the ability to group the filters.  However, since
                              ' the user can alter the number of rows, and the minimum required,
                              ' we need to check to see if there are enough cells, and properly
                              ' insert a new row if needed.
                              ' If there is an edit row, then during runTime when we add the RSItemList
                              ' ItemCount to the filter indices, this could have the affect of moving
                              ' the index into the edit row.  This doesn't happen otherwise since update
                              ' static optimization only puts this in for update pages.  This is why
                              ' all of the row insert functions handle the empty/edit row correctly
                              ' so that we can just use the primary filter row to perform all necessary
                              ' optimizations.  Following through with this, we already have a column
                              ' delete function that properly handles deleting a column if all of the
                              ' cells in the column are deleted (empty).  In this case, the first
                              ' N columns are the filters, and they will be deleted if for a row
                              ' there are no filter.  This takes care of making sure that we don't
                              ' optimize the row for a range of rows without filters.
                              ' All of the insert row/column and delete column functions use the same
                              ' algorithm.  They use the position of the corresponding FieldValue 
                              ' instead of just the xml parent.  This means that if there is no
                              ' corresponding FieldValue, then the first will be used because
                              ' the corresponding FieldValue should be an Add action.  This also
                              ' means that the behavior is exception based.  That is the only 
                              ' exception is that the filters won't fit into the existing number
                              ' of cells and rows.  In this case, the row is inserted, and all
                              ' cases without the row insertion remains unchanged.


                              If numTableColumns <= 1 Then
                                 ' can't fit any placeholderfilters in here.
                                 insertAsRange = True
                              ElseIf iTemp >= numTableColumns Then
                                 ' Every existing slot is taken, so placement restarts at the
                                 ' first column pair and insertAsRange makes the row cases below
                                 ' insert fresh rows rather than reuse the existing ones.
                                 iTemp = 0
                                 insertAsRange = True
                              Else
                                 insertAsRange = False
                              End If

                              If filterFieldLabelColumnIndices.Count > 0 AndAlso iTemp < filterFieldLabelColumnIndices.Count Then
                                 filterFieldLabelColumnIndex = filterFieldLabelColumnIndices.Item(iTemp)
                              End If
                              If filterColumnIndices.Count > 0 AndAlso iTemp < filterColumnIndices.Count Then
                                 filterColumnIndex = filterColumnIndices.Item(iTemp)
                              End If
                              ' Moves to the next column pair so each later above-table filter in
                              ' this pass lands one slot to the right. For example, with 3 slots
                              ' and iTemp starting at 1, the filters use slots 1 and 2, and the
                              ' third wraps to 0.
                              iTemp = iTemp + 1

                              ' Now we know where to insert the filter and fieldlabel cells

                              ' First determine where to insert the filters.  They should be
                              ' inserted after the last FilterAccess table if a filter access
                              ' table already exists.  However, due to the current designer design
                              ' the user could also delete the filter access table.  In that case
                              ' the filters should be inserted between the Title table and the FieldValue
                              ' table.
                              Dim lastFilterRowIndex As Integer = primaryFilterHTMLTable.GetNumberOfRows() - 1
                              Dim lastFilterTag As BaseItem = FindLastFilterTagInPanel([record])
                              If Not IsNothing(lastFilterTag) Then
                                 Dim tab As BaseItem
                                 tab = lastFilterTag.FindNearestTable()
                                 If Not IsNothing(tab) Then
                                    lastFilterRowIndex = lastFilterTag.RowIndex()
                                 End If
                              End If
                              If lastFilterRowIndex < 0 Then lastFilterRowIndex = 0

                              Dim prevRowUpToChk As NestedHTMLItem = Nothing
                              Dim rowUpTo As NestedHTMLItem = Nothing
                              ' The label row is the row just above the last filter row. When the
                              ' last filter row is row 0 the index is clamped, and the label and
                              ' the filter row are the same row.
                              Dim prevHTMLTableIndex As Integer = lastFilterRowIndex - 1
                              If prevHTMLTableIndex < 0 Then
                                 prevHTMLTableIndex = 0
                              End If

                              primaryFilterHTMLTable.FindRowByIndex(prevHTMLTableIndex, prevRowUpToChk, False)
                              primaryFilterHTMLTable.FindRowByIndex(lastFilterRowIndex, rowUpTo, False)
                              If IsNothing(rowUpTo) Then
                                 errorInfo.Success = False
                                 Exit Sub
                              End If
                              'now that the rows are optimized based on MIN_NUMBER_OF_COLUMNS
                              ' filter placement is no longer contingent on DPT sync status
                              ' thus no need to check for this logic.

                              Dim newLabelRow As NestedHTMLItem = Nothing
                              Dim newFilterRow As NestedHTMLItem = Nothing

                              ' Every case must set both abovetableLabelCell and
                              ' abovetableFilterCell. If either is missing, no label or filter is
                              ' written for this filter.
                              Select Case [record].FilterFormat()
                                 Case RecordInfo.FilterOrientationType.AboveAndBelowHorizontal
                                    errorInfo.Action = "inserting the above table label-on-top horizontal filter"
                                    Dim cLastColIndex As Integer
                                    ' The new column goes after the last column that every row
                                    ' has, so the label and the filter land at cLastColIndex + 1
                                    ' in the label row and the filter row respectively.
                                    cLastColIndex = primaryFilterHTMLTable.GetMinimumNumberOfColumns() - 1
                                    primaryFilterHTMLTable.FindRowByIndex(prevHTMLTableIndex, newLabelRow, False)
                                    primaryFilterHTMLTable.FindRowByIndex(lastFilterRowIndex, newFilterRow, False)
                                    If primaryFilterHTMLTable.InsertColumn(cLastColIndex, True, False) Then
                                       'Try inserting a column, at the end of the table
                                       ' after the actual insert if successful then
                                       newLabelRow.FindColumnByIndex(cLastColIndex + 1, abovetableLabelCell, False)
                                    End If

                                    newFilterRow.FindColumnByIndex(cLastColIndex + 1, abovetableFilterCell, False)

                                    Exit Select

                                 Case RecordInfo.FilterOrientationType.AboveAndBelowVertical
                                    errorInfo.Action = "inserting the above table label-on-top filter"

                                    ' When a free slot exists, the existing label and filter rows
                                    ' are reused at the chosen columns. Otherwise new rows are
                                    ' inserted at the positions of those rows.
                                    If insertAsRange Then
                                       newLabelRow = primaryFilterHTMLTable.InsertRow(prevRowUpToChk.ItemIndex, True, True)
                                    Else
                                       newLabelRow = prevRowUpToChk
                                    End If
                                    primaryFilterHTMLTable.AddItem(newLabelRow)
                                    If insertAsRange Then
                                       newFilterRow = primaryFilterHTMLTable.InsertRow(rowUpTo.ItemIndex, True, True)
                                    Else
                                       newFilterRow = rowUpTo
                                    End If
                                    primaryFilterHTMLTable.AddItem(newFilterRow)

                                    newLabelRow.FindColumnByIndex(filterFieldLabelColumnIndex, abovetableLabelCell, False)
                                    newFilterRow.FindColumnByIndex(filterColumnIndex, abovetableFilterCell, False)

                                    Exit Select

                                 Case RecordInfo.FilterOrientationType.SideBySide
                                    errorInfo.Action = "inserting the above table label-on-side filter"

                                    If insertAsRange Then
                                       newLabelRow = primaryFilterHTMLTable.InsertRow(rowUpTo.ItemIndex, True, True)
                                    Else
                                       newLabelRow = rowUpTo
                                    End If
                                    ' Label-on-side and single-cell layouts keep label and filter
                                    ' in one row. They are told apart only by
                                    ' filterFieldLabelColumnIndex and filterColumnIndex.
                                    newFilterRow = newLabelRow

                                    newLabelRow.FindColumnByIndex(filterFieldLabelColumnIndex, abovetableLabelCell, False)
                                    newFilterRow.FindColumnByIndex(filterColumnIndex, abovetableFilterCell, False)

                                    Exit Select

                                 Case RecordInfo.FilterOrientationType.SingleCell
                                    errorInfo.Action = "inserting the above table single-cell filter"

                                    If insertAsRange Then
                                       newLabelRow = primaryFilterHTMLTable.InsertRow(rowUpTo.ItemIndex, True, True)
                                    Else
                                       newLabelRow = rowUpTo
                                    End If
                                    newFilterRow = newLabelRow

                                    newLabelRow.FindColumnByIndex(filterFieldLabelColumnIndex, abovetableLabelCell, False)
                                    newFilterRow.FindColumnByIndex(filterColumnIndex, abovetableFilterCell, False)

                              End Select 'End Select case Filter.FilterFormat()
                           End If 'End Placeholder if condition

                           'now check is abovetableLabelCell an Filteraccess is valid to write the labels and fields
                           If Not IsNothing(abovetableLabelCell) AndAlso Not IsNothing(abovetableFilterCell) Then

                              ' The generated label name is registered in the master dictionary as
                              ' well as the CBF editor.
                              Dim aboveTableLabelName As String = [record].ParentPage.GetAutoGeneratedFieldLabelName(filter.FieldName)
                              Dim newFieldLabel As New HTMLItem(Me, abovetableLabelCell, "ISD" & NewID().ToString(), "GEN:FIELDLABEL", True, _
                                 "<GEN:FieldLabel Name=""" & aboveTableLabelName & """ />")
                              Dim newFieldLabelInfo As FieldLabelInfo
                              newFieldLabelInfo = New FieldLabelInfo(aboveTableLabelName, newFieldLabel, 0, False)
                              newFieldLabelInfo.TableAlias = filter.TableAlias
                              newFieldLabelInfo.FieldName = filter.FieldName

                              ' we need to add this auto gen name to master dict.
                              cbfEdit.AddFieldLabel(newFieldLabelInfo)
                              GetPageInfo().AddToMasterDictionary(aboveTableLabelName, False)

                              Dim afilterName As String = filter.Name()

                              Dim newFilter As New HTMLItem(Me, abovetableFilterCell, "ISD" & NewID().ToString(), "GEN:FIELDFILTER", True, _
                                 "<GEN:FieldFilter Name=""" & afilterName & """ />")
                              filter.Item = newFilter

                              ' Each new item is inserted at its placeholder's current index, so
                              ' it takes the placeholder's position. The placeholders are deleted
                              ' only after both inserts, while their ItemIndex values are still
                              ' valid.
                              If alreadyHasLabelAndFilter Then
                                 ' Now insert it after the first occurance of the filtergroup label
                                 ' and just before anything after it.
                                 abovetableLabelCell.InsertItem(placeholderLabel.ItemIndex, newFieldLabel)
                                 abovetableFilterCell.InsertItem(placeholderFilter.ItemIndex, newFilter)
                                 newFieldLabel.IsDirty = True
                                 newFilter.IsDirty = True
                                 placeholderLabel.Delete()
                                 placeholderFilter.Delete()
                              End If

                              'do inserting despite happy or unhappy boudary case 
                              bInsertedAFilter = True
                           End If 'IF condition for cell label and filter insertions
                     End Select
                  End If

               End If

               filterIndex = filterIndex + 1
            Loop While filterIndex <= 999999


            ' Scrolling is requested only when an above-table filter actually got its label and
            ' filter cells.
            If bInsertedAFilter = True Then
               _scrollIntoView = True
               _scrollIntoViewFlag = True
            End If
         Catch e As Exception
            ' Any exception marks the pass as failed. HTML items already inserted for earlier
            ' filters stay in place.
            HandleException(e)
            errorInfo.Success = False
         End Try
      End Sub

      ''' ----------------------------------
      ''' <summary>
      ''' Do the processing after the deletion of the filters have been done.
      ''' </summary>
      ''' <param name="cbfEdit">the CBFEditor object to add the filters to</param>
      ''' <param name="errorInfo">the ErrorInformation object to record any errors in</param>
      ''' ----------------------------------
      Private Sub DeleteFiltersFinishProcessing(ByVal [record] As RecordInfo, _
              ByVal cbfEdit As CBFEditor, _
              ByVal errorInfo As ErrorInformation)
         Try
            errorInfo.Action = "searching for filters HTML table"

            Dim primaryFilterHTMLTable As NestedHTMLItem = DeterminePrimaryHTMLTableForRecord([record])
            Dim bInsertedAFilter As Boolean = False
            If IsNothing(primaryFilterHTMLTable) Then
               errorInfo.Success = False
               Exit Sub
            End If

            Dim aboveTableFilter As FilterInfo = Nothing
            Dim index As Integer = 0
            Do
               Dim filter As FilterInfo = [record].GetFilter(index)
               If IsNothing(filter) Then
                  Exit Do
               End If
               ' Only the first above-table filter in the list decides. If that filter is being
               ' deleted, it alone gets placeholders put back. If it is kept, no above-table
               ' filter is turned into a placeholder.
               If filter.Format = FilterInfo.FilterFormatType.AboveTable Then
                  If filter.GetActionType = BaseInfo.ActionType.Delete Then
                     aboveTableFilter = filter
                     Exit Do
                  Else
                     ' If there is an above table filter that doesn't get deleted
                     ' (because it has a create action for example), then no
                     ' above table filters should be deleted.
                     aboveTableFilter = Nothing
                     Exit Do
                  End If
               End If
               index = index + 1
            Loop While index <= 999999

            ' First we find out how many filters we will end up deleting.
            Dim numFilterToDelete As Integer = 0

            index = 0
            Do
               Dim filter As FilterInfo
               filter = [record].GetFilter(index)
               If IsNothing(filter) Then
                  Exit Do
               Else
                  errorInfo.Action = "deleting the filter"
                  errorInfo.TableName = filter.TableAlias
                  errorInfo.FieldName = filter.FieldName

                  ' Placeholder filters and filters without an HTML item are skipped, so a
                  ' placeholder left by an earlier deletion is never removed again.
                  If filter.GetActionType = BaseInfo.ActionType.Delete AndAlso _
                        Not filter.Name.StartsWith("PlaceholderFilter") AndAlso _
                        Not IsNothing(filter.Item) Then

                     'First get the filter Item's parent
                     Dim filterItemParent As BaseItem
                     ' The parent is read before any deletion so it still refers to the cell that
                     ' held the filter.
                     filterItemParent = filter.Item.ParentItem
                     Dim newFilterItem As HTMLItem = Nothing
                     Dim newLabelItem As HTMLItem = Nothing

                     If filter Is aboveTableFilter Then
                        Dim aboveTableFilterName As String
                        aboveTableFilterName = [record].ParentPage.GetTemporaryAutoGeneratedName("PlaceholderFilter")
                        ' The placeholder is built under the deleted filter's parent cell before
                        ' filter.Item.Delete runs further down, so the cell keeps an item where
                        ' the filter was.
                        newFilterItem = New HTMLItem(Me, filter.Item.ParentItem, "ISD" & NewID.ToString(), _
                           "GEN:FIELDFILTER", True, "<GEN:FieldFilter Name=""" & aboveTableFilterName & """ />")
                     End If

                     If filter.Format = FilterInfo.FilterFormatType.AboveTable Then
                        If filter Is aboveTableFilter Then
                           ' The corresponding field label is inside the TitleRow, so try to find it
                           ' there. Cannot search the entire record or panel for it because multiple
                           ' field labels might have the same name (in different tables). We will only
                           ' delete the corresponding FieldLabel in the TitleRow table.
                           Dim tableAlias As String = filter.TableAlias
                           Dim fieldName As String = filter.FieldName
                           GetTableName(filter.Name, tableAlias)
                           GetFieldName(filter.Name, fieldName)

                           Dim titleRowFieldLabelCorrespondingToFilter As BaseItem
                           titleRowFieldLabelCorrespondingToFilter = FindCorrespondingFilterFieldLabel([record], filter.Item, _
                                tableAlias, fieldName)
                           If Not IsNothing(titleRowFieldLabelCorrespondingToFilter) Then
                              If filter Is aboveTableFilter Then
                                 Dim aboveTableFieldLabelName As String
                                 aboveTableFieldLabelName = [record].ParentPage.GetTemporaryAutoGeneratedName("PlaceholderLabel")
                                 ' The label placeholder is created in the title-row label's
                                 ' parent before that label is deleted below, so the next first
                                 ' above-table filter can replace both placeholders.
                                 newLabelItem = New HTMLItem(Me, titleRowFieldLabelCorrespondingToFilter.ParentItem, _
                                   "ISD" & NewID.ToString(), _
                                   "GEN:FIELDLABEL", True, _
                                   "<GEN:FieldLabel Name=""" & aboveTableFieldLabelName & """ />")

                              End If
                              ' Only the label found beside this filter is deleted, not every
                              ' label with the same name.
                              titleRowFieldLabelCorrespondingToFilter.Delete()
                           End If

                           filter.Item.Delete()

                           'Now delete the FileId markers from both these items
                           If filter Is aboveTableFilter Then
                              If Not IsNothing(newLabelItem) Then
                                 ' The new placeholders are stripped of all markers.
                                 newLabelItem.DeleteAllMarkers()
                              End If
                              If Not IsNothing(newFilterItem) Then
                                 newFilterItem.DeleteAllMarkers()
                              End If
                           End If

                           errorInfo.Action = "deleting the filter XML"
                           cbfEdit.DeleteFilter(filter)
                        Else
                           ' Filters that are not the governing above-table filter are only
                           ' selected and counted, not removed here.
                           filter.Item.Selected = True
                           numFilterToDelete = numFilterToDelete + 1
                        End If 'IF Above table Filter
                     Else
                        ' Select all the other filters because they aren't "truly" deleted
                        ' and may come up later when doing filter insertions

                        filter.Item.Selected = True
                        numFilterToDelete = numFilterToDelete + 1
                     End If
                  End If
               End If


               index = index + 1
            Loop While index <= 999999

            If bInsertedAFilter = True Then
               _scrollIntoView = True
               _scrollIntoViewFlag = False
            End If
         Catch e As Exception
            HandleException(e)
            errorInfo.Success = False
         End Try
      End Sub

      ''' <summary>
      ''' Aligns a totals row with its field value row. The first totals cell spans the columns that
      ''' hold no field value start tag, and those cells are removed. That cell's class is set to
      ''' totals_cell.
      ''' </summary>
      Private Sub FixupTotalsColspanAndClass(ByVal totalRow As BaseItem, ByVal fieldValueRow As BaseItem)

         Dim value As BaseItem
         Dim labelCell As BaseItem
         Dim startTag As BaseItem
         Dim idealColspan As Integer

         'validate inputs
         If IsNothing(totalRow) Then Exit Sub
         If IsNothing(fieldValueRow) Then Exit Sub

         ' Columns 0, 1 and 2 of the field value row are inspected. The same variables are then
         ' reused for the totals row's columns 0, 1 and 2 below.
         If fieldValueRow.FindColumnByIndex(0, labelCell, False) AndAlso _
               fieldValueRow.FindColumnByIndex(1, value, False) AndAlso _
               fieldValueRow.FindColumnByIndex(2, startTag, False) Then

            idealColspan = 1

            ' A column with no GEN:FieldValue start tag holds only filler, so the totals label
            ' cell absorbs it. For example, if columns 1 and 2 both lack start tags, idealColspan
            ' is 3; if only one does, it is 2.
            If value.GetNumberOfGENFieldValueStartTags() = 0 Then
               ' The total column just contains the end tag
               idealColspan += 1
            End If
            If startTag.GetNumberOfGENFieldValueStartTags() = 0 Then
               ' The total column contains just the end tag and one filler item
               ' (either starttag or endtag depending on the calc field).
               idealColspan += 1
            End If

            If idealColspan > 1 AndAlso _
                   totalRow.FindColumnByIndex(0, labelCell, False) AndAlso _
                     totalRow.FindColumnByIndex(1, value, False) AndAlso _
                     totalRow.FindColumnByIndex(2, startTag, False) Then

               ' Make sure that the corresponding totals column's colspan and class is set properly.
               Dim labelItem As HTMLItem = labelCell
               ' Columns are deleted only when the colspan changes. A second call finds the
               ' colspan already correct and deletes nothing, so filler cells are not removed
               ' twice.
               If labelItem("COLSPAN") <> idealColspan.ToString() Then
                  ' This ensures that during deletion of the FieldValue, the colspan
                  ' doesn't increase and the extra filler items are not duplicated.
                  labelItem.ReplaceAttribute("COLSPAN", idealColspan.ToString())
                  value.Delete()
                  ' Column 2 is removed only when the span reaches 3. With a span of 2, only the
                  ' cell at index 1 is removed, even when it was column 2 that lacked start tags.
                  If idealColspan > 2 Then
                     startTag.Delete()
                  End If
               End If
               ' The class is forced only on the path where idealColspan > 1 and the totals row
               ' has three columns. Otherwise the totals row is left untouched.
               Dim correctClass As String = "totals_cell"
               If labelItem("class") <> correctClass Then
                  labelItem.ReplaceAttribute("class", correctClass)
               End If
            End If
         End If
      End Sub

   End Class
End Namespace
