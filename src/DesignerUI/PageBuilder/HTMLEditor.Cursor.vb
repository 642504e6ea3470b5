#Region "Imports statments"

Imports System
Imports System.Collections
Imports System.Web
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports ADODB

Imports mshtml
Imports MsHtmHstInterop
Imports Microsoft.Win32
Imports Microsoft.ApplicationBlocks.ExceptionManagement

Imports System.Runtime.InteropServices

Imports GalvaVik.DesignerUI.PageBuilder.Utility

Imports Compona.SyntaxBox
Imports Compona.SyntaxDocument

#End Region


Namespace DesignerUI.PageBuilder

    Partial Public Class HTMLEditor
        Inherits HTMLUpdator

#Region "Class Level Variables"

        ''' <summary>
        ''' Set in every cursor method's Finally block, whether or not the selection moved.
        ''' </summary>
        Private _cursorJustDone As Boolean
        Private _rightToLeft As Boolean

#End Region

#Region "Methods to get information about the current item"

        ''' <summary>
        ''' True when the item's nearest cell has a BR after its first GEN tag, followed by another
        ''' GEN tag. GEN, BR, GEN gives True. GEN, GEN, BR gives False.
        ''' </summary>
        Private Function DoesCellContainALinebreakBetweenGENTags(ByVal item As BaseItem) As Boolean
            Dim containingCell As BaseItem = item.FindNearestCell
            Dim linebreakFound As Boolean = False
            Dim firstGENTagFound As Boolean = False
            Dim child As BaseItem = Nothing
            For i As Integer = 0 To containingCell.GetNumberOfChildren
                If containingCell.FindItem(i, child) Then
                    If firstGENTagFound Then
                        If child.TagName = "BR" Then
                            linebreakFound = True
                        ElseIf linebreakFound AndAlso child.TagName.StartsWith("GEN:") Then
                            Return True
                        End If
                    Else
                        If child.TagName.StartsWith("GEN:") Then
                            firstGENTagFound = True
                        End If
                    End If
                End If
            Next
            Return False
        End Function

        Public ReadOnly Property IsRightToLeft() As Boolean
            Get
                Return _rightToLeft
            End Get
        End Property

#End Region

#Region "Methods to change or alter the selection or document"

        Public Function CursorLeft(ByVal preserveSelection As Boolean, Optional ByVal rightToLeftHandled As Boolean = False) As Boolean

            Try

                ' In right-to-left layout, left means the next cell. Passing True stops
                ' CursorRight from swapping straight back, which would recurse without end.
                If Not rightToLeftHandled Then
                    If IsRightToLeft Then
                        Return CursorRight(preserveSelection, True)
                    End If
                End If

                Dim currentItem As BaseItem = MostRecentlySelectedItem
                ' This should be either a Cell or GENTag
                If IsNothing(currentItem) OrElse IsNothing(currentItem.ParentItem) Then
                    Return False
                End If
                ' When the item sits in a cell that is itself selected, navigate from the cell.
                ' The move then steps cell to cell, not tag to tag.
                If Not IsNothing(currentItem.ParentItem) AndAlso (currentItem.ParentItem.TagName = "TD" OrElse currentItem.ParentItem.TagName = "TH") Then
                    If currentItem.ParentItem.Selected Then
                        currentItem = currentItem.ParentItem
                    End If
                End If

                Dim foundItem As BaseItem = Nothing
                ' A cell first looks for a sibling in its own row. Anything else, or a cell with
                ' no sibling in that direction, falls back to the tag-name search.
                If currentItem.TagName = "TD" OrElse currentItem.TagName = "TH" Then
                    foundItem = currentItem.ParentItem.FindPreviousSelectableTag(currentItem)
                End If
                If IsNothing(foundItem) Then
                    foundItem = FindPreviousSelectableTagWithTagName(currentItem)
                End If
                If Not IsNothing(foundItem) Then
                    ' With preserveSelection the new item is added to the existing selection
                    ' instead of replacing it.
                    If Not preserveSelection Then
                        DeselectAll(False)
                    End If
                    foundItem.Selected = True

                    ' update our most recently selected item
                    MostRecentlySelectedItem = foundItem

                    Render(True)

                    Return True
                End If

                Return False
            Catch ex As Exception
                HandleException(ex)
                Return False
            Finally
                ' Finally runs on every exit, including the early returns, a handled exception and
                ' a right-to-left delegation (where it runs twice). So every attempt marks the
                ' cursor as moved and refreshes the toolbar, even when nothing moved.
                _cursorJustDone = True
                UpdateToolbarWithSmartTip(False)
            End Try
        End Function

        Public Function CursorRight(ByVal preserveSelection As Boolean, Optional ByVal rightToLeftHandled As Boolean = False) As Boolean

            Try

                ' Mirror of CursorLeft. True marks the direction as already swapped, so the two
                ' methods cannot call each other forever.
                If Not rightToLeftHandled Then
                    If IsRightToLeft Then
                        Return CursorLeft(preserveSelection, True)
                    End If
                End If

                Dim currentItem As BaseItem = MostRecentlySelectedItem
                ' This should be either a Cell or GENTag
                If IsNothing(currentItem) OrElse IsNothing(currentItem.ParentItem) Then
                    Return False
                End If
                If Not IsNothing(currentItem.ParentItem) AndAlso (currentItem.ParentItem.TagName = "TD" OrElse currentItem.ParentItem.TagName = "TH") Then
                    If currentItem.ParentItem.Selected Then
                        currentItem = currentItem.ParentItem
                    End If
                End If

                Dim foundItem As BaseItem = Nothing
                If currentItem.TagName = "TD" OrElse currentItem.TagName = "TH" Then
                    foundItem = currentItem.ParentItem.FindNextSelectableTag(currentItem)
                End If
                If IsNothing(foundItem) Then
                    foundItem = FindNextSelectableTagWithTagName(currentItem)
                End If
                If Not IsNothing(foundItem) Then
                    If Not preserveSelection Then
                        DeselectAll(False)
                    End If
                    foundItem.Selected = True

                    ' update our most recently selected item
                    MostRecentlySelectedItem = foundItem

                    Render(True)

                    Return True
                End If

                Return False
            Catch ex As Exception
                HandleException(ex)
                Return False
            Finally
                _cursorJustDone = True
                UpdateToolbarWithSmartTip(False)
            End Try
        End Function

        Public Function CursorUp(ByVal preserveSelection As Boolean) As Boolean
            Try
                Dim currentItem As BaseItem = MostRecentlySelectedItem
                ' This should be either a Cell or GENTag
                If IsNothing(currentItem) OrElse IsNothing(currentItem.ParentItem) Then
                    Return False
                End If
                If Not IsNothing(currentItem.ParentItem) AndAlso (currentItem.ParentItem.TagName = "TD" OrElse currentItem.ParentItem.TagName = "TH") Then
                    If currentItem.ParentItem.Selected Then
                        currentItem = currentItem.ParentItem
                    End If
                End If

                Dim nearestCell As NestedHTMLItem = currentItem.FindNearestCell

                'If someone selected a Nested Panel
                If currentItem.IsAPanel Then
                    'find previous panel id
                    Dim panelID As String = ""
                    Dim endPanelId As String = ""
                    Dim panelIndex As Integer = GetPanelIndex(currentItem)
                    ' Panel navigation needs an index above zero. The previous panel's start ID is
                    ' looked up by index, then resolved to an item through _lookupTable.
                    If panelIndex > 0 Then

                        If GetPanelTagIDRange(panelIndex - 1, panelID, endPanelId) Then
                            ' Hashtable gives Nothing for an unknown key, so a missing panel ID
                            ' ends in Return False.
                            Dim panel As BaseItem = CType(_lookupTable(panelID), BaseItem)
                            If Not IsNothing(panel) Then
                                ' Panel moves always clear the selection, whatever
                                ' preserveSelection says, so a panel is only ever selected alone.
                                DeselectAll(False)
                                panel.Selected = True
                                ' Both scroll flags are set before Render(True), so that render
                                ' call sees them. Only panel moves set them here.
                                Me._scrollIntoView = True
                                Me._scrollIntoViewFlag = True
                                Render(True)
                                Return True
                            End If

                        End If
                    End If

                ElseIf Not IsNothing(nearestCell) AndAlso currentItem.TagName.StartsWith("GEN:") Then
                    ' if there is a GEN tag before our item it could exist on the same or different line of the cell
                    ' Same:  We can handle this like the left arrow key
                    ' Different:  We want to move back to the same position in the current cell of the content before the linebreak

                    'we can stay in current cell
                    Dim foundLinebreak As Boolean = False
                    Dim foundItem As BaseItem = Nothing
                    ' Walk back from the item. A selectable item that lies before a BR is on an
                    ' earlier line of the same cell, so the move stays in this cell. Selectable
                    ' items on the same line, before any BR is met, do not stop the scan.
                    For i As Integer = currentItem.ItemIndex - 1 To 0 Step -1
                        If nearestCell.FindItem(i, foundItem) Then
                            If foundItem.TagName = "BR" Then
                                foundLinebreak = True
                            ElseIf foundItem.IsSelectable Then
                                If foundLinebreak Then
                                    ' handle like left arrow key
                                    Return CursorLeft(preserveSelection, True)
                                End If
                            End If
                        End If
                    Next

                    ' Check previous cell position to the current cell from the start of the page, if we think of a GENTag like a table cell
                    Dim nearestTable As NestedHTMLItem = currentItem.FindNearestTable

                    ' Treat the GEN tag like a table cell and use its row and column. With no
                    ' table, or already on row 0, skip to Return False.
                    Dim currentRowIndex As Integer = currentItem.RowIndex
                    Dim currentColumnIndex As Integer = currentItem.ColumnIndex
                    Dim newRowIndex As Integer = currentRowIndex - 1

                    If IsNothing(nearestTable) OrElse newRowIndex < 0 Then
                        'fall through
                    Else
                        ' we need to move to the previous row find the cell and the gen tag.

                        ' we have a previous row to go to, does it have a cell in the same column as our GENTag has
                        Dim foundRow As BaseItem = Nothing
                        Dim foundCell As BaseItem = Nothing
                        ' Search upward from the row above for the nearest row whose cell in this
                        ' column has at least one GEN start tag. Exit For leaves foundRow on that
                        ' row, and a row whose cell has no GEN tags clears foundRow.
                        For j As Integer = newRowIndex To 0 Step -1
                            If nearestTable.FindRowByIndex(j, foundRow, False) Then
                                If foundRow.FindColumnByIndex(currentColumnIndex, foundCell, False) Then

                                    If foundCell.GetNumberOfGENStartTags <> 0 Then
                                        Exit For
                                    Else
                                        foundRow = Nothing
                                    End If
                                End If
                            End If
                        Next

                        ' When the search leaves foundRow as Nothing, fall back to the row
                        ' directly above.
                        If Not IsNothing(foundRow) OrElse nearestTable.FindRowByIndex(newRowIndex, foundRow, False) Then

                            Dim previousItemIndexInCell As Integer = 0
                            If foundRow.FindColumnByIndex(currentColumnIndex, foundCell, False) Then

                                ' if the cursor is at the end of a line of a GENTag, ctrl + up/down, it is at chIndex = 0, but needs to be the previous line.

                                Dim previousLineItem As BaseItem = Nothing
                                ' Aim at the same GEN start tag position in the target cell: the
                                ' third tag here (index 2) aims at index 2 in the cell above. If
                                ' this cell breaks its GEN tags over lines, aim at the target's
                                ' last tag instead, so with 4 tags the index is 3.
                                Dim startChIndexOfPreviousLine As Integer = nearestCell.GENStartTagIndex(currentItem)

                                If DoesCellContainALinebreakBetweenGENTags(nearestCell) Then
                                    startChIndexOfPreviousLine = foundCell.GetNumberOfGENStartTags - 1
                                End If
                                ' Cap the position at the target cell's last GEN start tag:
                                ' aiming at index 5 in a cell with 2 tags becomes 1.
                                If startChIndexOfPreviousLine >= foundCell.GetNumberOfGENStartTags Then
                                    startChIndexOfPreviousLine = foundCell.GetNumberOfGENStartTags - 1
                                End If

                                ' If no item has that GEN start tag index, previousItemIndexInCell
                                ' stays 0 and the cell's first child is used.
                                If foundCell.FindItemByGENStartTagIndex(startChIndexOfPreviousLine, previousLineItem) Then
                                    previousItemIndexInCell = previousLineItem.ItemIndex
                                End If
                                ' we have a previous cell in the same column as our GENTag so we can go there.
                                If foundCell.FindItem(previousItemIndexInCell, previousLineItem) Then
                                    If Not preserveSelection Then
                                        DeselectAll(False)
                                    End If
                                    'If we are moving to a different character on the same line, that GENTag is a valid cell for us to go to.
                                    If Not (previousLineItem.TagName = "TD") And Not (previousLineItem.TagName = "TH") AndAlso Not previousLineItem.TagName.StartsWith("GEN:") Then
                                        previousLineItem = previousLineItem.FindNearestCell
                                    End If
                                    If Not IsNothing(previousLineItem) Then
                                        previousLineItem.Selected = True

                                        ' update our most recently selected item
                                        MostRecentlySelectedItem = previousLineItem

                                        Render(True)

                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    End If


                    Return False
                Else
                    Dim previousCell As BaseItem = Nothing
                    ' A cell asks its row's parent for the matching cell in the previous row,
                    ' which needs both the parent and grandparent. Otherwise use the tag-name
                    ' search.
                    If currentItem.TagName = "TD" OrElse currentItem.TagName = "TH" Then
                        If Not IsNothing(currentItem.ParentItem) AndAlso Not IsNothing(currentItem.ParentItem.ParentItem) Then
                            previousCell = currentItem.ParentItem.ParentItem.FindPreviousRowSelectableTag(currentItem.ParentItem, currentItem)
                        End If
                    End If
                    If IsNothing(previousCell) Then
                        previousCell = FindPreviousSelectableTagWithTagName(currentItem)
                    End If

                    If Not IsNothing(previousCell) Then
                        If Not preserveSelection Then
                            DeselectAll(False)
                        End If
                        previousCell.Selected = True

                        ' update our most recently selected item
                        MostRecentlySelectedItem = previousCell

                        Render(True)

                        Return True
                    End If
                End If
                Return False
            Catch ex As Exception
                HandleException(ex)
                Return False

            Finally
                _cursorJustDone = True
                UpdateToolbarWithSmartTip(False)
            End Try
        End Function

        Public Function CursorDown(ByVal preserveSelection As Boolean) As Boolean
            Try
                Dim currentItem As BaseItem = MostRecentlySelectedItem
                ' This should be either a Cell or GENTag
                If IsNothing(currentItem) OrElse IsNothing(currentItem.ParentItem) Then
                    Return False
                End If
                If Not IsNothing(currentItem.ParentItem) AndAlso (currentItem.ParentItem.TagName = "TD" OrElse currentItem.ParentItem.TagName = "TH") Then
                    If currentItem.ParentItem.Selected Then
                        currentItem = currentItem.ParentItem
                    End If
                End If

                Dim nearestCell As NestedHTMLItem = currentItem.FindNearestCell

                If currentItem.IsAPanel Then
                    'find next panel id
                    Dim panelID As String = ""
                    Dim endPanelId As String = ""
                    Dim panelIndex As Integer = GetPanelIndex(currentItem)
                    If panelIndex > 0 Then

                        ' The next panel's start ID is looked up by index and resolved through
                        ' _lookupTable. An unknown ID gives Nothing and ends in Return False.
                        If GetPanelTagIDRange(panelIndex + 1, panelID, endPanelId) Then
                            Dim panel As BaseItem = CType(_lookupTable(panelID), BaseItem)
                            If Not IsNothing(panel) Then
                                DeselectAll(False)
                                panel.Selected = True
                                Me._scrollIntoView = True
                                Me._scrollIntoViewFlag = True
                                Render(True)
                                Return True
                            End If

                        End If
                    End If
                ElseIf Not IsNothing(nearestCell) AndAlso currentItem.TagName.StartsWith("GEN:") Then
                    ' if there is a GENTag after our item
                    ' It COULD exist on the same or on a different line of the cell
                    ' If they are on the same line, we can handle this like right arrow

                    'We could stay in current cell
                    Dim foundLinebreak As Boolean = False
                    Dim foundItem As BaseItem = Nothing
                    ' Walk forward to the cell's last child. A selectable item after a BR is on a
                    ' later line of the same cell, so the move stays in this cell.
                    For i As Integer = currentItem.ItemIndex + 1 To nearestCell.GetNumberOfChildren - 1
                        If nearestCell.FindItem(i, foundItem) Then
                            If foundItem.TagName = "BR" Then
                                foundLinebreak = True
                            ElseIf foundItem.IsSelectable Then
                                If foundLinebreak Then
                                    ' True is passed as rightToLeftHandled, so the move
                                    ' goes to the later line in either layout.
                                    Return (Me.CursorRight(preserveSelection, True))
                                End If
                            End If
                        End If
                    Next

                    'Different:  We want to move to the next row and find a cell in the same column and move there and to the next GEN tag.
                    Dim nearestTable As NestedHTMLItem = currentItem.FindNearestTable

                    Dim currentRowIndex As Integer = currentItem.RowIndex
                    Dim currentColumnIndex As Integer = currentItem.ColumnIndex
                    Dim newRowIndex As Integer = currentRowIndex + 1

                    ' With no table, or already on the last row, skip to Return False.
                    If IsNothing(nearestTable) OrElse newRowIndex >= nearestTable.GetNumberOfRows Then
                        ' fall through
                    Else
                        ' we need to move to the next row find the cell and the gen tag.

                        ' we have a next row to go to, does it have a cell in the same column as our GENTag has
                        Dim foundRow As BaseItem = Nothing
                        Dim foundCell As BaseItem = Nothing
                        ' Search downward from the row below for the nearest row whose cell in
                        ' this column has at least one GEN start tag. Exit For leaves foundRow on
                        ' that row.
                        For j As Integer = newRowIndex To nearestTable.GetNumberOfRows
                            If nearestTable.FindRowByIndex(j, foundRow, False) Then
                                If foundRow.FindColumnByIndex(currentColumnIndex, foundCell, False) Then

                                    If foundCell.GetNumberOfGENStartTags <> 0 Then
                                        Exit For
                                    Else
                                        foundRow = Nothing
                                    End If
                                End If
                            End If
                        Next

                        ' When the search leaves foundRow as Nothing, fall back to the row
                        ' directly below.
                        If Not IsNothing(foundRow) OrElse nearestTable.FindRowByIndex(newRowIndex, foundRow, False) Then

                            If foundRow.FindColumnByIndex(currentColumnIndex, foundCell, False) Then

                                ' we have a next cell in the same column as our GENTag so we can go there.
                                Dim nextItemIndexInCell As Integer = 0
                                Dim previousLineItem As BaseItem = Nothing
                                ' Keep the same GEN start tag position in the target cell. If this
                                ' cell breaks its GEN tags over lines, aim at the target's first
                                ' tag (index 0) instead.
                                Dim startChIndexOfNextLine As Integer = nearestCell.GENStartTagIndex(currentItem)
                                If DoesCellContainALinebreakBetweenGENTags(nearestCell) Then
                                    startChIndexOfNextLine = 0
                                End If
                                If startChIndexOfNextLine >= foundCell.GetNumberOfGENStartTags Then
                                    startChIndexOfNextLine = foundCell.GetNumberOfGENStartTags - 1
                                End If
                                ' If no item has that GEN start tag index, nextItemIndexInCell
                                ' stays 0 and the cell's first child is used.
                                If foundCell.FindItemByGENStartTagIndex(startChIndexOfNextLine, previousLineItem) Then
                                    nextItemIndexInCell = previousLineItem.ItemIndex
                                End If
                                If foundCell.FindItem(nextItemIndexInCell, previousLineItem) Then
                                    If Not preserveSelection Then
                                        DeselectAll(False)
                                    End If

                                    'If we are moving to a difference character on the same line,  that gen tag is a valid cell for us to go to
                                    If Not (previousLineItem.TagName = "TD") And Not (previousLineItem.TagName = "TH") AndAlso Not previousLineItem.TagName.StartsWith("GEN:") Then
                                        previousLineItem = previousLineItem.FindNearestCell
                                    End If
                                    If Not IsNothing(previousLineItem) Then
                                        previousLineItem.Selected = True

                                        ' update our most recently selected item
                                        MostRecentlySelectedItem = previousLineItem

                                        Render(True)

                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    End If
                    Return False
                Else
                    Dim nextRowItem As BaseItem = Nothing

                    ' A cell asks its row's parent for the matching cell in the next row, which
                    ' needs both the parent and grandparent. Otherwise use the tag-name search.
                    If currentItem.TagName = "TD" OrElse currentItem.TagName = "TH" Then
                        If Not IsNothing(currentItem.ParentItem) AndAlso Not IsNothing(currentItem.ParentItem.ParentItem) Then
                            nextRowItem = currentItem.ParentItem.ParentItem.FindNextRowSelectableTag(currentItem.ParentItem, currentItem)
                        End If
                    End If
                    If IsNothing(nextRowItem) Then
                        nextRowItem = FindNextSelectableTagWithTagName(currentItem)
                    End If

                    If Not IsNothing(nextRowItem) Then
                        If Not preserveSelection Then
                            DeselectAll(False)
                        End If
                        nextRowItem.Selected = True

                        ' update our most recently selected item
                        MostRecentlySelectedItem = nextRowItem

                        Render(True)

                        Return True
                    End If
                    Return False
                End If
                Return False

            Catch ex As Exception
                HandleException(ex)
                Return False
            Finally
                _cursorJustDone = True
                UpdateToolbarWithSmartTip(False)
            End Try
        End Function

#End Region

#Region "Panel Only Methods"

        Private Function MoveItem(ByRef enumerItem As BaseItem, ByRef otherItem As BaseItem, ByVal offset As Integer) As Boolean
            If IsNothing(otherItem) Then
                Return False
            Else
                ' newIndex is read before RemoveItem. When both items share a parent and
                ' enumerItem comes first, removing it shifts the later indices down by one.
                Dim newIndex As Integer = otherItem.ItemIndex + offset
                Dim containingCell As NestedHTMLItem = otherItem.ParentItem
                Dim containingForeignObject As NestedHTMLItem = enumerItem.ParentItem
                containingForeignObject.RemoveItem(enumerItem)
                containingCell.InsertItem(newIndex, enumerItem)

                Return True
            End If
        End Function

        ''' <summary>
        ''' Returns the last nested TD or TH that comes before currentCell in LookupList order, or
        ''' Nothing when currentCell is the first cell. If currentCell is not in the list, the last
        ''' cell in the list is returned.
        ''' </summary>
        Private Function FindPreviousCell(ByVal currentCell As NestedHTMLItem) As NestedHTMLItem
            ' Search through the tree for the cell before the current cell

            Dim lookupArrayList As ArrayList = LookupList()

            Dim newTabOrderNextItem As BaseItem = Nothing     ' the last cell found before the current cell

            Dim contentBaseItem As BaseItem

            For Each tabOrderEnumerItem As Object In lookupArrayList
                contentBaseItem = CType(tabOrderEnumerItem, BaseItem)
                If contentBaseItem.IsNested AndAlso _
                    (contentBaseItem.TagName = "TD" OrElse _
                     contentBaseItem.TagName = "TH") Then

                    If contentBaseItem Is currentCell Then
                        ' we found the current cell
                        Exit For
                    Else
                        ' remember this cell as the candidate
                        newTabOrderNextItem = contentBaseItem
                    End If
                End If
            Next

            Return CType(newTabOrderNextItem, NestedHTMLItem)
        End Function

        ''' <summary>
        ''' Returns the first nested TD or TH after currentCell in LookupList order. Gives Nothing
        ''' when currentCell is the last cell or is not in the list.
        ''' </summary>
        Private Function FindNextCell(ByVal currentCell As NestedHTMLItem) As NestedHTMLItem
            ' Search through the tree for the cell after the current cell

            Dim lookupArrayList As ArrayList = LookupList()

            Dim foundTabOrderNextItem As Boolean = False      ' we found the current cell
            Dim newTabOrderNextItem As BaseItem = Nothing     ' the cell after the current cell

            Dim contentBaseItem As BaseItem

            For Each tabOrderEnumerItem As Object In lookupArrayList
                contentBaseItem = CType(tabOrderEnumerItem, BaseItem)
                If contentBaseItem.IsNested AndAlso _
                    (contentBaseItem.TagName = "TD" OrElse _
                     contentBaseItem.TagName = "TH") Then

                    If contentBaseItem Is currentCell Then
                        ' we found the current cell
                        foundTabOrderNextItem = True
                    Else
                        If foundTabOrderNextItem Then
                            newTabOrderNextItem = contentBaseItem
                            Exit For
                        End If
                    End If
                End If
            Next

            Return CType(newTabOrderNextItem, NestedHTMLItem)
        End Function

        ''' <summary>
        ''' Enumerating a Hashtable yields DictionaryEntry values, so o.Value holds the item. Any
        ''' selected panel is enough to return True.
        ''' </summary>
        Private Function IsPanelMoveMode() As Boolean
            Dim baseItem As BaseItem
            For Each o As Object In _lookupTable
                baseItem = CType(o.Value, BaseItem)
                If baseItem.Selected Then
                    If baseItem.IsAPanel Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' With nothing selected the result stays True. It becomes False once a selected GEN tag is
        ''' found in a cell, and stays False only while every selected GEN tag shares that cell and
        ''' no other cell is selected. A selected TD or TH met before any GEN tag returns True at
        ''' once, so the result depends on LookupList order.
        ''' </summary>
        Private Function IsCellMoveMode() As Boolean
            IsCellMoveMode = True
            Dim baseItem As BaseItem
            Dim oCell As NestedHTMLItem = Nothing
            Dim lookupArrayList As ArrayList = LookupList()
            For Each o As Object In lookupArrayList
                baseItem = CType(o, BaseItem)
                If baseItem.Selected Then
                    If baseItem.TagName.StartsWith("GEN:") Then
                        ' ok we might have a gen item selected within a cell
                        Dim parentCell As BaseItem = baseItem.FindNearestCell
                        If Not IsNothing(parentCell) Then
                            If IsNothing(oCell) Then
                                oCell = CType(parentCell, NestedHTMLItem)
                                IsCellMoveMode = False
                            ElseIf Not (oCell Is parentCell) Then
                                ' there are cells which are not the same
                                Return True
                            End If
                        End If

                    ElseIf baseItem.TagName = "TD" OrElse baseItem.TagName = "TH" Then
                        If IsNothing(oCell) Then
                            oCell = CType(baseItem, NestedHTMLItem)
                            Return True
                        End If
                        If Not (oCell Is baseItem) Then
                            Return True
                        End If
                    End If
                End If
            Next
            Return IsCellMoveMode
        End Function

        ''' <summary>
        ''' Returns True on the first selected TD or TH it finds.
        ''' </summary>
        Private Function AreCellsSelected() As Boolean
            Dim baseItem As BaseItem
            Dim lookupArrayList As ArrayList = LookupList()
            For Each o As Object In lookupArrayList
                baseItem = CType(o, BaseItem)
                If baseItem.Selected Then
                    If baseItem.TagName = "TD" OrElse baseItem.TagName = "TH" Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Function

        ' This is used to migrate the selection left and right when you have selected GEN tags to just selecting the containing panel.
        Private Sub SelectAllCellsWithSelectedItems()
            Dim baseItem As BaseItem
            Dim oCell As BaseItem
            For Each o As Object In _lookupTable
                baseItem = CType(o.Value, BaseItem)
                If baseItem.Selected Then
                    If IsNothing(baseItem.ParentItem) OrElse Not baseItem.ParentItem.Selected Then
                        If Not baseItem.IsNested Then
                            oCell = baseItem.FindNearestCell
                            If Not IsNothing(oCell) Then
                                oCell.Selected = True
                            End If
                        End If
                    End If
                End If
            Next
        End Sub

        Public Function Merge() As Boolean

            ' A copy of the Hashtable's DictionaryEntry items. The first cell counted is first in
            ' hash enumeration order, which is not document order.
            Dim lookupTable As ArrayList = New ArrayList(_lookupTable)

            ' the cell pointed to in the first object is the one we will Merge
            Dim baseItem As BaseItem
            ' We are moving the selected cells into the first selected cell.
            Dim oCol As Integer = -1
            Dim oRow As Integer = -1

            ' We are searching for single rows or columns
            Dim singleCol As Integer = -1
            Dim singleRow As Integer = -1
            Dim incrementCol As Boolean = False
            Dim countedCells As ArrayList = New ArrayList()
            For Each enumerItem As Object In lookupTable
                baseItem = CType(enumerItem.Value, BaseItem)
                If baseItem.Selected Then
                    Dim baseCell As BaseItem = Nothing
                    If baseItem.TagName = "TD" OrElse baseItem.TagName = "TH" Then
                        baseCell = baseItem
                    ElseIf baseItem.TagName.StartsWith("GEN:") Then
                        ' A GEN tag in an unselected cell selects that cell and counts it. If the
                        ' cell is already selected, the tag adds nothing and the cell is counted
                        ' when it is reached itself.
                        If baseItem.ParentItem.TagName = "TD" OrElse baseItem.ParentItem.TagName = "TH" Then
                            ' This gen item has a cell parent which is Not already selected so
                            ' let's go ahead and select that cell too.
                            If Not baseItem.ParentItem.Selected Then
                                baseCell = baseItem.ParentItem
                                baseCell.Selected = True
                                Render(True)
                            End If
                        Else
                            ' This gen item is not inside a cell, so deselect it.
                            baseItem.Selected = False
                            Render(True)
                        End If
                    End If

                    If Not IsNothing(baseCell) AndAlso Not countedCells.Contains(baseCell) Then
                        Select Case countedCells.Count
                            Case 0
                                ' first time there is no need to compare
                                oRow = baseCell.RowIndex
                                oCol = baseCell.ColumnIndex
                            Case Else
                                ' The second cell sets the direction. The same row as the first
                                ' means row mode, any other row means column mode.
                                If countedCells.Count = 1 Then incrementCol = (oRow <> baseCell.RowIndex)
                                ' From the second cell on, each cell must share the first cell's
                                ' row in row mode, or its column in column mode. (2,0),(2,1),(2,3)
                                ' passes; (0,1),(1,1),(2,2) fails.
                                If (Not incrementCol AndAlso Not baseCell.RowIndex = oRow) OrElse _
                                        (incrementCol AndAlso Not baseCell.ColumnIndex = oCol) Then

                                    System.Windows.Forms.MessageBox.Show("In order to merge HTML table cells, the selected cells must be in " & _
                                           "the same vertical column or the same horizontal row.", _
                                           "Unable To Merge")
                                    Return False
                                End If
                        End Select
                        countedCells.Add(baseCell)
                    End If
                End If
            Next

            ' Fewer than two counted cells means nothing to merge.
            If countedCells.Count <= 1 Then
                System.Windows.Forms.MessageBox.Show("In order to be merge HTML table cells, you must select more than one cell.", "Unable To Merge")
                Return False
            End If

            System.Windows.Forms.MessageBox.Show("TODO: implement action on Merge")

        End Function

        Public Function Split() As Boolean

            System.Windows.Forms.MessageBox.Show("TODO: implement action on Split")
        End Function

#End Region

    End Class


End Namespace
