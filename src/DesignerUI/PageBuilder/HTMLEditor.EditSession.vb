' Manages the page designer's HTML editing sessions and the selection logic used before copy,
' paste and delete. BeginEdit and EndEdit bracket every change and nest through a counter: the
' outermost BeginEdit snapshots layout, selection, collapsed groups, component binding XML, source
' code and controls code, and the matching EndEdit compares them again and pushes a before state
' and an after state onto the undo buffer. BubbleUpSelection widens a selection to parents, whole
' table columns and adjacent line breaks. SelectCorrespondingTags adds the labels, totals and
' filters tied to selected items. The checksum routines keep the binding's CheckSum attribute in
' step with the layout, and the rest drive status-bar tips and menu text.
Option Strict Off
Option Explicit On 

Imports System.Collections

Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.Globalization

Namespace DesignerUI.PageBuilder

Partial Public Class HTMLEditor
    Inherits HTMLUpdator

#Region " Help tip strings "
    ''' <summary>
    ''' UpdateToolbarWithSmartTip shows these tips in the main status bar, at most one at a time,
    ''' chosen by a fixed priority order.
    ''' </summary>
    Private Const RightClickHelpTip As String = "Tip: press Enter to edit this panel, Alt+Enter to edit this item's properties, or right-click for more options."
    Private Const MoveHelpTip As String = "Tip: you can move this item by holding the Alt key down while pressing the cursor keys."
    Private Const UndoHelpTip As String = "Tip: you can undo and redo your changes with the toolbar's blue button."
    Private Const DragAndDropHelpTip As String = "Tip: single items can be moved around faster by dragging and dropping with the mouse."
    Private Const CtrlClickHelpTip As String = "Tip: multiple items can be selected faster by ctrl-clicking."
    Private Const ShiftClickHelpTip As String = "Tip: a rectangle of table cells can be selected faster by clicking the topmost cell and then shift-clicking the bottommost."
    Private Const DragAndDrop2HelpTip As String = "Tip: you can drag and drop this item with the mouse (Esc key to Cancel.)"
#End Region

    ''' <summary>
    ''' Sentinel stored as the CheckSum attribute. Once a file carries it, UpdateChecksum and
    ''' DetectOutOfDateChecksum keep it and never replace it with a computed checksum.
    ''' </summary>
    Private Const CustomizedChecksum As String = "CUSTOMIZED"

#Region "Fields"
    ''' <summary>
    ''' Source code captured by the outermost BeginEdit. EndEdit compares it with the current source
    ''' to decide whether an undo state is pushed.
    ''' </summary>
    Private _tempUndoSourceCode As String
    ''' <summary>
    ''' Controls code captured alongside the source code. It is compared and pushed the same way.
    ''' </summary>
    Private _tempUndoControlsCode As String
    'Used to determine if scrollLeft or scrollTop values should be saved on EndEdit
    Private _updatingSourceTextInProgress As Boolean
    ''' <summary>
    ''' Cursor in effect before the outermost BeginEdit switched to the wait cursor. The outermost
    ''' EndEdit restores it.
    ''' </summary>
    Private _currentCursor As Cursor
#End Region

#Region " Smart tips "
    ''' <summary>
    ''' These tip flags are Shared, so their values apply to every editor instance, not just this
    ''' one.
    ''' </summary>
    Private Shared _showCursorHelpTip As Boolean
    Private Shared _showRightClickHelpTip As Boolean

#End Region

#Region " Primary editing utilities "
    Public Property MostRecentlySelectedItem() As BaseItem
        Get
            ' The cached item is dropped when it is no longer selected, or when its ID has left
            ' the lookup table (for example after a delete). This stops a stale item from being
            ' returned.
            If Not IsNothing(_mostRecentlySelectedItem) Then
                If Not _mostRecentlySelectedItem.Selected OrElse IsNothing(_lookupTable(_mostRecentlySelectedItem.ID)) Then
                    _mostRecentlySelectedItem = Nothing
                End If
            End If
            If IsNothing(_mostRecentlySelectedItem) Then
                ' When nothing valid is cached, the answer is recomputed from the HTML model and
                ' cached for the next call.
                _mostRecentlySelectedItem = _HTML.FindMostRecentlySelectedItem()
            End If
            Return _mostRecentlySelectedItem
        End Get
        Set(ByVal Value As BaseItem)
            _mostRecentlySelectedItem = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the record selected most recently selected by the user.
    ''' </summary>
    ''' <remarks>
    ''' This method is intended to be used by the rest of this Designer when it wants to answer the
    ''' question "what table or record did the user select most recently."
    ''' </remarks>
    Friend ReadOnly Property MostRecentlySelectedRecord() As DesignerUI.PageBuilder.RecordInfo
        Get
            Dim currentPageInfo As DesignerUI.PageBuilder.PageInfo
            Dim ID As String
            ' Uses the cached page info when present and falls back to GetPageInfo. A page with no
            ' records yields Nothing.
            currentPageInfo = _pageinfo
            If IsNothing(currentPageInfo) Then
                currentPageInfo = GetPageInfo()
            End If
            If IsNothing(currentPageInfo) Then Return Nothing
            If currentPageInfo.NumberOfRecords < 1 Then Return Nothing

            ' When nothing is selected, the first record on the page is the default answer.
            If IsNothing(Me.MostRecentlySelectedItem) Then Return currentPageInfo.GetRecord(0)

            ID = Me.MostRecentlySelectedItem.ID
            Return Me.FindRecordFromItemID(ID)
        End Get
    End Property

    Private ReadOnly Property FindRecordFromItemID(ByVal ID As String) As DesignerUI.PageBuilder.RecordInfo
        Get
            Dim index As Integer
            Dim itemIndex As Integer
            Dim result As DesignerUI.PageBuilder.RecordInfo
            Dim listOfItems As ArrayList
            Dim currentPageInfo As DesignerUI.PageBuilder.PageInfo
            currentPageInfo = _pageinfo
            If IsNothing(currentPageInfo) Then
                currentPageInfo = GetPageInfo()
            End If
            If IsNothing(currentPageInfo) Then Return Nothing
            If currentPageInfo.NumberOfRecords < 1 Then Return Nothing

            ' Positions are compared as indexes in the flat lookup list, so an item belongs to a
            ' record when its index lies between the indexes of the record's starting and ending
            ' IDs, inclusive.
            listOfItems = LookupList()
            itemIndex = FindItemIndexInLookupList(listOfItems, ID)
            result = Nothing
            ' The loop does not stop at the first match. If record ranges nest or overlap, the
            ' last matching record in page order is returned, and Nothing is returned when no
            ' range contains the item.
            For index = 0 To currentPageInfo.NumberOfRecords - 1
                Dim record As DesignerUI.PageBuilder.RecordInfo
                Dim startIndex As Integer
                Dim endIndex As Integer
                record = currentPageInfo.GetRecord(index)
                startIndex = FindItemIndexInLookupList(listOfItems, record.StartingID)
                endIndex = FindItemIndexInLookupList(listOfItems, record.EndingID)
                If itemIndex >= startIndex AndAlso itemIndex <= endIndex Then
                    result = record
                End If
            Next index
            Return result
        End Get
    End Property

    Private ReadOnly Property FindGroupFromItemID(ByVal ID As String) As BaseItem
        Get
            Dim item As BaseItem
            Dim record As DesignerUI.PageBuilder.RecordInfo
            ' Goes from the item to its record panel and returns that record's own item. Nothing
            ' comes back if either the ID or the panel is unknown.
            item = CType(_lookupTable(ID), BaseItem)
            If IsNothing(item) Then Return Nothing
            record = item.RecordPanel
            If IsNothing(record) Then Return Nothing
            Return record.Item
        End Get
    End Property

    ''' <summary>
    ''' Grows the current selection in three phases: parents whose children are all covered, whole
    ''' table columns, then neighbouring BR tags. By default only table cells and rows bubble up to
    ''' their parents; passing True lets every tag do so.
    ''' </summary>
    Private Sub BubbleUpSelection(Optional ByVal rowBubbleForAllTags As Boolean = False)
        Dim bubbleOk As Boolean
        Dim change As Boolean
        Dim listOfItems As ArrayList
        Dim item As BaseItem
        Dim count As Integer

        listOfItems = LookupList()

        ' Once OkayToDeleteEmptyStuff returns False, bubbleOk stays False for the rest of the
        ' call. That stops further bubbling in both the parent phase and the column phase.
        bubbleOk = True
        count = 1
        ' Each phase repeats until nothing changes, but runs at most two passes. A parent selected
        ' in pass one can therefore make its own parent eligible in pass two, and no higher.
        Do
            change = False
            For Each item In listOfItems
                If item.Selected Then
                    If (rowBubbleForAllTags = True) OrElse
                        (item.TagName = "TD") OrElse
                        (item.TagName = "TH") OrElse
                        (item.TagName = "TR") Then

                        ' A parent is taken over only when it is not yet selected and each of its
                        ' nestable children is either selected or empty. It is then selected
                        ' together with all its children.
                        If Not item.ParentItem.Selected Then
                            If item.ParentItem.AreAllNestableChildrenSelectedOrEmpty() Then
                                If bubbleOk Then
                                    If Not OkayToDeleteEmptyStuff Then
                                        bubbleOk = False
                                    End If
                                    If bubbleOk Then
                                        item.ParentItem.SelectAllChildren()
                                        item.ParentItem.Selected = True
                                        change = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next item
            If change = False Then Exit Do
            count = count + 1
        Loop While count <= 2

        count = 1
        Do
            change = False
            For Each item In listOfItems
                If item.Selected Then
                    If (item.TagName = "TD") OrElse (item.TagName = "TH") Then
                        Dim table As BaseItem
                        Dim rowItem As BaseItem
                        Dim colItem As BaseItem
                        Dim columnIndex As Integer
                        Dim rowIndex As Integer
                        Dim isMatch As Boolean
                        Dim numColumns As Integer

                        ' The column check visits rows by index and looks at the cell in the same
                        ' column index as the selected cell. numColumns holds the table's row
                        ' count, which bounds this row loop.
                        table = item.FindNearestTable()
                        numColumns = table.GetNumberOfRows()
                        columnIndex = item.ColumnIndex()

                        rowIndex = 0
                        isMatch = False
                        If bubbleOk Then
                            ' Every row must match. For example, if a cell in column 1 is selected
                            ' and rows 0, 1 and 2 each have a selected or fully covered cell in
                            ' column 1, the whole column is selected. A missing row or cell ends
                            ' the check with no match.
                            For rowIndex = 0 To numColumns - 1
                                isMatch = False
                                If table.FindRowByIndex(rowIndex, rowItem, False) Then
                                    Dim testItem As BaseItem = Nothing

                                    testItem = Nothing
                                    If rowItem.FindColumnByIndex(columnIndex, testItem, False) Then
                                        If testItem.Selected Then
                                            isMatch = True
                                        ElseIf testItem.AreAllNestableChildrenSelectedOrEmpty() Then
                                            If bubbleOk Then
                                                isMatch = True
                                            End If
                                        End If
                                    End If
                                End If
                                If Not isMatch Then
                                    Exit For
                                End If
                            Next rowIndex
                            If isMatch Then
                                For rowIndex = 0 To numColumns - 1
                                    If table.FindRowByIndex(rowIndex, rowItem, False) Then
                                        colItem = Nothing
                                        If rowItem.FindColumnByIndex(columnIndex, colItem, False) Then
                                            If bubbleOk Then
                                                If Not OkayToDeleteEmptyStuff Then
                                                    bubbleOk = False
                                                End If
                                                If bubbleOk Then
                                                    colItem.SelectAllChildren()
                                                    colItem.Selected = True
                                                    change = True
                                                End If
                                            End If
                                        End If
                                    End If
                                Next rowIndex
                            End If
                        End If
                    End If
                End If
            Next item
            If change = False Then Exit Do
            count = count + 1
        Loop While count <= 2

        For Each item In listOfItems
            If item.Selected Then
                If Not IsNothing(item.ParentItem) Then
                    Dim BWindex As Integer
                    Dim AWindex As Integer
                    Dim childItem As BaseItem
                    BWindex = item.ItemIndex() - 1
                    AWindex = item.ItemIndex() + 1
                    childItem = Nothing
                    ' A BR directly before a selected item is selected with it. The following
                    ' sibling is examined only when no preceding sibling exists.
                    If item.ParentItem.FindItem(BWindex, childItem) Then
                        If childItem.TagName = "BR" Then childItem.Selected = True
                    ElseIf item.ParentItem.FindItem(AWindex, childItem) Then
                        If childItem.TagName = "BR" Then childItem.Selected = True
                    End If
                End If
            End If
        Next item
    End Sub
#End Region

#Region " Copy/Paste/Delete related methods "

    ''' <summary>
    ''' Extends a selected field value to the items built around it: the totals before and after it,
    ''' its field label, its above-column filter label, and its filter together with that filter's
    ''' own tags. result is set True whenever one of these is newly selected.
    ''' </summary>
    Private Sub SelectTheFieldValuesTags(ByVal FVItem As BaseItem, ByRef result As Boolean)
        Dim theBeforeTotal As BaseItem
        Dim theAfterTotal As BaseItem
        Dim theFilter As BaseItem
        Dim theFilterAboveLabel As BaseItem
        Dim theFieldLabel As BaseItem

        theBeforeTotal = FindCorrespondingTotal(FVItem.RecordPanel, FVItem, True)
        SelectTheFieldStatisticTags(theBeforeTotal, result)
        theAfterTotal = FindCorrespondingTotal(FVItem.RecordPanel, FVItem, False)
        SelectTheFieldStatisticTags(theAfterTotal, result)

        theFieldLabel = FindCorrespondingFieldValueFieldLabel(FVItem.RecordPanel, FVItem)
        If Not IsNothing(theFieldLabel) Then
            If Not theFieldLabel.Selected Then
                theFieldLabel.Selected = True
                result = True
            End If
        End If

        theFilterAboveLabel = FindCorrespondingFilterFieldLabel(FVItem.RecordPanel, FVItem, FilterInfo.FilterFormatType.AboveColumn)
        If Not IsNothing(theFilterAboveLabel) Then
            If Not theFilterAboveLabel.Selected Then
                theFilterAboveLabel.Selected = True
                result = True
            End If
        End If

        ' The filter is first sought by matching it with the field label. If that finds nothing,
        ' or there is no label, it is sought again without one.
        theFilter = Nothing
        If Not IsNothing(theFieldLabel) Then
            theFilter = FindCorrespondingFilter(FVItem.RecordPanel, FVItem, theFieldLabel, FilterInfo.FilterFormatType.AboveColumn)
        End If
        If IsNothing(theFilter) Then
            theFilter = FindCorrespondingFilter(FVItem.RecordPanel, FVItem, Nothing, FilterInfo.FilterFormatType.AboveColumn)
        End If

        If Not IsNothing(theFilter) Then
            theFilter.Selected = True
            result = True

            SelectTheFiltersTags(theFilter, result)
        End If
    End Sub

    Private Sub SelectTheFieldStatisticTags(ByVal totalItem As BaseItem, ByRef result As Boolean)
        Dim totalString As String
        Dim pageTotalString As String
        Dim grandTotalString As String
        Dim numRemainingTotals As Integer


        ' Selects the statistic itself. If it sits in a record panel, result becomes True even
        ' when nothing further is selected.
        If IsNothing(totalItem) Then Return
        totalItem.Selected = True

        pageTotalString = GalvaVik.Designer.X.ResourceHelper.BuildResourceExpression("Txt:PageTotal", New Hashtable())
        grandTotalString = GalvaVik.Designer.X.ResourceHelper.BuildResourceExpression("Txt:GrandTotal", New Hashtable())


        Dim record As DesignerUI.PageBuilder.RecordInfo

        record = totalItem.RecordPanel
        If Not IsNothing(record) Then
            Dim ht As HTMLItem
            numRemainingTotals = 0
            ht = totalItem
            ' Any SCOPE other than "CurrentPage", including a missing one, is treated as a grand
            ' total.
            If ht("SCOPE") <> "CurrentPage" Then
                totalString = grandTotalString
                numRemainingTotals = totalItem.RecordPanel.HowManyGrandTotalsRemain(Not _finishProcessingInProgress)
            Else
                totalString = pageTotalString
                numRemainingTotals = totalItem.RecordPanel.HowManyPageTotalsRemain(Not _finishProcessingInProgress)
            End If
            ' The shared "page total" or "grand total" caption is selected only when the record
            ' panel reports zero remaining totals of that scope.
            If numRemainingTotals = 0 Then
                Dim theTotalItem As BaseItem = FindGENTextInPanel(totalItem.RecordPanel, totalString)

                If Not IsNothing(theTotalItem) Then
                    theTotalItem.Selected = True

                End If
            End If
            result = True
        End If
    End Sub

    ''' <summary>
    ''' Starting from a filter, selects its label and, for column-header filters, the helper tags in
    ''' the label's cell. Table and field names are parsed from the filter's NAME attribute.
    ''' </summary>
    Private Sub SelectTheFiltersTags(ByVal filterItem As HTMLItem, ByRef result As Boolean)
        Dim FVTableName As String = ""
        Dim FVItem As BaseItem
        Dim FVFieldName As String = ""
        Dim FormatOfTheFilter As FilterInfo.FilterFormatType = FilterInfo.FilterFormatType.AboveTable
        Dim filterFieldLabel As BaseItem

        GetTableName(filterItem("NAME"), FVTableName)
        GetFieldName(filterItem("NAME"), FVFieldName)

        filterFieldLabel = Nothing
        FVItem = FindCorrespondingFieldValue(filterItem.RecordPanel, FVTableName, FVFieldName)
        If Not IsNothing(FVItem) Then



            Dim i As Integer
            Dim j As Integer
            Dim record As RecordInfo
            Dim filter As FilterInfo
            Dim foundTheFilter As Boolean = False

            ' Scans the page's records and each record's filters, stopping at the first Nothing,
            ' to find the FilterInfo that owns this filter item. If none is found the format stays
            ' AboveTable.
            For i = 0 To 9999
                record = _pageinfo.GetRecord(i)
                If IsNothing(record) Then Exit For
                For j = 0 To 9999
                    filter = record.GetFilter(j)
                    If IsNothing(filter) Then Exit For
                    If filterItem Is filter.Item Then
                        FormatOfTheFilter = filter.Format
                        foundTheFilter = True
                        Exit For
                    End If
                Next
                If foundTheFilter Then Exit For
            Next
            filterFieldLabel = FindCorrespondingFilterFieldLabel(filterItem.RecordPanel, FVItem, FormatOfTheFilter)
        End If


        ' Without a matching field value on the page, the label is looked up by the table and
        ' field names instead.
        If IsNothing(FVItem) AndAlso IsNothing(filterFieldLabel) Then
            filterFieldLabel = FindCorrespondingFilterFieldLabel(filterItem.RecordPanel, filterItem, FVTableName, FVFieldName)
        End If

        If Not IsNothing(filterFieldLabel) Then
            ' An AboveTable label is selected only if it shares the filter's nearest table and is
            ' not already selected, and the method ends there. AboveColumn goes on to the cell
            ' clean-up below, and every other format stops without selecting anything.
            Select Case FormatOfTheFilter
                Case FilterInfo.FilterFormatType.AboveTable
                    If filterFieldLabel.FindNearestTable() IsNot filterItem.FindNearestTable() OrElse filterFieldLabel.Selected Then Return
                    filterFieldLabel.Selected = True

                    result = True
                    Return
                Case FilterInfo.FilterFormatType.AboveColumn
                Case Else
                    Return
            End Select
            Dim cell As NestedHTMLItem
            cell = filterFieldLabel.FindNearestCell()
            If Not IsNothing(cell) Then
                Dim buttonBar As ArrayList
                Dim barItem As BaseItem
                buttonBar = cell.ItemList
                Dim stragglingDiv As BaseItem = Nothing
                ' In the label's cell, selects line breaks, script blocks that generate the
                ' Enter-key capture, buttons whose NAME contains "FilterButton", and opening DIVs
                ' with the columnHeaderFilterPadding class.
                For Each barItem In buttonBar
                    Select Case barItem.TagName
                        Case "BR"
                            barItem.Selected = True
                        Case "%=", "%"
                            Dim genButton As HTMLItem
                            genButton = barItem
                            If genButton.TagHTML.IndexOf(".GenerateEnterKeyCapture") >= 0 Then
                                barItem.Selected = True
                            End If
                        Case "GEN:BUTTON"
                            Dim genButton As HTMLItem
                            genButton = barItem
                            If genButton("NAME").IndexOf("FilterButton") >= 0 Then
                                barItem.Selected = True
                            End If
                        Case "DIV"
                            If barItem.IsStartTag Then
                                Dim genButton As HTMLItem
                                genButton = barItem
                                If genButton("CLASS") = "columnHeaderFilterPadding" Then
                                    barItem.Selected = True
                                End If
                            Else
                                ' Only the last closing DIV in the cell is remembered, so exactly
                                ' one end tag is selected after the loop.
                                stragglingDiv = barItem
                            End If
                    End Select

                Next
                If Not IsNothing(stragglingDiv) Then
                    stragglingDiv.Selected = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Select all tags that are associated with the selection that the user
    ''' originally made.
    ''' </summary>
    Private Function SelectCorrespondingTags() As Boolean
        Dim item As BaseItem
        Dim Listitem As Object
        Dim isSelectionRequired As Boolean = False

        Dim listOfItems As ArrayList
        listOfItems = LookupList()
        For Each Listitem In listOfItems
            item = CType(Listitem, BaseItem)
            If item.Selected Then
                If item.TagName = "GEN:FIELDVALUE" Then
                    SelectTheFieldValuesTags(item, isSelectionRequired)
                ElseIf item.TagName = "GEN:FIELDFILTER" Then
                    SelectTheFiltersTags(item, isSelectionRequired)
                ElseIf item.TagName = "GEN:FIELDSTATISTIC" Then
                    SelectTheFieldStatisticTags(item, isSelectionRequired)
                ElseIf item.TagName = "TD" OrElse item.TagName = "TH" Then
                    Dim i As Integer
                    Dim child As BaseItem = Nothing

                    item.SelectAllChildren()

                    For i = 0 To item.GetNumberOfChildren()
                        child = Nothing
                        If item.FindItem(i, child) Then
                            If child.TagName = "GEN:FIELDVALUE" Then
                                SelectTheFieldValuesTags(child, isSelectionRequired)
                            End If
                        End If
                    Next
                End If
                If item.TagName.StartsWith("GEN:") Then
                    Dim selectedHtml As HTMLItem
                    Dim Nodeitem As Object
                    Dim name As String
                    selectedHtml = CType(item, HTMLItem)
                    name = selectedHtml("NAME")
                    ' For a selected GEN: item, every other GEN: item on the page with the same
                    ' NAME attribute but a different ID is marked dirty.
                    For Each Nodeitem In Me._lookupTable
                        Dim otherItem As BaseItem
                        otherItem = CType(Nodeitem.Value(), BaseItem)
                        If otherItem.TagName.StartsWith("GEN:") Then
                            Dim otherHtml As HTMLItem
                            otherHtml = CType(otherItem, HTMLItem)
                            If otherHtml.ID <> selectedHtml.ID Then
                                If otherHtml("NAME") = name Then
                                    otherHtml.IsDirty = True
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next Listitem
        Return isSelectionRequired
    End Function

#End Region


#Region " HandleException "
    ''' <summary>
    ''' Reports through the shared handler and then returns focus to the editor.
    ''' </summary>
    Private Sub HandleException(ByVal ex As Exception)
        SharedHandleException(ex)
        RestoreFocus()
    End Sub

    Private Shared Sub SharedHandleException(ByVal ex As Exception)
        PagePropertiesPageUtils.HandleException(ex)
    End Sub

#End Region


#Region " Begin, End Edit "

    Public Sub CallBeginEdit()
        BeginEdit()
    End Sub

    ''' <summary>
    ''' Edits nest: only the first BeginEdit of a sequence takes snapshots, and later calls just
    ''' raise the counter that EndEdit lowers. Non-editable editors ignore the call entirely.
    ''' </summary>
    Private Sub BeginEdit()
        If Not Me.IsEditable Then
            Return
        End If
        _editsInProgress += 1

        If _editsInProgress = 1 Then
            _currentCursor = Cursor.Current
            Cursor.Current = Cursors.WaitCursor
            If Not IsNothing(_browser) Then
                ' save scroll positions
                _browser.SaveScrollPosition()
            End If


            _doSlowRender = False
            ' These snapshots form the "before" undo state. EndEdit compares them with the "after"
            ' state to decide whether anything changed.
            _tempUndoLayout = Me.LayoutHTML()
            _tempUndoSelection = Me.GetSelectedItems(True)
            _tempCollapsedGroups = GetCollapsedGroups()
            _tempUndoCBF = Me.ComponentBinding.ToStrXml()
            _tempUndoSourceCode = Me._sourceCode
            _tempUndoControlsCode = Me._controlsCode
            ' During drag and drop the scroll snapshot is left untouched, so the undo state keeps
            ' the earlier position.
            If Not _dragAndDropInProgress Then
                _tempScrollLeft = Me.ScrollLeft
                _tempScrollTop = Me.ScrollTop
            End If
            If Not Me._updatingSourceTextInProgress Then
                UpdateHTMLSnippetEditor()
            End If
            _renderDone = False

            ' When any GEN: item is selected, deleting empty content prompts the user. Otherwise
            ' it happens without asking.
            If Me.HowManyGENItemsSelected() > 0 Then
                _autoDelete = DeleteEmptyStatus.DeleteWithPrompting
            Else
                _autoDelete = DeleteEmptyStatus.Delete
            End If
        End If
    End Sub

#End Region

#Region " UpdateToolbarWithSmartTip "
    ''' <summary>
    ''' Picks one tip in priority order and clears the status bar when none applies. The cursor and
    ''' move tips each clear their "just done" flag, so they appear once per action. For example,
    ''' with no higher-priority flag set and a cell selection count of 3, the Ctrl-click tip is
    ''' shown if enabled.
    ''' </summary>
    Private Sub UpdateToolbarWithSmartTip(Optional ByVal selectionOperation As Boolean = False)
        If Not _isEditable Then
            Return
        End If

        If _showCursorHelpTip AndAlso _cursorJustDone Then
            _cursorJustDone = False
            UpdateStatusBar(MoveHelpTip)
        ElseIf _showDragAndDropHelpTip AndAlso _moveJustDone Then
            _moveJustDone = False
            UpdateStatusBar(DragAndDropHelpTip)
        ElseIf _showUndoHelpTip AndAlso Not selectionOperation Then
            UpdateStatusBar(UndoHelpTip)
        ElseIf _showCtrlClickHelpTip AndAlso _cellSelectionCount >= 3 Then
            UpdateStatusBar(CtrlClickHelpTip)
        ElseIf _showShiftClickHelpTip AndAlso _cellSelectionCount >= 3 Then
            UpdateStatusBar(ShiftClickHelpTip)
        ElseIf selectionOperation AndAlso _showRightClickHelpTip Then
            UpdateStatusBar(RightClickHelpTip)
        ElseIf Not _dragAndDropDone AndAlso _dragAndDropInProgress AndAlso _mouseDown Then
            UpdateStatusBar(DragAndDrop2HelpTip)
        Else
            ClearStatusBar()
        End If
    End Sub
#End Region

#Region " UpdateChecksum "
    ''' <summary>
    ''' Files whose path contains \Shared\ or \Menu Panels\ are never given a checksum.
    ''' </summary>
    Private Sub UpdateChecksum(ByVal HTML As String, Optional ByVal forceAsCustomized As Boolean = False)
        If Not Me.IsEditable Then
            Return
        End If

        If (_fullFilePath.IndexOf("\Shared\") >= 0) Then
            Return
        End If

        If (_fullFilePath.IndexOf("\Menu Panels\") >= 0) Then
            Return
        End If

        Dim sumResult As String       'The resulting checksum
        Dim storedCheckSum As String 'the checksum already stored in the file (if any)
        sumResult = ""
        storedCheckSum = ""

        If _componentBinding.IsSelfAttributeExisting("CheckSum") Then
            storedCheckSum = _componentBinding.GetSelfAttribute("CheckSum")
        End If

        'If the original file was supposed to be customized, then set
        'the resulting checksum to be "CUSTOMIZED"
        If storedCheckSum = CustomizedChecksum Then
            sumResult = CustomizedChecksum
        ElseIf forceAsCustomized = True Then
            sumResult = CustomizedChecksum
        Else
            ' Only here is a real checksum computed from the layout HTML. Otherwise the customized
            ' marker is used.
            sumResult = PredefinedPageManger.GetCheckSum(HTML)
        End If

        ' The attribute is written only when the value differs, which avoids altering the
        ' component binding needlessly.
        If (storedCheckSum <> sumResult) Then
            _componentBinding.CreateOrUpdateSelfAttribute("CheckSum", sumResult)
        End If
    End Sub
#End Region

#Region " DetectOutOfDateChecksum "
    'OutOfDate means:
    ' 1) File has been updated, so now CDF has an outofdate checksum
    ' 2) File has been updated, so update the CDF to say that it now is CUSTOMIZED
    Private Sub DetectOutOfDateChecksum(ByVal HTML As String)

        ' Unlike UpdateChecksum, this method persists its result. On any mismatch it marks the
        ' binding as customized and writes it to the component definition file, but only when that
        ' file already exists.
        If Not Me.IsEditable Then
            Return
        End If

        If (_fullFilePath.IndexOf("\Shared\") >= 0) OrElse (_fullFilePath.IndexOf("\Menu Panels\") >= 0) Then _
            Return

        Dim sumResult As String       'The resulting checksum
        Dim storedCheckSum As String 'the checksum already stored in the file (if any)
        Dim cdfName As String
        sumResult = ""
        storedCheckSum = ""

        If _componentBinding.IsSelfAttributeExisting("CheckSum") Then
            storedCheckSum = _componentBinding.GetSelfAttribute("CheckSum")
        End If

        'If the original file was supposed to be customized, then set
        'the resulting checksum to be "CUSTOMIZED"
        If storedCheckSum = CustomizedChecksum Then
            sumResult = CustomizedChecksum
        Else : sumResult = PredefinedPageManger.GetCheckSum(HTML)
        End If

        If storedCheckSum = sumResult Then Return

        If IsNothing(Me.ComponentBinding) Then Return

        cdfName = GalvaVik.Designer.CommonUtils.GetCDFNameFromTemplateName(_fullFilePath)

        If IO.File.Exists(cdfName) Then
            _componentBinding.CreateOrUpdateSelfAttribute("CheckSum", CustomizedChecksum)
            Me.ComponentBinding.PrintToFile(cdfName)
        End If


    End Sub
#End Region

#Region " EndEdit "
    ''' <summary>
    ''' Ends one level of a BeginEdit nesting. Focus is restored even when the editor is not
    ''' editable. A call with no open edit does nothing, so extra EndEdit calls cannot drive the
    ''' counter negative.
    ''' </summary>
    Friend Sub EndEdit(Optional ByVal changesAreCustomChanges As Boolean = True)

        RestoreFocus()
        If Not Me.IsEditable Then
            Return
        End If

        If _editsInProgress = 0 Then
            Return
        End If

        If _editsInProgress = 1 Then ' = 1 means just finished an edit
            Dim endedWithPushUndoState As Boolean = False
            Dim tempEndUndoLayout As String
            Dim tempEndUndoSelection As String
            Dim tempEndCollapsedGroups As String
            Dim tempEndUndoCBF As String
            Dim tempEndUndoSourceCode As String
            Dim tempEndUndoControlsCode As String

            ' Markers are fixed up before the "after" snapshot so that the comparison and the
            ' stored undo state include them.
            FixupAllMarkers()
            tempEndUndoLayout = Me.LayoutHTML()
            tempEndUndoCBF = Me.ComponentBinding.ToStrXml()
            tempEndCollapsedGroups = GetCollapsedGroups()
            tempEndUndoSelection = Me.GetSelectedItems(True)
            tempEndUndoSourceCode = Me._sourceCode
            tempEndUndoControlsCode = Me._controlsCode

            If (_tempUndoLayout <> tempEndUndoLayout) _
                OrElse (_tempUndoSelection <> tempEndUndoSelection) _
                OrElse (_tempCollapsedGroups <> tempEndCollapsedGroups) _
                OrElse (_tempUndoSourceCode <> tempEndUndoSourceCode) _
                OrElse (_tempUndoControlsCode <> tempEndUndoControlsCode) _
                OrElse (_tempUndoCBF <> tempEndUndoCBF) _
                Then

                endedWithPushUndoState = True

                ' Look for hidden changes in the CBF first, since these change the page render and visibility data
                If (_tempUndoCBF <> tempEndUndoCBF) Then
                    ' Remove ComponentDefinition from cache since it has changed
                    Dim cdfName As String = GalvaVik.Designer.CommonUtils.GetCDFNameFromTemplateName(Me._fullFilePath)
                    If cdfName <> "" Then
                        CacheUtils.RemoveComponentDefinition(cdfName)
                    End If
                End If
            End If

            If endedWithPushUndoState Then
                ' Undo receives two entries per real change: the state captured at BeginEdit, and
                ' below it the state after the edit. A session that changed nothing pushes
                ' neither.
                _undoBuffer.Push(Me._tempUndoLayout, Me._tempUndoSelection, Me._tempUndoCBF, Me._tempScrollLeft, Me._tempScrollTop, Me._tempCollapsedGroups, Me._tempUndoSourceCode, Me._tempUndoControlsCode)

                If Me._tempUndoLayout <> tempEndUndoLayout Then
                    'There was a change to the layout, so we have to update
                    ' the checksum.
                    Me.UpdateChecksum(tempEndUndoLayout, changesAreCustomChanges)
                    ' UpdateChecksum may have rewritten the CheckSum attribute, so the binding XML
                    ' is read again so that the "after" undo state includes it.
                    tempEndUndoCBF = Me.ComponentBinding.ToStrXml()

                End If

                ' Before we leave, force a rerender so that the other code functions work correctly e.g.
                ' If the code did a delete, we must render before we save (otherwise we would save a file
                '  that still had the deleted text filled in.)
                If Not _renderDone Then
                    Render(True)
                End If

                _undoBuffer.Push(tempEndUndoLayout, tempEndUndoSelection, tempEndUndoCBF, Me.ScrollLeft, Me.ScrollTop, tempEndCollapsedGroups, tempEndUndoSourceCode, tempEndUndoControlsCode)
                ClearStatusBar()
            End If

            UpdateHTMLSnippetEditor()

            UpdateToolbarEnableState()
            _doSlowRender = False
            Cursor.Current = _currentCursor
        End If

        ' Decremented last, so the snapshot block above runs only for the outermost edit while the
        ' counter still reads 1.
        _editsInProgress -= 1
    End Sub
#End Region

#Region " Set toobar/status bar strings "
    Private Sub UpdateToolsMenu()
        Dim MainFormInstance As Main.MainForm = Main.MainForm.Instance()

        ' Menu text changes only on the Design tab and only when a record can be determined.
        ' Records that allow multiple rows get the table wording.
        If Me.IsEditable AndAlso WorkAreaManager.PagePropPage.tabctrlPageProperties.SelectedTab.Title = "De&sign" Then
            Dim record As DesignerUI.PageBuilder.RecordInfo
            record = Me.MostRecentlySelectedRecord
            If Not IsNothing(record) Then
                If record.CanHaveMultipleRecords Then
                    MainFormInstance.SetPanelWizardText("Table Pa&nel Wizard...")
                Else
                    MainFormInstance.SetPanelWizardText("Record Pa&nel Wizard...")
                End If
            End If
        End If
    End Sub

    Private Sub UpdateStatusBar(ByVal message As String)
        ' Status messages are suppressed while finish processing is running.
        If _finishProcessingInProgress Then Exit Sub
        Dim MainFormInstance As Main.MainForm = Main.MainForm.Instance()

        If Not IsNothing(MainFormInstance) Then
            MainFormInstance.objMainStatusBar.Text = message
        End If
        Return
    End Sub

    Private Sub ClearStatusBar()
        Me.UpdateStatusBar("")
    End Sub
#End Region

#Region " Append Layout, LayoutBody, LayoutBreadcrumb "
    Private Sub AppendLayoutHTML(ByRef builder As System.Text.StringBuilder, Optional ByVal IDToOverride As String = "", Optional ByRef HTMLToOverride As String = "")
        ' Delegates to the HTML model, which can substitute HTMLToOverride for the item whose ID
        ' matches IDToOverride.
        _HTML.AppendLayoutHTML(builder, IDToOverride, HTMLToOverride)
    End Sub
#End Region

End Class
End Namespace
