' Gives a nested page item, one that owns a child list and an end tag, its table editing,
' rendering and tree-query behaviour. MoveItemUp and MoveItemDown find the neighbouring row, or
' the cell in the same column of the neighbouring row. They do this through RowIndex, ColumnIndex
' and the parent's FindRowByIndex or FindColumnByIndex, then swap list positions, mark the item
' dirty and call ForceSlowRender on the editor. AppendLayoutHTML and AppendPreviewHTML walk the
' children depth-first to build markup. The preview path filters children with a per-item
' GEN:CONTROL switch and with an editor-wide skip flag that keeps its value between calls. The
' IsItemInside... queries and IsGenItemInsideItemTemplate walk the subtree in document order and
' pass a ByRef flag, counter or stack through every recursive call, so state opened in one branch
' is seen by later siblings.
Option Explicit On 

Imports GalvaVik.DesignerUI.ProjectPanel
Imports System.Web
Imports ADODB
Imports BaseClasses.Utils
Imports System.Text
Imports System.Text.RegularExpressions

Namespace DesignerUI.PageBuilder
    Partial Public Class HTMLEditor
        Inherits HTMLUpdator

        '-----------------------------------------------------------------
        ' Nested Item class.
        '
        ' A nested item contains other items as children. It itself
        ' has an end tag as stored in EndTagHTML.
        '-----------------------------------------------------------------
        Partial Public Class NestedHTMLItem
            Inherits HTMLItem

            ''' <summary>
            ''' Swaps this item with the item one row above it. A TR swaps with the previous row of
            ''' its table; any other item swaps with the cell in the same column of the previous
            ''' row. With doIt False it only reports whether the swap can be done. With doIt True it
            ''' performs the swap and returns True when it succeeds.
            ''' </summary>
            Public Function MoveItemUp(Optional ByVal doIt As Boolean = True) As Boolean

                ' Only tags listed in IDableTags can move. The semicolons on both sides of the
                ' name make the lookup match a whole entry, so ";TD;" is not found inside ";TDX;".
                If Me.IDableTags.IndexOf(";" & TagName & ";") < 0 Then
                    Return False
                End If

                ' Rows move as whole units inside their table; every other tag is treated as a
                ' cell that changes rows.
                If TagName = "TR" Then
                    If IsNothing(ParentItem) Then
                        Return False
                    End If
                    ' For a TR, the direct parent is used as the table whose child list holds the
                    ' rows.
                    Dim parentTable As NestedHTMLItem = ParentItem

                    Dim otherRow As NestedHTMLItem = Nothing
                    ' currentRowIndex is a row number from RowIndex, while oldIndex and otherIndex
                    ' are positions in the parent's _itemList. The swap below uses only the list
                    ' positions.
                    Dim currentRowIndex As Integer = Me.RowIndex
                    Dim oldIndex As Integer = Me.ItemIndex
                    Dim otherRowIndex As Integer = currentRowIndex - 1
                    Dim otherIndex As Integer = 0

                    'Basically swap the two rows (tr's)
                    If Not parentTable.FindRowByIndex(otherRowIndex, otherRow) Then
                        ' With no previous row, a doIt False call reports that no move is
                        ' possible. A doIt True call inserts a row at the current row index
                        ' through InsertRow and then looks the neighbour up again.
                        If Not doIt Then
                            Return False
                        End If
                        parentTable.InsertRow(currentRowIndex, False, True)
                        If Not parentTable.FindRowByIndex(otherRowIndex, otherRow) Then
                            Return False
                        End If
                    Else
                        If Not doIt Then
                            Return True
                        Else
                            otherIndex = otherRow.ItemIndex
                            'swap rows
                            parentTable._itemList.Remove(Me)
                            parentTable._itemList.Remove(otherRow)
                            ' Both items are removed first and then re-inserted with the lower
                            ' position filled first, so the second Insert lands on the right slot.
                            ' Example: the list is [a,R,b,Me,c], with R at 1 and Me at 3. After
                            ' both removals it is [a,b,c]. Me goes in at 1, giving [a,Me,b,c], and
                            ' R goes in at 3, giving [a,Me,b,R,c].
                            If oldIndex < otherIndex Then

                                parentTable._itemList.Insert(oldIndex, otherRow)
                                parentTable._itemList.Insert(otherIndex, Me)
                            Else
                                parentTable._itemList.Insert(otherIndex, Me)
                                parentTable._itemList.Insert(oldIndex, otherRow)
                            End If

                            ' Row order has changed, so the editor is told to re-render with
                            ' ForceSlowRender. IsDirty makes AppendPreviewHTML refresh the ID
                            ' attributes before the next preview.
                            Editor.ForceSlowRender()

                            IsDirty = True

                            Return True
                        End If
                    End If
                Else


                    ' In the cell branch, the parent is taken as the item's row and the
                    ' grandparent as the container that holds the rows; both must exist.
                    If IsNothing(ParentItem) Then
                        Return False
                    End If
                    'Get the parent(a tr, td, or tbl will be a parent if it is a nested item)
                    Dim parentTr As NestedHTMLItem = ParentItem
                    If IsNothing(parentTr.ParentItem) Then
                        Return False
                    End If

                    Dim otherParentTr As NestedHTMLItem = Nothing
                    Dim oldColIndex As Integer = Me.ColumnIndex
                    Dim currentRowIndex As Integer = Me.RowIndex
                    Dim oldIndex As Integer = Me.ItemIndex
                    Dim otherCol As BaseItem = Nothing
                    Dim otherColIndex As Integer = oldColIndex
                    Dim otherRowIndex As Integer = currentRowIndex - 1
                    Dim otherIndex As Integer = 0

                    ' Row 0 has nothing above it, so the move is refused before any lookup or
                    ' insertion.
                    If otherRowIndex < 0 Then
                        Return False
                    End If
                    ' FindNearestTable supplies the table used for InsertRow when the target row
                    ' is missing. The row lookup itself goes through the grandparent.
                    Dim parentTable As NestedHTMLItem = FindNearestTable()
                    If IsNothing(parentTable) Then
                        Return False
                    End If


                    'Find the tr (row) in which to insert the item
                    If Not parentTr.ParentItem.FindRowByIndex(otherRowIndex, otherParentTr) Then
                        'if there is no tr (row) then add one
                        If otherRowIndex < 0 Then
                            otherRowIndex = 0
                        End If
                        ' The insertion here happens before doIt is checked, so a doIt False call
                        ' can also add a row.
                        parentTable.InsertRow(parentTr.ItemIndex, False, True)
                        If Not parentTr.ParentItem.FindRowByIndex(otherRowIndex, otherParentTr) Then
                            Return False
                        End If
                    End If
                    'Get the td to swap with by the column index (number of tds from 0 to the ParentItem.ParentItem())
                    If Not otherParentTr.FindColumnByIndex(otherColIndex, otherCol) Then
                        ' The other row has no cell at this column index, for example column 3 in
                        ' a two-cell row, so nothing is moved.
                        Return False
                    End If
                    If Not doIt Then
                        Return True
                    Else
                        ' The two items sit in different row lists. Each is removed from its own
                        ' row and inserted at the other's old position, so the order of the two
                        ' inserts does not affect the result.
                        otherIndex = otherCol.ItemIndex
                        parentTr._itemList.Remove(Me)
                        otherParentTr._itemList.Remove(otherCol)
                        If oldIndex < otherIndex Then
                            parentTr._itemList.Insert(oldIndex, otherCol)
                            otherParentTr._itemList.Insert(otherIndex, Me)
                        Else
                            otherParentTr._itemList.Insert(otherIndex, Me)
                            parentTr._itemList.Insert(oldIndex, otherCol)
                        End If

                        Editor.ForceSlowRender()

                        ' ParentItem is updated on both items so that later RowIndex and
                        ' ColumnIndex calls resolve against their new rows.
                        Me.ParentItem = otherParentTr
                        otherCol.ParentItem = parentTr

                        IsDirty = True

                        Return True
                    End If
                End If

            End Function

            ''' <summary>
            ''' Mirror of MoveItemUp toward the next row. It uses the same IDableTags check, the
            ''' same TR and cell branches and the same remove-then-insert swap, with the neighbour
            ''' at RowIndex + 1.
            ''' </summary>
            Public Function MoveItemDown(Optional ByVal doIt As Boolean = True) As Boolean

                If Me.IDableTags.IndexOf(";" & TagName & ";") < 0 Then
                    Return False
                End If

                If TagName = "TR" Then
                    If IsNothing(ParentItem) Then
                        Return False
                    End If
                    Dim parentTable As NestedHTMLItem = ParentItem

                    Dim otherRow As NestedHTMLItem = Nothing
                    Dim currentRowIndex As Integer = Me.RowIndex
                    Dim oldIndex As Integer = Me.ItemIndex
                    Dim otherRowIndex As Integer = currentRowIndex + 1
                    Dim otherIndex As Integer = 0

                    'Basically swap the two rows (tr's)
                    If Not parentTable.FindRowByIndex(otherRowIndex, otherRow) Then
                        If Not doIt Then
                            Return False
                        End If
                        ' The second InsertRow argument is True here where MoveItemUp passes
                        ' False; the rest of the missing-row path is the same.
                        parentTable.InsertRow(currentRowIndex, True, True)
                        If Not parentTable.FindRowByIndex(otherRowIndex, otherRow) Then
                            Return False
                        End If
                    Else
                        If Not doIt Then
                            Return True
                        Else
                            otherIndex = otherRow.ItemIndex
                            'swap rows
                            parentTable._itemList.Remove(Me)
                            parentTable._itemList.Remove(otherRow)
                            ' Moving down normally gives oldIndex < otherIndex. With Me at 1 and
                            ' the next row at 3, the next row is inserted at 1 and then Me at 3.
                            If oldIndex < otherIndex Then

                                parentTable._itemList.Insert(oldIndex, otherRow)
                                parentTable._itemList.Insert(otherIndex, Me)
                            Else
                                parentTable._itemList.Insert(otherIndex, Me)
                                parentTable._itemList.Insert(oldIndex, otherRow)
                            End If

                            Editor.ForceSlowRender()

                            IsDirty = True
                            Return True
                        End If
                    End If

                Else

                    If IsNothing(ParentItem) Then
                        Return False
                    End If

                    'Get the parent(a tr, td, or tbl will be a parent if it is a nested item)
                    Dim parentTr As NestedHTMLItem = ParentItem

                    If IsNothing(parentTr.ParentItem) Then
                        Return False
                    End If

                    Dim otherParentTr As NestedHTMLItem = Nothing
                    Dim oldColIndex As Integer = Me.ColumnIndex
                    Dim currentRowIndex As Integer = Me.RowIndex
                    Dim oldIndex As Integer = Me.ItemIndex
                    Dim otherCol As BaseItem = Nothing
                    Dim otherColIndex As Integer = oldColIndex
                    Dim otherRowIndex As Integer = currentRowIndex + 1
                    Dim otherIndex As Integer = 0

                    Dim parentTable As NestedHTMLItem = FindNearestTable()

                    If IsNothing(parentTable) Then
                        Return False
                    End If


                    ' A cell on the last row cannot move down. The target index is checked against
                    ' the table's row count, so no row is added just to move a cell past the
                    ' bottom.
                    If otherRowIndex >= parentTable.GetNumberOfRows() Then
                        Return False
                    End If


                    'Find the tr (row) in which to insert the item
                    If Not parentTr.ParentItem.FindRowByIndex(otherRowIndex, otherParentTr) Then
                        ' The table inserts a row at the parent row's list position, and the
                        ' lookup is then retried through the grandparent.
                        parentTable.InsertRow(parentTr.ItemIndex, True, True)
                        If Not parentTr.ParentItem.FindRowByIndex(otherRowIndex, otherParentTr) Then
                            Return False
                        End If
                    End If
                    'Get the td to swap with by the column index (number of tds from 0 to the ParentItem.ParentItem())
                    If Not otherParentTr.FindColumnByIndex(otherColIndex, otherCol) Then
                        Return False
                    End If

                    If Not doIt Then
                        Return True
                    Else
                        otherIndex = otherCol.ItemIndex
                        parentTr._itemList.Remove(Me)
                        otherParentTr._itemList.Remove(otherCol)
                        If oldIndex < otherIndex Then
                            parentTr._itemList.Insert(oldIndex, otherCol)
                            otherParentTr._itemList.Insert(otherIndex, Me)
                        Else
                            otherParentTr._itemList.Insert(otherIndex, Me)
                            parentTr._itemList.Insert(oldIndex, otherCol)
                        End If

                        ' The parents are reassigned so that both cells report their new rows;
                        ' here this happens before the slow render, unlike MoveItemUp.
                        Me.ParentItem = otherParentTr
                        otherCol.ParentItem = parentTr

                        Editor.ForceSlowRender()

                        IsDirty = True
                        Return True
                    End If
                End If

            End Function

            ''' <summary>
            ''' Exchanges the list positions of two direct children found by ID through FindItem. If
            ''' either ID is not found, it returns False and leaves the list unchanged. Example:
            ''' index1 4 and index2 1 take the first branch, so item1 goes in at 1 and item2 at 4.
            ''' The lower slot is always filled first, which keeps the second Insert index valid
            ''' after the two removals.
            ''' </summary>
            Public Function SwapItems(ByVal item1ID As String, ByVal item2ID As String) As Boolean
                Dim index1 As Integer = 0
                Dim index2 As Integer = 0
                Dim item1 As BaseItem = Nothing
                Dim item2 As BaseItem = Nothing

                If Not Me.FindItem(item1ID, item1, index1) OrElse Not Me.FindItem(item2ID, item2, index2) Then
                    Return False
                End If

                _itemList.Remove(item1)
                _itemList.Remove(item2)

                If index2 < index1 Then
                    _itemList.Insert(index2, item1)
                    _itemList.Insert(index1, item2)
                Else
                    _itemList.Insert(index1, item2)
                    _itemList.Insert(index2, item1)
                End If

                IsDirty = True
                ' Only a swap that involves a TD or TH triggers a slow render; other swaps just
                ' mark this item dirty.
                If item1.TagName = "TD" OrElse item1.TagName = "TH" OrElse _
                         item2.TagName = "TD" OrElse item2.TagName = "TH" Then
                    Editor.ForceSlowRender()
                End If
                Return True
            End Function

            '----------------------------------------------------------------------------
            ' DeleteChild.
            ' Protected. Delete a child item.
            '----------------------------------------------------------------------------
            Protected Overrides Function DeleteChild(ByVal item As BaseItem) As Boolean
                ' A cell's own children are deleted before the cell is removed. When the cell is a
                ' NestedHTMLItem, this leaves a Deleted marker inside it.
                If item.TagName = "TD" OrElse item.TagName = "TH" Then
                    item.DeleteAllChildren()
                End If
                RemoveItem(item)
                IsDirty = True
            End Function

            '----------------------------------------------------------------------------
            ' DeleteAllChildren.
            ' Delete all children under the item, leaving the item empty.
            '----------------------------------------------------------------------------
            Public Overrides Function DeleteAllChildren() As Boolean
                ' The loop always deletes index 0 and relies on DeleteChild, through RemoveItem,
                ' taking that item out of _itemList. If the item stayed in the list, the Count
                ' test would never reach zero.
                While _itemList.Count > 0
                    DeleteChild(_itemList(0))
                End While
                ' Once the list is empty, a Deleted MarkerItem is constructed with this item as
                ' its parent and an ID made from IDPrefix plus the editor's NewID.
                Dim item As New MarkerItem(Editor, Me, IDPrefix & Editor.NewID.ToString, MarkerItem.MarkerType.Deleted)
            End Function


            Public Overrides ReadOnly Property IsNested() As Boolean
                Get
                    Return True
                End Get
            End Property

            ''' <summary>
            ''' Writes the layout markup for this subtree: the start tag, each child's layout HTML
            ''' in order, then the end tag. When this item's ID equals IDToOverride, HTMLToOverride
            ''' replaces the whole subtree, tags included. The override arguments are passed to
            ''' every child, so a match at any depth is substituted. A missing child list writes
            ''' nothing and leaves AppendedLayoutHTML unset.
            ''' </summary>
            Public Overrides Sub AppendLayoutHTML(ByRef builder As System.Text.StringBuilder, Optional ByVal IDToOverride As String = "", Optional ByRef HTMLToOverride As String = "")
                If IsNothing(_itemList) Then
                    Exit Sub
                End If
                AppendedLayoutHTML = True
                If ID = IDToOverride Then
                    builder.Append(HTMLToOverride)
                Else
                    builder.Append(Me.StartTagHTML)
                    Dim enumer As System.Collections.IEnumerator = _itemList.GetEnumerator
                    Dim item As BaseItem
                    While enumer.MoveNext
                        item = enumer.Current
                        item.AppendLayoutHTML(builder, IDToOverride, HTMLToOverride)
                    End While

                    builder.Append(_endTagHTML)
                End If
            End Sub

            ''' <summary>
            ''' A per-item switch that is read and written only by IsTagHtmlAddable. It stays set
            ''' across calls until another GEN:CONTROL clears it.
            ''' </summary>
            Private Property DoNotAddGenControl() As Boolean
                Get
                    Return _doNotAddGenControl
                End Get
                Set(ByVal value As Boolean)
                    _doNotAddGenControl = value
                End Set
            End Property


            ''' <summary>
            ''' Decides whether a child is emitted in the preview. A GEN:CONTROL whose IsVisible is
            ''' false (in any letter case) is dropped and turns the switch on. While the switch is
            ''' on, every non-GEN:CONTROL item is dropped. The next GEN:CONTROL turns the switch off
            ''' and is dropped as well. Example: [GEN:CONTROL IsVisible=false, SPAN, GEN:CONTROL,
            ''' DIV] yields only DIV.
            ''' </summary>
            Private Function IsTagHtmlAddable(ByVal hItem As HTMLItem) As Boolean

                Dim shouldAdd As Boolean = True
                Dim value As String
                Dim str As String
                str = StringUtils.InvariantUCase(hItem.TagName)

                If (str.Equals(StringUtils.InvariantUCase("GEN:CONTROL"))) Then

                    If (DoNotAddGenControl = True) Then
                        shouldAdd = False
                        DoNotAddGenControl = False
                    Else
                        ' If reading the IsVisible attribute throws, the control is treated as
                        ' visible and added.
                        Try
                            value = StringUtils.InvariantUCase(hItem("IsVisible"))
                            If (value.Equals(StringUtils.InvariantUCase("false"))) Then
                                DoNotAddGenControl = True
                                shouldAdd = False
                            Else
                                shouldAdd = True
                            End If
                        Catch ex As Exception
                            shouldAdd = True
                        End Try
                    End If
                Else
                    If DoNotAddGenControl = False Then
                        shouldAdd = True
                    Else
                        shouldAdd = False
                    End If
                End If
                Return shouldAdd
            End Function

            ''' <summary>
            ''' Depth-first, pre-order search: the first FORM in document order wins, whether it is
            ''' a direct child or nested under an earlier child. Tag names compare
            ''' case-insensitively, and Nothing is returned when there is no FORM.
            ''' </summary>
            Public Function GetFormItem() As BaseItem
                If IsNothing(Me) OrElse IsNothing(_itemList) Then
                    Return Nothing
                End If
                Dim enumer As System.Collections.IEnumerator = _itemList.GetEnumerator
                Dim item As BaseItem
                While enumer.MoveNext
                    item = enumer.Current
                    If StringUtils.InvariantUCase(item.TagName).Equals(StringUtils.InvariantUCase("FORM")) Then
                        Return item
                    ElseIf TypeOf (item) Is NestedHTMLItem Then
                        Dim formItem As BaseItem = CType(item, NestedHTMLItem).GetFormItem()
                        If Not IsNothing(formItem) Then
                            Return formItem
                        End If
                    End If
                End While
                Return Nothing
            End Function

            ''' <summary>
            ''' Collects into itemList, in document order, every FORM item plus every other item met
            ''' while formEncountered is False. Each FORM item flips formEncountered. Because the
            ''' flag is ByRef, its state carries across siblings and recursive calls. Children are
            ''' visited whether or not their parent was collected. Example: starting False, [P,
            ''' FORM, INPUT] adds P and FORM, and INPUT is skipped because the flag is now True.
            ''' </summary>
            Public Sub GetItemsOutsideForm(ByRef formEncountered As Boolean, ByRef itemList As ArrayList)
                If IsNothing(Me) Then
                    Exit Sub
                End If
                If IsNothing(_itemList) Then
                    Exit Sub
                End If
                Dim enumer As System.Collections.IEnumerator = _itemList.GetEnumerator
                Dim item As BaseItem
                While enumer.MoveNext
                    item = enumer.Current
                    Dim addItemToDeleteList As Boolean = False
                    If StringUtils.InvariantUCase(item.TagName).Equals(StringUtils.InvariantUCase("FORM")) Then
                        formEncountered = Not formEncountered
                        addItemToDeleteList = True
                    End If
                    If addItemToDeleteList = True OrElse formEncountered = False Then
                        itemList.Add(item)
                    End If
                    If TypeOf (item) Is NestedHTMLItem Then
                        CType(item, NestedHTMLItem).GetItemsOutsideForm(formEncountered, itemList)
                    End If
                End While
            End Sub

            ''' <summary>
            ''' Searches the subtree in document order for an item whose ID matches itemID
            ''' case-insensitively, and returns True if that item is met while formEncountered is
            ''' True. The ID is checked before a FORM item toggles the flag, so a FORM with that ID
            ''' is judged by the state before it. A match met while the flag is False does not stop
            ''' the walk.
            ''' </summary>
            Public Function IsItemInsideForm(ByVal itemID As String, ByRef formEncountered As Boolean) As Boolean
                If IsNothing(Me) OrElse IsNothing(_itemList) Then
                    Return False
                End If
                Dim enumer As System.Collections.IEnumerator = _itemList.GetEnumerator
                Dim item As BaseItem
                Dim isInsideForm As Boolean
                While enumer.MoveNext
                    item = enumer.Current

                    'Form is the outer most parent always
                    If StringUtils.InvariantUCase(item.ID).Equals(StringUtils.InvariantUCase(itemID)) Then
                        If formEncountered = True Then
                            Return True
                        End If
                    End If
                    If StringUtils.InvariantUCase(item.TagName).Equals(StringUtils.InvariantUCase("FORM")) Then
                        formEncountered = Not formEncountered
                    End If

                    If TypeOf (item) Is NestedHTMLItem Then
                        isInsideForm = CType(item, NestedHTMLItem).IsItemInsideForm(itemID, formEncountered)
                    End If
                    If isInsideForm = True Then
                        Return isInsideForm
                    End If
                End While
                Return isInsideForm
            End Function

            ''' <summary>
            ''' Reports whether a GEN item, identified by its NAME attribute, sits with
            ''' GEN:ITEMTEMPLATE as its innermost open GEN container. parentStack holds the open
            ''' containers in document order and is shared ByRef across recursion. The first child
            ''' with the same NAME (case-insensitive) settles the answer from the stack top.
            ''' Example: after GEN:TABLE and GEN:ITEMTEMPLATE start tags, the top is
            ''' GEN:ITEMTEMPLATE, so the answer is True. If a GEN:RECORD opens inside the template,
            ''' GEN:RECORD is on top and the answer is False.
            ''' </summary>
            Public Function IsGenItemInsideItemTemplate(ByVal item As HTMLItem, ByRef itemTemplateEncountered As Integer, ByRef parentStack As Stack) As Boolean
                Dim attr As String = "NAME"

                ' Without a NAME attribute there is nothing to match, so the answer is False.
                If item.IsAttributePresent(attr) = False Then
                    Return False
                End If


                If IsNothing(Me) OrElse IsNothing(_itemList) Then
                    Return False
                End If

                Dim enumer As System.Collections.IEnumerator = _itemList.GetEnumerator
                Dim itemInside As BaseItem
                Dim inGenItemtemplate As Boolean

                While enumer.MoveNext
                    itemInside = enumer.Current

                    If TypeOf (itemInside) Is HTMLItem Then
                        Dim itemHTML As HTMLItem = itemInside

                        If itemHTML.IsAttributePresent(attr) AndAlso _
                                (StringUtils.InvariantUCase(itemHTML.Attribute(attr)).Equals(StringUtils.InvariantUCase(item.Attribute(attr)))) Then
                            ' The Pop removes the top entry from the shared stack. A False
                            ' returned from this level ends only this level; a calling level's
                            ' loop goes on with its remaining children.
                            If parentStack.Count > 0 Then
                                Dim parent As String = parentStack.Pop
                                If StringUtils.InvariantUCase(parent).Equals(StringUtils.InvariantUCase("GEN:ITEMTEMPLATE")) Then
                                    Return True
                                Else
                                    Return False
                                End If
                            Else
                                Return False
                            End If
                        End If
                    End If
                    ' Only these three GEN tags are tracked; any other tag leaves the stack
                    ' unchanged.
                    If StringUtils.InvariantUCase(itemInside.TagName).Equals(StringUtils.InvariantUCase("GEN:ITEMTEMPLATE")) OrElse _
                        StringUtils.InvariantUCase(itemInside.TagName).Equals(StringUtils.InvariantUCase("GEN:TABLE")) OrElse _
                        StringUtils.InvariantUCase(itemInside.TagName).Equals(StringUtils.InvariantUCase("GEN:RECORD")) Then
                        Dim item1 As String
                        Dim parentTagName As String = ""

                        If StringUtils.InvariantUCase(itemInside.TagName).Equals(StringUtils.InvariantUCase("GEN:ITEMTEMPLATE")) Then
                            parentTagName = "GEN:ITEMTEMPLATE"
                        ElseIf StringUtils.InvariantUCase(itemInside.TagName).Equals(StringUtils.InvariantUCase("GEN:TABLE")) Then
                            parentTagName = "GEN:TABLE"
                        Else
                            parentTagName = "GEN:RECORD"
                        End If

                        item1 = CType(itemInside, HTMLItem).TagHTML
                        ' A start tag whose TagHTML has no "/>" opens a container and is pushed.
                        ' An end tag or a self-closing tag pops the top, and a pop on an empty
                        ' stack is skipped.
                        If itemInside.IsStartTag AndAlso StringUtils.InvariantUCase(item1).IndexOf(StringUtils.InvariantUCase("/>")) < 0 Then
                            parentStack.Push(parentTagName)
                        Else
                            If parentStack.Count > 0 Then
                                parentStack.Pop()
                            End If
                        End If
                    End If

                    If TypeOf (itemInside) Is NestedHTMLItem Then
                        inGenItemtemplate = CType(itemInside, NestedHTMLItem).IsGenItemInsideItemTemplate(item, itemTemplateEncountered, parentStack)
                    End If
                    If inGenItemtemplate = True Then
                        Return inGenItemtemplate
                    End If
                End While
                Return inGenItemtemplate
            End Function

            ''' <summary>
            ''' Counts open GEN:ITEMTEMPLATE tags in document order with the ByRef counter: a start
            ''' tag adds one, and any other item with that tag subtracts one. The target ID is
            ''' checked before the counter changes, and True is returned when the counter is above
            ''' zero at that point. Example: a start tag (counter 1) followed by the target gives
            ''' True. Start, end (counter 0), then the target keeps searching.
            ''' </summary>
            Public Function IsItemInsideItemTemplate(ByVal itemID As String, ByRef itemTemplateEncountered As Integer) As Boolean
                If IsNothing(Me) OrElse IsNothing(_itemList) Then
                    Return False
                End If
                Dim enumer As System.Collections.IEnumerator = _itemList.GetEnumerator
                Dim item As BaseItem
                Dim inItemTemplate As Boolean
                While enumer.MoveNext
                    item = enumer.Current
                    If StringUtils.InvariantUCase(item.ID).Equals(StringUtils.InvariantUCase(itemID)) Then
                        If itemTemplateEncountered > 0 Then
                            Return True
                        End If
                    End If
                    If StringUtils.InvariantUCase(item.TagName).Equals(StringUtils.InvariantUCase("GEN:ITEMTEMPLATE")) Then
                        If item.IsStartTag Then
                            itemTemplateEncountered = itemTemplateEncountered + 1
                        Else
                            itemTemplateEncountered = itemTemplateEncountered - 1
                        End If
                    End If

                    If TypeOf (item) Is NestedHTMLItem Then
                        inItemTemplate = CType(item, NestedHTMLItem).IsItemInsideItemTemplate(itemID, itemTemplateEncountered)
                    End If
                    If inItemTemplate = True Then
                        Return inItemTemplate
                    End If
                End While
                Return inItemTemplate
            End Function

            ''' <summary>
            ''' Same counting scheme as IsItemInsideItemTemplate, applied to GEN:TABLE. Nested
            ''' tables raise the counter above one, and each closing tag lowers it by one.
            ''' </summary>
            Public Function IsItemInsideTable(ByVal itemID As String, ByRef tableEncountered As Integer) As Boolean
                If IsNothing(Me) OrElse IsNothing(_itemList) Then
                    Return False
                End If
                Dim enumer As System.Collections.IEnumerator = _itemList.GetEnumerator
                Dim item As BaseItem
                Dim inTable As Boolean
                While enumer.MoveNext
                    item = enumer.Current
                    If StringUtils.InvariantUCase(item.ID).Equals(StringUtils.InvariantUCase(itemID)) Then
                        If tableEncountered > 0 Then
                            Return True
                        End If
                    End If
                    If StringUtils.InvariantUCase(item.TagName).Equals(StringUtils.InvariantUCase("GEN:TABLE")) Then
                        If item.IsStartTag Then
                            tableEncountered = tableEncountered + 1
                        Else
                            tableEncountered = tableEncountered - 1
                        End If
                    End If

                    If TypeOf (item) Is NestedHTMLItem Then
                        inTable = CType(item, NestedHTMLItem).IsItemInsideTable(itemID, tableEncountered)
                    End If
                    If inTable = True Then
                        Return inTable
                    End If
                End While
                Return inTable
            End Function

            ''' <summary>
            ''' Same counting scheme for GEN:RECORD. The ByRef counter holds the depth reached when
            ''' the search stops, so a caller that reuses it continues from that depth.
            ''' </summary>
            Public Function IsItemInsideRecord(ByVal itemID As String, ByRef recordEncountered As Integer) As Boolean
                If IsNothing(Me) OrElse IsNothing(_itemList) Then
                    Return False
                End If
                Dim enumer As System.Collections.IEnumerator = _itemList.GetEnumerator
                Dim item As BaseItem
                Dim inRecord As Boolean
                While enumer.MoveNext
                    item = enumer.Current
                    If StringUtils.InvariantUCase(item.ID).Equals(StringUtils.InvariantUCase(itemID)) Then
                        If recordEncountered > 0 Then
                            Return True
                        End If
                    End If
                    If StringUtils.InvariantUCase(item.TagName).Equals(StringUtils.InvariantUCase("GEN:RECORD")) Then
                        If item.IsStartTag Then
                            recordEncountered = recordEncountered + 1
                        Else
                            recordEncountered = recordEncountered - 1
                        End If
                    End If

                    If TypeOf (item) Is NestedHTMLItem Then
                        inRecord = CType(item, NestedHTMLItem).IsItemInsideRecord(itemID, recordEncountered)
                    End If
                    If inRecord = True Then
                        Return inRecord
                    End If
                End While
                Return inRecord
            End Function

            '----------------------------------------------------------------------------
            ' AppendPreviewHTML.
            ' Append preview HTML to a string buffer.
            '----------------------------------------------------------------------------
            Public Overrides Sub AppendPreviewHTML(ByRef builder As System.Text.StringBuilder)
                ' Any exception is passed to Editor.HandleException. Whatever was appended to the
                ' builder before the failure stays there, so a partial subtree can remain.
                Try
                    If IsTagHidden Then
                        Return
                    End If

                    ' Dirty items, such as after a swap or delete, refresh their ID attributes
                    ' before their tag HTML is emitted.
                    If IsDirty Then
                        UpdateIDAttributes()
                    End If

                    ' Only TD and TH cells get selectability handling; every other nested tag is
                    ' emitted with its TagPreviewHTML unchanged.
                    If (Me.TagName = "TD" OrElse Me.TagName = "TH") Then

                        Dim selectable As Boolean
                        Dim isHiddenSpecialItem As Boolean = False
                        Dim enclosingGroupID As String

                        ' When the editor itself is not selectable, selectable stays False and
                        ' isHiddenSpecialItem stays False. The cell then falls through to the
                        ' DeselectAll rewrites below.
                        selectable = (Editor.IsSelectable)
                        enclosingGroupID = ""

                        If selectable Then
                            Dim record As RecordInfo

                            record = Editor.FindRecordFromItemID(ID)

                            ' A panel that is not a hidden special group stays selectable. A cell
                            ' whose record is a placeholder becomes non-selectable but is tied to
                            ' its enclosing group, and the group's ID is used in the event
                            ' rewrite.
                            If IsAPanel AndAlso Not IsGroupAHiddenSpecialOne Then
                                selectable = True
                            ElseIf Not IsNothing(record) AndAlso record.IsPlaceHolder Then
                                selectable = False
                                isHiddenSpecialItem = True

                                Dim group As BaseItem

                                group = Editor.FindGroupFromItemID(ID)

                                If Not IsNothing(group) Then
                                    enclosingGroupID = group.ID
                                End If
                            Else
                                selectable = True
                            End If
                        End If

                        If Not selectable Then
                            If isHiddenSpecialItem Then
                                'item is there but is hidden
                                'we want it to be not clickable for deletion, but clickable for group property setting
                                TagPreviewHTML = TagPreviewHTML.Replace("this", "document.all['" & enclosingGroupID & "']")
                                ' Double-clicks are sent to DoubleClick2, and the event target set
                                ' on the line above becomes the group element instead of the cell.
                                TagPreviewHTML = TagPreviewHTML.Replace("DoubleClick(", "DoubleClick2(")
                            Else
                                ' Every other non-selectable cell has its context-menu, highlight
                                ' and double-click handlers replaced with DeselectAll. Each
                                ' rewrite is stored back into TagPreviewHTML, not into a local
                                ' copy.
                                TagPreviewHTML = TagPreviewHTML.Replace("ShowContextMenu(this);", "DeselectAll(this);")
                                TagPreviewHTML = TagPreviewHTML.Replace("ToggleBackground(this);", "DeselectAll(this);")
                                TagPreviewHTML = TagPreviewHTML.Replace("DoubleClick(this);", "DeselectAll(this);")
                                TagPreviewHTML = TagPreviewHTML.Replace("disabled=true", "disabled=false;")
                            End If
                        End If
                    End If

                    builder.Append(TagPreviewHTML)

                    ' With ShowHTML on, the raw tag markup is also shown as HTML-encoded text
                    ' right after the rendered tag; the end tag gets the same treatment below.
                    If CBool(Editor.ShowHTML) Then
                        builder.Append(HttpUtility.HtmlEncode(TagHTML))
                    End If


                    If IsNothing(_itemList) Then
                        Exit Sub
                    End If

                    Dim item As BaseItem
                    Dim i As System.Collections.IEnumerator = _itemList.GetEnumerator
                    While i.MoveNext

                        item = i.Current
                        Dim generatedTagFound As Boolean = False
                        ' A GEN:CONTROL with a Group flips the editor-wide flag. The first one turns skipping on
                        ' and the next turns it off. Because the flag is on the Editor, a pair can
                        ' span nested items and separate calls. GEN:CONTROL items themselves
                        ' always pass this check.
                        If StringUtils.InvariantUCase(item.TagName).Equals(StringUtils.InvariantUCase("GEN:CONTROL")) Then
                            If Editor.GetHtmlAttrib("Group", CType(item, HTMLItem).TagHTML) <> "" Then GEN_Control_Tag_Encountered()
                            generatedTagFound = True
                        End If
                        ' While the editor flag is on, only GEN:CONTROL items get through.
                        ' HTMLItem children are then filtered again by this item's own
                        ' IsTagHtmlAddable switch, while other item types are always appended.
                        If Editor._skipAppendingHTML = True And generatedTagFound = False Then
                            'Do not append HTML
                        Else
                            If TypeOf (item) Is HTMLItem Then
                                If IsTagHtmlAddable(item) Then
                                    item.AppendPreviewHTML(builder)
                                End If
                            Else
                                item.AppendPreviewHTML(builder)
                            End If
                        End If

                    End While

                    If CBool(Editor.ShowHTML) Then
                        builder.Append(HttpUtility.HtmlEncode(_endTagHTML))
                    End If

                    ' The end tag is appended even when every child was skipped, so the element
                    ' stays closed in the preview.
                    builder.Append(_endTagHTML)

                Catch ex As Exception
                    Editor.HandleException(ex)
                End Try
            End Sub

            ''' <summary>
            ''' Flips the editor-level skip flag. It is called once for each GEN:CONTROL that
            ''' carries a non-empty Group attribute.
            ''' </summary>
            Private Sub GEN_Control_Tag_Encountered()
                Editor._skipAppendingHTML = Not Editor._skipAppendingHTML
            End Sub

            ''' <summary>
            ''' Returns the live child list itself, so changes the caller makes act on this item
            ''' directly and do not set IsDirty.
            ''' </summary>
            Public Function GetItemList() As ArrayList
                Return _itemList
            End Function


            ''' <summary>
            ''' Emits only the children, without this item's own start or end tags and without the
            ''' GEN:CONTROL filtering that AppendPreviewHTML applies.
            ''' </summary>
            Public Overrides Sub AppendChildrenPreviewHTML(ByRef builder As System.Text.StringBuilder)
                Try
                    If IsTagHidden Then
                        Return
                    End If
                    If IsNothing(_itemList) OrElse _itemList.Count = 0 Then
                        Exit Sub
                    End If

                    Dim enumer As System.Collections.IEnumerator = _itemList.GetEnumerator
                    Dim item As BaseItem

                    While enumer.MoveNext
                        item = enumer.Current
                        item.AppendPreviewHTML(builder)
                    End While
                Catch ex As Exception
                    Editor.HandleException(ex)
                End Try
            End Sub

            ''' <summary>
            ''' Delegates to each child recursively. MyBase.DeselectAll is not called, so this
            ''' item's own Selected value is not changed here.
            ''' </summary>
            Public Overrides Sub DeselectAll()
                If IsNothing(_itemList) Then
                    Exit Sub
                End If

                Dim item As BaseItem
                Dim i As System.Collections.IEnumerator = _itemList.GetEnumerator
                While i.MoveNext
                    item = i.Current
                    item.DeselectAll()
                End While
            End Sub

            ''' <summary>
            ''' Marks only the direct children as selected; grandchildren are not visited.
            ''' </summary>
            Public Overrides Sub SelectAllChildren()
                If IsNothing(_itemList) Then
                    Exit Sub
                End If

                Dim item As BaseItem
                Dim i As System.Collections.IEnumerator = _itemList.GetEnumerator
                While i.MoveNext
                    item = i.Current
                    item.Selected = True
                End While
            End Sub

            ''' <summary>
            ''' For a TD or TH with a parent row, the index comes from the row's FindColumnByID. A
            ''' failed lookup returns 0, the same value as the first column, so callers cannot tell
            ''' the two apart. Other tags, or a cell without a parent, use the base class result.
            ''' </summary>
            Public Overrides Function ColumnIndex() As Integer
                If TagName = "TD" OrElse TagName = "TH" Then
                    If Not IsNothing(ParentItem) Then
                        Dim cell As BaseItem = Nothing
                        Dim index As Integer = 0
                        If Not ParentItem.FindColumnByID(ID, cell, index) Then
                            Return 0
                        End If
                        Return index
                    End If
                End If
                Return MyBase.ColumnIndex
            End Function

            ''' <summary>
            ''' A TR looks itself up in its parent, and a TD or TH looks up its parent row. The
            ''' position comes from FindRowByID, with 0 on a failed lookup; other tags and
            ''' parentless items use the base class.
            ''' </summary>
            Public Overrides Function RowIndex() As Integer
                If IsNothing(ParentItem) Then
                    Return MyBase.RowIndex
                End If

                Dim currentRow As NestedHTMLItem
                If TagName = "TR" Then
                    currentRow = Me
                ElseIf TagName = "TD" OrElse TagName = "TH" Then
                    currentRow = ParentItem
                Else
                    Return MyBase.RowIndex
                End If

                Dim rowItem As BaseItem = Nothing
                Dim index As Integer = 0
                If Not IsNothing(currentRow) AndAlso _
                    currentRow.ParentItem.FindRowByID(currentRow.ID, rowItem, index) Then
                    Return index
                End If
                Return 0
            End Function

            ''' <summary>
            ''' Counts the GEN: start tags among the direct children that come before item, matched
            ''' by reference. Example: [GEN:TABLE start, DIV, GEN:RECORD start, item] gives 2. If
            ''' item is not a child, every GEN: start tag is counted. The "GEN:" prefix check is
            ''' case-sensitive.
            ''' </summary>
            Public Overrides Function GENStartTagIndex(ByVal item As BaseItem) As Integer
                If IsNothing(_itemList) Then
                    Return 0
                End If
                Dim tagIndex As Integer = 0
                Dim enumer As System.Collections.IEnumerator = _itemList.GetEnumerator
                Dim itemTemp As BaseItem
                While enumer.MoveNext
                    itemTemp = enumer.Current
                    If itemTemp Is item Then
                        Exit While
                    End If
                    If itemTemp.IsStartTag AndAlso itemTemp.TagName.StartsWith("GEN:") Then
                        tagIndex += 1
                    End If
                End While
                Return tagIndex
            End Function

        End Class

    End Class


End Namespace
