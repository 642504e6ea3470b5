' Adds and removes the HTML for a record panel's page totals and grand totals, and finds the
' field-value and filter field-label tags that match a given table and field. The insert routine
' handles all page totals first and then all grand totals. For each total that needs binding it
' calls cbfEdit. For each new total it builds a totals row wrapped in GEN:Group tags, with a
' caption in the first column and a GEN:FieldStatistic under the matching field-value column. The
' delete routine removes totals marked for deletion; once none remain, it also removes the
' caption, the emptied row and its group tags. Both routines write progress and failure into the
' ErrorInformation they receive.
Imports System.Web.UI
Imports System.Text.RegularExpressions
Imports GalvaVik.Designer
Imports GalvaVik.Design.SharedUtils
Imports GalvaVik.Design.SharedFileNames
Imports GalvaVik.DesignerUI

Namespace DesignerUI.PageBuilder

    Partial Public Class HTMLEditor
        Inherits HTMLUpdator

#Region "Global Variables"

        ' Stores HTML elements based on the XML cbfID
        ' Storage:  Key = XML <CBF> tag ID
        '           Value = corresponding Item object

#End Region

#Region "Pseudo-asp tag processing"

#Region "Totals"

        ''' <summary>
        ''' Inserts markup for a record's totals. The page-total loop runs before the grand-total
        ''' loop, so a page-total row created in the first loop can become the anchor the
        ''' grand-total row is built from. A failure on a single total sets errorInfo.Success to
        ''' False but does not stop the loop; only a missing primary table or an exception ends the
        ''' routine early.
        ''' </summary>
        Private Sub InsertTotalsFinishProcessing(ByVal record As RecordInfo, ByVal cbfEdit As CBFEditor, _
                                                 ByVal errorInfo As ErrorInformation)
            Try
                ' errorInfo.Action is set before each stage, so the text left in it names the
                ' stage that was reached when Success was set to False.
                errorInfo.Action = "searching for totals HTML table"
                ' Totals rows can only be placed in the record's primary table, so without one the
                ' whole call fails before any total is looked at.
                Dim nestedTable As NestedHTMLItem = DeterminePrimaryHTMLTableForRecord(record)
                Dim result As Boolean = False

                If IsNothing(nestedTable) Then
                    errorInfo.Success = False
                    Exit Sub
                End If

                errorInfo.Action = "searching for last page total"
                ' Get Text for Page Total Field
                Dim textPageTotal As String = _
                    GalvaVik.Designer.X.ResourceHelper.BuildResourceExpression("Txt:PageTotal", New Hashtable())
                Dim textGrandTotal As String = _
                    GalvaVik.Designer.X.ResourceHelper.BuildResourceExpression("Txt:GrandTotal", New Hashtable())

                ' The last existing page-total and grand-total tags and their rows are looked up
                ' once here. The loops update these variables as they create tags, so later totals
                ' reuse the same row instead of adding another one.
                Dim lastPageTotalTag As BaseItem = FindLastPageTotalTagInPanel(record)

                Dim lastPageTotalRow As BaseItem = Nothing
                If Not IsNothing(lastPageTotalTag) Then
                    lastPageTotalRow = lastPageTotalTag.FindNearestRow()
                End If

                Dim lastGrandTotalTag As BaseItem = FindLastGrandTotalTagInPanel(record)

                Dim lastGrandTotalRow As BaseItem = Nothing
                If Not IsNothing(lastGrandTotalTag) Then
                    lastGrandTotalRow = lastGrandTotalTag.FindNearestRow()
                End If

                Dim k As Integer
                ' Page totals are read by index until GetPageTotal returns Nothing; the 999999
                ' bound only caps the loop.
                For k = 0 To 999999
                    Dim pageTotal As PageTotalInfo = record.GetPageTotal(k)
                    If IsNothing(pageTotal) Then Exit For

                    errorInfo.Action = "inserting the page total"
                    ' Table and field names are copied into errorInfo before the blank checks, so
                    ' any later failure for this total is reported with its names.
                    errorInfo.TableName = pageTotal.TableAlias
                    errorInfo.FieldName = pageTotal.FieldName
                    ' A total missing its table alias or its field name is skipped without
                    ' changing Success and without any binding.
                    If pageTotal.TableAlias = "" Then Continue For
                    If pageTotal.FieldName = "" Then Continue For

                    ' Binding through cbfEdit depends only on NeedsBinding, not on the action
                    ' type, so it still runs when the HTML work below is skipped or fails.
                    If pageTotal.NeedsBinding Then
                        errorInfo.Action = "inserting the page total XML"
                        cbfEdit.AddPageTotal(pageTotal)
                    End If

                    ' Only totals whose action type is Create get new markup; other action types
                    ' stop after the binding step.
                    If pageTotal.GetActionType() = BaseInfo.ActionType.Create Then
                        errorInfo.Action = "inserting the page total HTML"
                        ' don't insert the GEN:FieldStatistic if the record panel already has
                        ' a FieldStatistic with matching table name, field name and scope
                        Dim existingTotal As BaseItem = _
                            FindCorrespondingTotal(record, pageTotal.TableAlias, pageTotal.FieldName, True)
                        ' FindCorrespondingTotal gets True here and False in the grand-total loop,
                        ' which selects the scope the comment above refers to; a match skips the
                        ' total without marking failure.
                        If Not IsNothing(existingTotal) Then Continue For

                        ' if the record doesn't have a matching GEN:FieldValue, don't
                        ' even try to insert the total
                        Dim fieldValuePanel As BaseItem = FindCorrespondingFieldValue(record, _
                            pageTotal.TableAlias, pageTotal.FieldName)

                        ' The matching field value supplies the column for the statistic, so a
                        ' total with no field value in this panel counts as a failure rather than
                        ' a silent skip.
                        If IsNothing(fieldValuePanel) Then
                            errorInfo.Success = False
                            Continue For
                        End If

                        ' The last field-value tag marks the body row that a new totals row is
                        ' built from, and its row is later passed to FixupTotalsColspanAndClass.
                        Dim lastFieldValue As BaseItem = FindLastFieldValueTagInPanel(record)

                        Dim lastFieldValueRow As BaseItem = Nothing
                        If Not IsNothing(lastFieldValue) Then
                            lastFieldValueRow = lastFieldValue.FindNearestRow()
                        End If

                        Dim newPageTotal As HTMLItem
                        Dim totalColumn As BaseItem
                        ' A new totals row is created only when the panel has no page-total tag
                        ' yet; otherwise the row holding the last page-total tag is reused.
                        If IsNothing(lastPageTotalTag) Then
                            ' check if we can insert the total
                            If IsNothing(lastFieldValue) Then
                                errorInfo.Success = False
                            Else
                                ' insert the page total row
                                lastPageTotalRow = nestedTable.InsertRow(lastFieldValueRow.ItemIndex, True, True)

                                ' With no grand-total row, the page-total row is appended as the
                                ' table's last child. Otherwise it goes two slots before the
                                ' grand-total row; for example, a grand-total row at index 7 puts
                                ' the page-total row at index 5.
                                If IsNothing(lastGrandTotalRow) Then
                                    nestedTable.InsertItem(nestedTable.GetNumberOfChildren, lastPageTotalRow)
                                Else
                                    nestedTable.InsertItem(lastGrandTotalRow.ItemIndex - 2, lastPageTotalRow)
                                End If

                                ' insert a GEN:GROUP around the page total row
                                Dim tablePrefix As String = _
                                    record.ParentPage.GetAutoGeneratedPageTotalGroupName(record.TableAlias)
                                ' Each generated tag gets a fresh NewID value with the prefix
                                ' shown, and the group name comes from the parent page's naming
                                ' for the record's table alias.
                                Dim startGROUPTag As New HTMLItem(Me, nestedTable, "ISD" & NewID().ToString(), "GEN:GROUP", True, _
                                    "<GEN:Group Name=""" & tablePrefix & """>")

                                Dim endGROUPTag As New HTMLItem(Me, nestedTable, "ISD" & NewID().ToString(), "GEN:GROUP", False, _
                                              "</GEN:Group>")

                                ' The closing group tag is inserted after the row first, then the
                                ' opening tag at the row's own index. This pushes the row down one
                                ' slot so it sits between the two tags.
                                nestedTable.InsertItem(lastPageTotalRow.ItemIndex + 1, _
                                                       endGROUPTag)

                                nestedTable.InsertItem(lastPageTotalRow.ItemIndex, _
                                                       startGROUPTag)

                                ' The new row's colspans and class are adjusted against the last
                                ' field-value row before any cell is filled.
                                FixupTotalsColspanAndClass(lastPageTotalRow, lastFieldValueRow)

                                totalColumn = Nothing
                                If Not IsNothing(lastPageTotalRow) Then
                                    ' Column 0 receives the caption. When FindColumnByIndex
                                    ' returns False, no caption and no compositor are added, but
                                    ' the statistic below is still attempted.
                                    If lastPageTotalRow.FindColumnByIndex(0, totalColumn, True) Then
                                        ' insert the GEN:TEXT tag into the first column with the text caption
                                        Dim fieldNamePrefix As String = _
                                            record.ParentPage.GetAutoGeneratedPageTotalHeaderName(pageTotal.TableAlias)
                                        Dim newTotalText As HTMLItem = New HTMLItem(Me, totalColumn, "ISD" & NewID().ToString(), "GEN:TEXT", True, _
                                            "<GEN:Text Name=""" & fieldNamePrefix & """ />")
                                        Dim totalTextColumn As HTMLItem = CType(totalColumn, HTMLItem)

                                        ' Add fieldName to componentBinding if it already exists, do nothing; if it does not exist, create default attributes for it.
                                        If Not _componentBinding.IsCompositorExisting(fieldNamePrefix) Then
                                            Dim attrGroupText As New ComponentDefinitions.ComponentAttributeGroup(Nothing)
                                            attrGroupText.CreateOrUpdateAttribute("Name", fieldNamePrefix)
                                            attrGroupText.CreateOrUpdateAttribute("Type", "Label")
                                            attrGroupText.CreateOrUpdatePassthroughAttribute("Text", "Txt:PageTotal", 0)
                                            _componentBinding.AddCompositor(fieldNamePrefix, attrGroupText)
                                        End If

                                    End If
                                End If
                            End If
                        Else
                            ' An existing page-total tag means its row is reused as is; no row,
                            ' group tags or caption are created on this path.
                            lastPageTotalRow = lastPageTotalTag.FindNearestRow()
                        End If

                        ' insert GEN:FIELDSTATISTIC in the matching column
                        Dim tdColumnIndex As Integer = fieldValuePanel.ColumnIndex
                        Dim totalsPanel As NestedHTMLItem = Nothing

                        ' lastPageTotalRow is still Nothing when no row could be created (no
                        ' field-value tag in the panel); that case, or a missing column, fails
                        ' this total without adding markup.
                        If Not IsNothing(lastPageTotalRow) Then
                            If lastPageTotalRow.FindColumnByIndex(tdColumnIndex, totalsPanel, True) Then
                                Dim info As PageInfo = GetPageInfo()
                                newPageTotal = New HTMLItem(Me, totalsPanel, "ISD" & NewID().ToString(), "GEN:FIELDSTATISTIC", True, _
                                    "<GEN:FieldStatistic Name=""" & pageTotal.Name & _
                                    """ Scope=""CurrentPage"" />")
                                ' Storing the new tag here makes later page totals reuse this row.
                                ' It also makes the grand-total loop below build its row from this
                                ' one.
                                lastPageTotalTag = newPageTotal
                                ' result records that at least one statistic was placed, which
                                ' decides whether scrolling is requested at the end.
                                result = True
                            Else
                                errorInfo.Success = False
                            End If
                        Else
                            errorInfo.Success = False
                        End If
                    End If
                Next

                ' Grand totals repeat the page-total steps, but with a separate row and group
                ' name, the Txt:GrandTotal caption and Scope AllPages.
                For k = 0 To 999999
                    Dim grandTotal As GrandTotalInfo = record.GetGrandTotal(k)
                    If IsNothing(grandTotal) Then Exit For

                    errorInfo.Action = "inserting the grand total"
                    errorInfo.TableName = grandTotal.TableAlias
                    errorInfo.FieldName = grandTotal.FieldName
                    If grandTotal.TableAlias = "" Then Continue For
                    If grandTotal.FieldName = "" Then Continue For

                    If grandTotal.NeedsBinding Then
                        errorInfo.Action = "inserting the grand total XML"
                        cbfEdit.AddGrandTotal(grandTotal)
                    End If

                    If grandTotal.GetActionType() = BaseInfo.ActionType.Create Then
                        ' don't insert the GEN:FieldStatistic if the record panel already has
                        ' a FieldStatistic with matching table name, field name and scope

                        Dim existingTotal As BaseItem = _
                            FindCorrespondingTotal(record, grandTotal.TableAlias, grandTotal.FieldName, False)

                        ' An existing grand total with the same table and field is skipped without
                        ' marking failure, just as for page totals.
                        If Not IsNothing(existingTotal) Then Continue For

                        Dim lastFieldValue As BaseItem
                        Dim fieldValuePanel As BaseItem = FindCorrespondingFieldValue(record, grandTotal.TableAlias, grandTotal.FieldName)

                        If IsNothing(fieldValuePanel) Then
                            errorInfo.Success = False
                            Continue For
                        End If

                        ' The last field-value row is kept separately because
                        ' FixupTotalsColspanAndClass still takes it, even when the anchor chosen
                        ' below is the page-total tag.
                        Dim lastFieldValueTag As BaseItem = FindLastFieldValueTagInPanel(record)
                        Dim lastFieldValueRow As BaseItem = Nothing

                        If Not IsNothing(lastFieldValueTag) Then
                            lastFieldValueRow = lastFieldValueTag.FindNearestRow()
                        End If

                        'If there is no Page Total Tag, Find the last Field Value
                        If IsNothing(lastPageTotalTag) Then
                            lastFieldValue = lastFieldValueTag
                        Else
                            'Else find the last Page Total Tag row
                            lastFieldValue = lastPageTotalTag
                        End If

                        'insert the total into nestedtable and tags

                        Dim newPageTotal As HTMLItem
                        Dim totalColumn As BaseItem
                        ' Only a grand total processed while no grand-total tag exists creates the
                        ' row; later ones find it through lastGrandTotalTag.
                        If IsNothing(lastGrandTotalTag) Then
                            ' check if we can insert the total
                            If IsNothing(lastFieldValue) Then
                                errorInfo.Success = False
                            Else
                                Dim lastFieldValueRow2 As BaseItem = lastFieldValue.FindNearestRow()
                                ' insert the grand total row
                                lastGrandTotalRow = nestedTable.InsertRow(lastFieldValueRow2.ItemIndex, True, True)

                                ' In this branch the grand-total row is always appended as the
                                ' table's last child, which keeps it after any page-total row.
                                nestedTable.InsertItem(nestedTable.GetNumberOfChildren, lastGrandTotalRow)

                                ' insert a GEN:GROUP around the grand total row
                                Dim tablePrefix As String = _
                                    record.ParentPage.GetAutoGeneratedGrandTotalGroupName(record.TableAlias)

                                Dim startGROUPTag As New HTMLItem(Me, nestedTable, "ISD" & NewID().ToString(), "GEN:GROUP", True, _
                                    "<GEN:Group Name=""" & tablePrefix & """>")

                                Dim endGROUPTag As New HTMLItem(Me, nestedTable, "ISD" & NewID().ToString(), "GEN:GROUP", False, _
                                              "</GEN:Group>")

                                ' The same order as for page totals is used: the closing group tag
                                ' goes after the row first, then the opening tag at the row's
                                ' index, leaving the row between them.
                                nestedTable.InsertItem(lastGrandTotalRow.ItemIndex + 1, _
                                                       endGROUPTag)

                                nestedTable.InsertItem(lastGrandTotalRow.ItemIndex, _
                                                       startGROUPTag)

                                ' lastFieldValueRow is Nothing when the panel has no field-value
                                ' tag but the anchor came from a page-total tag; it is passed on
                                ' as is.
                                FixupTotalsColspanAndClass(lastGrandTotalRow, lastFieldValueRow)

                                totalColumn = Nothing
                                If Not IsNothing(lastGrandTotalRow) Then
                                    If lastGrandTotalRow.FindColumnByIndex(0, totalColumn, True) Then
                                        ' insert the GEN:TEXT tag into the first column with the text caption
                                        Dim fieldNamePrefix As String = _
                                            record.ParentPage.GetAutoGeneratedGrandTotalHeaderName(grandTotal.TableAlias)
                                        Dim newTotalText As HTMLItem = New HTMLItem(Me, totalColumn, "ISD" & NewID().ToString(), "GEN:TEXT", True, _
                                            "<GEN:Text Name=""" & fieldNamePrefix & """ />")
                                        Dim totalTextColumn As HTMLItem = CType(totalColumn, HTMLItem)

                                        ' Add fieldName to componentBinding if it already exists, do nothing; if it does not exist, create default attributes for it.
                                        If Not _componentBinding.IsCompositorExisting(fieldNamePrefix) Then
                                            Dim attrGroupText As New ComponentDefinitions.ComponentAttributeGroup(Nothing)
                                            attrGroupText.CreateOrUpdateAttribute("Name", fieldNamePrefix)
                                            attrGroupText.CreateOrUpdateAttribute("Type", "Label")
                                            attrGroupText.CreateOrUpdatePassthroughAttribute("Text", "Txt:GrandTotal", 0)
                                            _componentBinding.AddCompositor(fieldNamePrefix, attrGroupText)
                                        End If

                                    End If
                                End If
                            End If
                        Else
                            ' An existing grand-total tag means its row is reused, and no group
                            ' tags or caption are added.
                            lastGrandTotalRow = lastGrandTotalTag.FindNearestRow()
                        End If

                        ' insert GEN:FIELDSTATISTIC in the matching column
                        Dim tdColumnIndex As Integer = fieldValuePanel.ColumnIndex

                        Dim totalsPanel As NestedHTMLItem = Nothing

                        If Not IsNothing(lastGrandTotalRow) Then
                            If lastGrandTotalRow.FindColumnByIndex(tdColumnIndex, totalsPanel, True) Then
                                Dim info As PageInfo = GetPageInfo()
                                ' Scope AllPages marks this statistic as a grand total, while page
                                ' totals use CurrentPage; the same column-matching rule applies.
                                newPageTotal = New HTMLItem(Me, totalsPanel, "ISD" & NewID().ToString(), "GEN:FIELDSTATISTIC", True, _
                                    "<GEN:FieldStatistic Name=""" & grandTotal.Name & _
                                    """ Scope=""AllPages"" />")

                                ' Later grand totals in this loop reuse the row of this new tag.
                                lastGrandTotalTag = newPageTotal
                                result = True
                            Else
                                errorInfo.Success = False
                            End If
                        Else
                            errorInfo.Success = False
                        End If
                    End If
                Next

                ' Scrolling is requested only when at least one statistic was inserted in either
                ' loop: _scrollIntoView is set and _scrollIntoViewFlag is cleared together.
                If result Then
                    _scrollIntoView = True
                    _scrollIntoViewFlag = False
                End If

            Catch ex As System.Exception
                ' An exception is passed to HandleException and reported as failure. Nothing
                ' inserted before the exception is undone here.
                HandleException(ex)
                errorInfo.Success = False
            End Try
        End Sub

        ''' <summary>
        ''' Removes the markup of totals whose action type is Delete. Page totals are handled first,
        ''' then grand totals. For each kind, the caption, group tags and row are removed only after
        ''' the last total of that kind is gone. As in the insert routine, a missing primary table
        ''' fails the call immediately.
        ''' </summary>
        Private Sub DeleteTotalsFinishProcessing(ByVal record As RecordInfo, ByVal cbfEdit As CBFEditor, _
                                                 ByVal errorInfo As ErrorInformation)
            Try
                errorInfo.Action = "searching for totals HTML table"
                Dim nestedTable As NestedHTMLItem = DeterminePrimaryHTMLTableForRecord(record)

                If IsNothing(nestedTable) Then
                    errorInfo.Success = False
                    Exit Sub
                End If

                errorInfo.Action = "deleting the total"

                ' Get Text for Page Total Field
                Dim textPageTotal As String = _
                    GalvaVik.Designer.X.ResourceHelper.BuildResourceExpression("Txt:PageTotal", New Hashtable())
                ' These two resource expressions are the texts FindGENTextInPanel searches for
                ' when it locates the caption tags below.
                Dim textGrandTotal As String = _
                    GalvaVik.Designer.X.ResourceHelper.BuildResourceExpression("Txt:GrandTotal", New Hashtable())

                ' Ends up holding the row of the last page total the loop deletes. It stays
                ' Nothing when nothing was deleted, which skips all row cleanup.
                Dim firstPageTotalRow As BaseItem = Nothing

                Dim k As Integer
                For k = 0 To 999999
                    Dim pageTotal As PageTotalInfo = record.GetPageTotal(k)
                    If IsNothing(pageTotal) Then Exit For

                    errorInfo.Action = "deleting the page total"
                    errorInfo.TableName = pageTotal.TableAlias
                    errorInfo.FieldName = pageTotal.FieldName

                    ' Only totals marked Delete that still have an Item are removed. The row is
                    ' read before Delete so it is taken from the tag while the tag is still in
                    ' place.
                    If pageTotal.GetActionType() = BaseInfo.ActionType.Delete Then
                        If Not IsNothing(pageTotal.Item) Then
                            firstPageTotalRow = pageTotal.Item.FindNearestRow
                            Dim firstPageTotalParentItem As BaseItem = pageTotal.Item.ParentItem
                            pageTotal.Item.Delete()
                        End If
                    End If
                Next

                errorInfo.Action = "deleting the page total row"
                errorInfo.TableName = ""
                errorInfo.FieldName = ""

                ' Row cleanup runs only when three conditions hold: the record no longer needs
                ' page totals, a page total was deleted above, and FindLastPageTotalTagInPanel
                ' finds no remaining page-total tag.
                If record.NeedToAddPageTotals = False Then
                    ' if there is no longer a page total, then delete the page total row.
                    ' This covers the deletion of the last page total.
                    If Not IsNothing(firstPageTotalRow) Then
                        Dim lastPageTotalTag As BaseItem = FindLastPageTotalTagInPanel(record)
                        If IsNothing(lastPageTotalTag) Then
                            ' Delete Text: Page Total
                            Dim pageTotalGENText As BaseItem = FindGENTextInPanel(record, textPageTotal)
                            If Not IsNothing(pageTotalGENText) Then
                                Dim indexOfPageTotalGENText As Integer = pageTotalGENText.ItemIndex()
                                Dim nextItem As BaseItem = Nothing
                                ' The raw text node right after the caption is deleted only when
                                ' it is a TEXT item starting with a colon, so trailing colon text
                                ' goes together with the caption.
                                pageTotalGENText.ParentItem.FindItem(indexOfPageTotalGENText + 1, nextItem)
                                If Not IsNothing(nextItem) Then
                                    If nextItem.TagName = "TEXT" Then
                                        Dim rawTextItem As HTMLEditor.TextItem = CType(nextItem, TextItem)
                                        If rawTextItem.Text.StartsWith(":") Then rawTextItem.Delete()
                                    End If
                                End If
                                pageTotalGENText.Delete()
                            End If

                            ' Delete GEN:PageTotal => and delete GEN:GROUP
                            If firstPageTotalRow.AreAllChildrenEmpty(True) Then
                                ' Scans backward from the slot just before the row down to index 0
                                ' and deletes the nearest GEN:GROUP found. Slots FindItem cannot
                                ' resolve are stepped over.
                                Dim current As Integer = firstPageTotalRow.ItemIndex - 1
                                Dim neighbor As BaseItem

                                While (current >= 0)
                                    If firstPageTotalRow.ParentItem.FindItem(current, neighbor) Then
                                        If neighbor.TagName = "GEN:GROUP" Then
                                            neighbor.Delete()
                                            Exit While
                                        End If
                                    End If
                                    current = current - 1
                                End While

                                ' ItemIndex is read again after the backward deletion, so the
                                ' forward scan starts right after the row's current position. The
                                ' scan ends at the first unresolvable slot, at index 9999, or
                                ' after deleting the first GEN:GROUP.
                                current = firstPageTotalRow.ItemIndex + 1

                                While (current <= 9999)
                                    If Not firstPageTotalRow.ParentItem.FindItem(current, neighbor) Then
                                        Exit While
                                    Else
                                        If neighbor.TagName = "GEN:GROUP" Then
                                            neighbor.Delete()
                                            Exit While
                                        End If
                                    End If
                                    current = current + 1
                                End While

                                ' The row is deleted last, after both group-tag searches have used
                                ' its index and parent.
                                firstPageTotalRow.Delete()
                            End If
                        End If
                    End If
                End If

                ' Grand totals follow the same deletion steps as page totals; this variable
                ' likewise holds the row of the last grand total deleted, or Nothing.
                Dim firstGrandTotalRow As BaseItem = Nothing
                For k = 0 To 999999
                    Dim grandTotal As GrandTotalInfo = record.GetGrandTotal(k)
                    If IsNothing(grandTotal) Then Exit For

                    errorInfo.Action = "deleting the grand total"
                    errorInfo.TableName = grandTotal.TableAlias
                    errorInfo.FieldName = grandTotal.FieldName

                    If grandTotal.GetActionType() = BaseInfo.ActionType.Delete Then
                        If Not IsNothing(grandTotal.Item) Then
                            firstGrandTotalRow = grandTotal.Item.FindNearestRow
                            Dim firstGrandTotalParentItem As BaseItem = grandTotal.Item.ParentItem
                            grandTotal.Item.Delete()
                        End If
                    End If
                Next

                errorInfo.Action = "deleting the grand total row"
                errorInfo.TableName = ""
                errorInfo.FieldName = ""

                ' Cleanup needs all three: NeedToAddGrandTotals is False, a grand total was
                ' deleted, and no grand-total tag is left in the panel.
                If record.NeedToAddGrandTotals = False Then
                    ' if there is no longer a grand total, then delete the grand total row.
                    ' This covers the deletion of the last grand total.

                    If Not IsNothing(firstGrandTotalRow) Then
                        Dim lastGrandTotalTag As BaseItem = FindLastGrandTotalTagInPanel(record)
                        If IsNothing(lastGrandTotalTag) Then
                            'Delete Text: Grand Totals
                            Dim grandTotalGENText As BaseItem = FindGENTextInPanel(record, textGrandTotal)
                            If Not IsNothing(grandTotalGENText) Then
                                Dim indexOfGrandTotalGENText As Integer = grandTotalGENText.ItemIndex()

                                Dim nextItem As BaseItem = Nothing
                                ' A colon-prefixed TEXT item directly after the caption is removed
                                ' together with the caption, as for the page-total caption.
                                grandTotalGENText.ParentItem.FindItem(indexOfGrandTotalGENText + 1, nextItem)
                                If Not IsNothing(nextItem) Then
                                    If nextItem.TagName = "TEXT" Then
                                        Dim rawTextItem As HTMLEditor.TextItem = CType(nextItem, TextItem)
                                        If rawTextItem.Text.StartsWith(":") Then rawTextItem.Delete()
                                    End If
                                End If

                                grandTotalGENText.Delete()
                            End If

                            ' Delete GEN:GrandTotal => and delete GEN:GROUP
                            If firstGrandTotalRow.AreAllChildrenEmpty(True) Then
                                Dim current As Integer = firstGrandTotalRow.ItemIndex - 1
                                Dim neighbor As BaseItem

                                While (current >= 0)
                                    If firstGrandTotalRow.ParentItem.FindItem(current, neighbor) Then
                                        If neighbor.TagName = "GEN:GROUP" Then
                                            neighbor.Delete()
                                            Exit While
                                        End If
                                    End If
                                    current = current - 1
                                End While

                                ' The forward scan reads the row's index again after the backward
                                ' deletion and stops at the first missing slot, at 9999, or after
                                ' one GEN:GROUP deletion.
                                current = firstGrandTotalRow.ItemIndex + 1

                                While (current <= 9999)
                                    If Not firstGrandTotalRow.ParentItem.FindItem(current, neighbor) Then
                                        Exit While
                                    Else
                                        If neighbor.TagName = "GEN:GROUP" Then
                                            neighbor.Delete()
                                            Exit While
                                        End If
                                    End If
                                    current = current + 1
                                End While

                                firstGrandTotalRow.Delete()
                            End If
                        End If
                    End If
                End If

            Catch ex As System.Exception
                HandleException(ex)
                errorInfo.Success = False
            End Try
        End Sub
#End Region

#Region "Record Filters"

        ''' <summary>
        ''' Returns the first GEN:FIELDVALUE tag, in _lookupTable enumeration order, that is bound
        ''' to the given table and field and belongs to the panel's record panel. It returns Nothing
        ''' when the panel is Nothing or no tag matches. The insert routine uses the result's
        ''' ColumnIndex to place statistics.
        ''' </summary>
        Private Function FindCorrespondingFieldValue(ByVal panel As RecordInfo, ByVal tableName As String, ByVal fieldName As String) As HTMLItem
            If IsNothing(panel) Then Return Nothing

            Dim dictEntry As Object
            Dim cbfID As String
            Dim item As BaseItem
            Dim attrGroup As ComponentDefinitions.ComponentAttributeGroup
            Dim fieldValueItem As HTMLItem

            ' Every entry of _lookupTable is scanned. dictEntry is typed Object, so its Value is
            ' read late-bound and then cast to BaseItem.
            For Each dictEntry In _lookupTable

                item = CType(dictEntry.Value, BaseItem)

                If item.TagName = "GEN:FIELDVALUE" Then
                    fieldValueItem = CType(item, HTMLItem)
                    ' The NAME attribute is the key used to fetch the compositor; unnamed field
                    ' values and names without a compositor are skipped.
                    cbfID = fieldValueItem("NAME")
                    If cbfID = "" Then Continue For

                    attrGroup = PagePropertiesPageUtils.GetCompositor(Me.ComponentBinding, cbfID)
                    If IsNothing(attrGroup) Then Continue For
                    Dim tempTableName As String = ""
                    Dim tempFieldName As String = ""

                    ' Table and field each come from the first source present: passthrough Table,
                    ' then passthrough InternalUse:Table, then the plain attribute. For example, a
                    ' passthrough Table of Orders with a plain Table of Customers yields Orders.
                    If attrGroup.IsPassthroughAttributePresent("Table") Then
                        tempTableName = attrGroup.GetPassthroughAttribute("Table")
                    ElseIf attrGroup.IsPassthroughAttributePresent("InternalUse:Table") Then
                        tempTableName = attrGroup.GetPassthroughAttribute("InternalUse:Table")
                    ElseIf attrGroup.IsAttributePresent("Table") Then
                        tempTableName = attrGroup.GetAttribute("Table")
                    End If

                    If attrGroup.IsPassthroughAttributePresent("Field") Then
                        tempFieldName = attrGroup.GetPassthroughAttribute("Field")
                    ElseIf attrGroup.IsPassthroughAttributePresent("InternalUse:Field") Then
                        tempFieldName = attrGroup.GetPassthroughAttribute("InternalUse:Field")
                    ElseIf attrGroup.IsAttributePresent("Field") Then
                        tempFieldName = attrGroup.GetAttribute("Field")
                    End If

                    ' Both names must be equal, and RecordPanelID is compared by reference with
                    ' Is. A field with the same table and field names in another record panel is
                    ' therefore passed over.
                    If tempTableName = tableName AndAlso _
                       tempFieldName = fieldName Then
                        If fieldValueItem.RecordPanelID Is panel.Item.RecordPanelID Then
                            Return fieldValueItem
                        End If
                    End If
                End If

            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' This Function is created for filter, not for totals.
        ''' Based on a Given Filter FieldValue, Find a corresponding Filter
        ''' FieldLabel. 
        ''' </summary>
        Private Function FindCorrespondingFilterFieldLabel(ByVal panel As RecordInfo, ByVal fieldValue As HTMLItem, ByVal filterFormat As FilterInfo.FilterFormatType) As HTMLItem

            'find fieldname
            Dim cbfID As String = fieldValue("NAME")
            ' A field value without a NAME, or whose NAME has no compositor, cannot be matched to
            ' a label and yields Nothing.
            If cbfID = "" Then Return Nothing

            Dim attrGroup As ComponentDefinitions.ComponentAttributeGroup
            attrGroup = PagePropertiesPageUtils.GetCompositor(Me.ComponentBinding, cbfID)
            If IsNothing(attrGroup) Then Return Nothing

            'find the FieldFilter corresponding to the FieldValue related to the filter
            Dim filterItem As BaseItem = FindCorrespondingFilter(panel, fieldValue, Nothing, filterFormat)

            ' The filter is located first because the label search below is limited to tags in the
            ' filter's nearest table; without a filter there is nothing to search.
            If IsNothing(filterItem) Then Return Nothing

            Dim tableName As String = ""
            Dim fieldName As String = ""

            ' Only the plain Table and Field attributes are read here, not passthrough values; if
            ' either is missing, the search ends with Nothing.
            If attrGroup.IsAttributePresent("Table") Then
                tableName = attrGroup.GetAttribute("Table")
            Else
                Return Nothing
            End If

            If attrGroup.IsAttributePresent("Field") Then
                fieldName = attrGroup.GetAttribute("Field")
            Else
                Return Nothing
            End If

            ' The overload below does the scan using the filter tag and the names read above.
            Return FindCorrespondingFilterFieldLabel(panel, filterItem, tableName, fieldName)

        End Function

        ''' <summary>
        ''' Returns the first GEN:FIELDLABEL in _lookupTable that shares the filter tag's nearest
        ''' table, matches the table and field names, and belongs to the panel's record panel. It
        ''' returns Nothing when the panel or filter is Nothing or no label matches.
        ''' </summary>
        Private Function FindCorrespondingFilterFieldLabel(ByVal panel As RecordInfo, ByVal filterItem As BaseItem, ByVal tableName As String, ByVal fieldName As String) As HTMLItem
            If IsNothing(panel) Then Return Nothing
            If IsNothing(filterItem) Then Return Nothing

            ' Find FIELDLABEL
            Dim dictEntry As Object
            Dim cbfID As String
            Dim item As BaseItem
            Dim attrGroup As ComponentDefinitions.ComponentAttributeGroup
            Dim fieldLabelItem As HTMLItem

            For Each dictEntry In _lookupTable
                item = CType(dictEntry.Value, BaseItem)
                If item.TagName = "GEN:FIELDLABEL" Then
                    fieldLabelItem = CType(item, HTMLItem)

                    'check the name of the field label
                    cbfID = fieldLabelItem("NAME")
                    If cbfID = "" Then Continue For

                    'only check fieldLabel within the same table.                 
                    If item.FindNearestTable Is filterItem.FindNearestTable Then
                        attrGroup = PagePropertiesPageUtils.GetCompositor(Me.ComponentBinding, cbfID)
                        If IsNothing(attrGroup) Then Continue For

                        Dim tempTableName As String = ""
                        Dim tempFieldName As String = ""

                        ' Only the two passthrough sources are read, with no fallback to plain
                        ' attributes. A label whose compositor has only a plain Table attribute
                        ' gets an empty table name and can match only an empty tableName.
                        If attrGroup.IsPassthroughAttributePresent("Table") Then
                            tempTableName = attrGroup.GetPassthroughAttribute("Table")
                        ElseIf attrGroup.IsPassthroughAttributePresent("InternalUse:Table") Then
                            tempTableName = attrGroup.GetPassthroughAttribute("InternalUse:Table")
                        End If

                        If attrGroup.IsPassthroughAttributePresent("Field") Then
                            tempFieldName = attrGroup.GetPassthroughAttribute("Field")
                        ElseIf attrGroup.IsPassthroughAttributePresent("InternalUse:Field") Then
                            tempFieldName = attrGroup.GetPassthroughAttribute("InternalUse:Field")
                        End If

                        'make assumption that one field will only have the same field 
                        ' label once in one record, so if two field labels have the 
                        ' same table and field name, then they are the same field label
                        If tempTableName = tableName AndAlso _
                           tempFieldName = fieldName Then
                            ' Like the field-value lookup, a label matching the table and field is
                            ' returned only when its RecordPanelID is the same object as the panel
                            ' item's.
                            If fieldLabelItem.RecordPanelID Is panel.Item.RecordPanelID Then
                                Return fieldLabelItem
                            End If
                        End If

                    End If
                End If
            Next

            ' Nothing is returned when no label in the table satisfies all the checks.
            Return Nothing

        End Function
#End Region

#End Region

    End Class

End Namespace
