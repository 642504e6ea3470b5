' Edits the page builder's HTML tree. HTMLItem moves a tag among its selectable siblings, reads
' its upper-cased attributes and finds its own position in its parent. NestedHTMLItem owns an
' ordered child list and adds, inserts, removes and searches children. Adding, inserting and
' removing children also creates MarkerItem children of type Inserted or Deleted unless
' Editor.DoNotInsertMarkers is set, and FixUpCell sets that flag while it tidies the text and line
' breaks in a TD or TH cell after a marker changes. FixUpCell then asks the enclosing table to
' drop columns and rows whose cells are all empty. A separate path, UpdateCbf, finds the NAME of
' the innermost enclosing GEN:TABLE or GEN:RECORD and writes it, with an item-template flag, onto
' the matching compositor in Editor.ComponentBinding.
#Region " Imports "

Imports System
Imports System.ComponentModel
Imports System.Collections
Imports System.Drawing
Imports System.Globalization
Imports System.Resources
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.Util
Imports GalvaVik.Parsers
Imports Compona.GUI.UI
Imports System.Web.UI
Imports System.Web
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Utils
Imports BaseClasses.Utils.StringUtils
Imports System.Text.RegularExpressions.Regex


#End Region

Namespace DesignerUI.PageBuilder

#Region " HTMLEditor class "

    Partial Public Class HTMLEditor
        Inherits HTMLUpdator

#Region " HTMLItem class "

        Partial Public Class HTMLItem
            Inherits HTMLEditor.BaseItem


            ' ----- RIGHT-CLICK MENU FUNCTIONS -----

            Overridable Function MoveItemLeft(Optional ByVal doIt As Boolean = True) As Boolean
                ' Swaps this item with the previous selectable sibling. When doIt is False,
                ' nothing is changed and the result only reports whether the move could be made,
                ' which lets a menu test the command first.
                Dim currentItem As BaseItem = Me
                Dim idx As Integer = ItemIndex()
                Dim previousSelectableItem As BaseItem = Nothing
                ' The item at index 0 has nothing before it, so it fails before any search is
                ' made; idx 0 gives leftIdx -1 and the function returns False.
                Dim leftIdx As Integer = idx - 1
                If leftIdx < 0 Then
                    Return False
                End If

                ' The neighbour comes from the parent's search for the previous selectable tag,
                ' not from the item at leftIdx, so the two may differ.
                previousSelectableItem = ParentItem.FindPreviousSelectableTag(currentItem)

                If IsNothing(previousSelectableItem) Then
                    Return False
                End If

                ' found the item to the left of this one
                If Not doIt Then Return True

                ' The parent is treated as a NestedHTMLItem to reach SwapItems, which identifies
                ' the two children by ID rather than by position.
                Dim item As NestedHTMLItem = ParentItem
                item.SwapItems(previousSelectableItem.ID, currentItem.ID)
                ' On a NestedHTMLItem, RenumberIDs is overridden with an empty body, so this call
                ' changes nothing there. IsDirty still records the change.
                RenumberIDs()
                IsDirty = True

                Return True
            End Function

            ''' <summary>
            ''' Mirror of MoveItemLeft that swaps with the next selectable sibling instead. With
            ''' doIt False it only reports whether a neighbour exists.
            ''' </summary>
            Overridable Function MoveItemRight(Optional ByVal doIt As Boolean = True) As Boolean
                Dim currentItem As BaseItem = Me
                Dim idx As Integer = ItemIndex()
                Dim nextSelectableItem As BaseItem = Nothing
                Dim rightIdx As Integer = idx + 1
                If rightIdx < 0 Then
                    Return False
                End If

                ' Success depends only on whether the parent finds a next selectable tag; no
                ' neighbour means False and no change.
                nextSelectableItem = ParentItem.FindNextSelectableTag(currentItem)

                If IsNothing(nextSelectableItem) Then
                    Return False
                End If

                ' found the item to the right of this one
                If Not doIt Then Return True

                Dim item As NestedHTMLItem = ParentItem
                item.SwapItems(nextSelectableItem.ID, currentItem.ID)
                RenumberIDs()
                IsDirty = True

                Return True
            End Function

            ' ----- END OF RIGHT-CLICK MENU FUNCTIONS -----

            Public Overrides ReadOnly Property IsHTML() As Boolean
                Get
                    Return True
                End Get
            End Property

            ''' <summary>
            ''' Default property, so item("name") reads an attribute. The name is upper-cased with
            ''' the invariant culture before the lookup, so "name" and "NAME" reach the same key.
            ''' End tags never have attributes, and a missing attribute yields "" rather than
            ''' Nothing.
            ''' </summary>
            Default Public ReadOnly Property Attribute(ByVal name As String) As String
                Get
                    Dim s As String = ""
                    If Me._isStartTag Then
                        ' The attribute list is filled before every read, so _attributes is ready
                        ' before it is indexed.
                        PopulateAttributeList()
                        s = CType(Me._attributes(name.ToUpper(CultureInfo.InvariantCulture)), String)
                        If IsNothing(s) Then
                            s = ""
                        End If
                    End If
                    Return s
                End Get
            End Property

            ''' <summary>
            ''' Uses the same upper-cased key as Attribute and is always False for an end tag. It
            ''' separates an absent attribute from one whose value is "", which Attribute alone
            ''' cannot do.
            ''' </summary>
            Public ReadOnly Property IsAttributePresent(ByVal name As String) As Boolean
                Get
                    If Not Me._isStartTag Then
                        Return False
                    End If
                    PopulateAttributeList()
                    Return Me._attributes.ContainsKey(name.ToUpper(CultureInfo.InvariantCulture))
                End Get
            End Property

            ''' <summary>
            ''' Only this item's own Selected flag is checked: the item returns itself when selected
            ''' and Nothing otherwise.
            ''' </summary>
            Public Overrides Function FindFirstSelectedTag() As BaseItem
                If Selected Then
                    Return Me
                End If
                Return Nothing
            End Function

            ''' <summary>
            ''' Gives the same answer as FindFirstSelectedTag, because it too checks only this
            ''' item's own Selected flag.
            ''' </summary>
            Public Overrides Function FindMostRecentlySelectedTag() As BaseItem
                If Selected Then
                    Return Me
                End If
                Return Nothing
            End Function

            ' if this item's parent is not set, then this item has been removed.
            ' the parent was not set because AddItem was not called on the deleted
            ' item on un-do.
            ' This method is only used by un-do.
            Public Overrides Function ItemIndex() As Integer
                ' Searches the parent for this item's ID. FindItem starts from idx 0 and, when the
                ' ID is found, idx is returned as the position.
                If Not IsNothing(ParentItem) Then
                    Dim idx As Integer
                    Dim foundParent As BaseItem = Nothing
                    idx = 0
                    ' find the parent of the specified item 
                    If ParentItem.FindItem(ID, foundParent, idx) Then
                        Return idx
                    End If
                Else
                    ' With no parent set, the position comes from the base class implementation.
                    Return MyBase.ItemIndex()
                End If
            End Function

            Public Overrides Function Delete() As Boolean
                ' Adds nothing to the base delete and passes its result through unchanged.
                Return MyBase.Delete()
            End Function

        End Class

#End Region

#Region " NestedHTMLItem class "

        Partial Public Class NestedHTMLItem
            Inherits HTMLEditor.HTMLItem

            ''' <summary>
            ''' The end tag is derived from the tag name in lower case, so tagName "TD" gives
            ''' "&lt;/td&gt;". Empty start-tag HTML gives an empty end tag as well. Every new nested
            ''' item forces the editor into a slow render.
            ''' </summary>
            Public Sub New(ByVal editor As HTMLEditor, ByVal parentItem As BaseItem, ByVal ID As String, ByVal tagName As String, ByVal isStartTag As Boolean, ByVal startTagHTML As String)
                MyBase.New(editor, parentItem, ID, tagName, isStartTag, startTagHTML)

                If startTagHTML = "" Then
                    _endTagHTML = ""
                Else
                    _endTagHTML = "</" & tagName.ToLower(CultureInfo.InvariantCulture) & ">"
                End If

                Me.Editor.ForceSlowRender()
            End Sub

            Public ReadOnly Property StartTagHTML() As String
                Get
                    Return TagHTML
                End Get

            End Property

            ''' <summary>
            ''' The getter lower-cases on every read, so a value set as "&lt;/TD&gt;" reads back as
            ''' "&lt;/td&gt;".
            ''' </summary>
            Public Property EndTagHTML() As String
                Get
                    Return _endTagHTML.ToLower(CultureInfo.InvariantCulture)
                End Get
                Set(ByVal Value As String)
                    _endTagHTML = Value
                End Set
            End Property

            ''' <summary>
            ''' Returns the live child list itself. Changing it directly skips the marker and
            ''' IsDirty handling in AddItem, InsertItem and RemoveItem.
            ''' </summary>
            Public ReadOnly Property ItemList() As ArrayList
                Get
                    Return _itemList
                End Get
            End Property

            ''' <summary>
            ''' True only when every child reports True, checked recursively through each child's
            ''' own override. A container with no children returns True.
            ''' </summary>
            Public Overrides Function AreAllGENStartTagsSelected() As Boolean
                Dim item As BaseItem
                For Each item In _itemList
                    If Not item.AreAllGENStartTagsSelected Then
                        Return False
                    End If
                Next

                Return True
            End Function

            ' lookupTable is an optional hash table provided during a delete or insert
            ' it is used to speed up on-line render operations
            Public Overrides Sub AddItemToLookupTable(ByRef lookupTable As Hashtable)
                ' An existing entry for the same ID is removed first, because Hashtable.Add throws
                ' on a duplicate key. The ID then always maps to this object, and every descendant
                ' is added in turn.
                If lookupTable.Contains(ID) Then
                    lookupTable.Remove(ID)
                End If

                lookupTable.Add(ID, Me)

                Dim item As BaseItem
                For Each item In _itemList
                    item.AddItemToLookupTable(lookupTable)
                Next
            End Sub

            ''' <summary>
            ''' Builds a pre-order list: this item first, then each child's subtree in child order.
            ''' </summary>
            Public Overrides Sub AddItemToLookupList(ByRef lookupList As ArrayList)
                lookupList.Add(Me)

                Dim item As BaseItem
                For Each item In _itemList
                    item.AddItemToLookupList(lookupList)
                Next
            End Sub

            ''' <summary>
            ''' Appends the item at the end. If it is already a child, it is removed first, so it
            ''' appears only once and moves to the end.
            ''' </summary>
            Public Overrides Sub AddItem(ByVal item As BaseItem)
                MyBase.AddItem(item)

                If _itemList.Contains(item) Then _itemList.Remove(item)
                _itemList.Add(item)
                IsDirty = True

                ' don't insert markers if you are deleting areas in the tree, or if item you are trying to mark is marker

                If Not Editor.DoNotInsertMarkers Then
                    If Not item.IsMarker Then
                        ' The marker gets this item as its parent and a fresh ID built from
                        ' IDPrefix and Editor.NewID.
                        Dim marker As New MarkerItem(Editor, Me, IDPrefix & Editor.NewID.ToString, MarkerItem.MarkerType.Inserted)
                    End If
                End If
            End Sub

            ' insert item at a given index
            Public Sub InsertItem(ByVal index As Integer, ByRef item As BaseItem)

                ' does an item exist at the index position ?
                ' if already exists at the right place don't do anything
                Dim idx As Object = _itemList.IndexOf(item)

                ' If the item already sits at the requested index, nothing happens. If it sits
                ' elsewhere, it is removed through RemoveItem, which can leave a Deleted marker
                ' unless markers are suppressed. The index is then applied to the list as it
                ' stands after that removal.
                If (idx = index) Then
                    Exit Sub
                Else
                    ' if found at the wrong place remove the item first
                    If (idx >= 0) Then
                        RemoveItem(item)
                    End If
                End If

                MyBase.AddItem(item)

                ' An index past the end is clamped to an append, so index 9 on a list of 4
                ' children inserts at 4. The index must not be negative, because ArrayList.Insert
                ' rejects that.
                If index > _itemList.Count Then
                    index = _itemList.Count
                End If

                _itemList.Insert(index, item)

                ' Only cells (TD and TH) skip the slow render; an insert into any other container
                ' forces one.
                If (Not (TagName = "TD")) And (Not (TagName = "TH")) Then
                    Editor.ForceSlowRender()
                End If

                IsDirty = True

                ' don't insert markers if you are deleting areas in the tree, or if item is marker, or if item is html tag

                If Not Editor.DoNotInsertMarkers Then
                    If Not item.IsMarker Then
                        ' Unlike AddItem, only GEN: tags get an Inserted marker here. The marker
                        ' is placed directly after the newly inserted item.
                        If item.TagName.StartsWith("GEN:") Then
                            Dim marker As New MarkerItem(Editor, Me, IDPrefix & Editor.NewID.ToString, MarkerItem.MarkerType.Inserted)
                            InsertItem(index + 1, marker)
                        End If
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Walks the children depth-first, pushing the NAME of each GEN:TABLE or GEN:RECORD
            ''' start tag ("" when unnamed) and popping at the matching end tags. When a child with
            ''' childItem's NAME is reached, the top of nameStack is the innermost open GEN
            ''' container. For example, GEN:TABLE Orders, then GEN:RECORD Row, then the match leaves
            ''' "Row" on top. The same stack is shared by every recursive call.
            ''' </summary>
            Public Function GetParentControlName(ByVal childItem As HTMLItem, ByRef nameStack As Stack) As Boolean

                Dim controlName As String = "NAME"

                If IsNothing(Me) Then
                    Return False
                End If
                If IsNothing(_itemList) Then
                    Return False
                End If

                Dim item As BaseItem
                For Each item In _itemList

                    If TypeOf item Is HTMLItem Then
                        Dim eachHtml As HTMLItem = CType(item, HTMLItem)

                        ' Items match by NAME, compared case-insensitively, not by object
                        ' identity, and the first such item ends the search. This check comes
                        ' before the push, so a matching GEN:TABLE does not push its own name.
                        If eachHtml.IsAttributePresent(controlName) AndAlso childItem.IsAttributePresent(controlName) Then
                            If (InvariantUCase(eachHtml.Attribute(controlName))).Equals(InvariantUCase(childItem.Attribute(controlName))) Then
                                Return True
                            End If
                        End If
                    End If

                    ' Pushes and pops follow the document order of start and end tag items. An end
                    ' tag met with an empty stack is ignored instead of popping.
                    If item.IsStartTag AndAlso (InvariantUCase(item.TagName)).Equals(InvariantUCase("GEN:TABLE")) Then
                        Dim curItem As HTMLItem = CType(item, HTMLItem)
                        Dim parentContainerControl As String = ""
                        If curItem.IsAttributePresent(controlName) Then
                            parentContainerControl = curItem.Attribute(controlName)
                        End If
                        nameStack.Push(parentContainerControl)
                    ElseIf item.IsStartTag AndAlso (InvariantUCase(item.TagName)).Equals(InvariantUCase("GEN:RECORD")) Then
                        Dim curItem As HTMLItem = CType(item, HTMLItem)
                        Dim parentContainerControl As String = ""
                        If curItem.IsAttributePresent(controlName) Then
                            parentContainerControl = curItem.Attribute(controlName)
                        End If
                        nameStack.Push(parentContainerControl)
                    ElseIf (Not item.IsStartTag) AndAlso (InvariantUCase(item.TagName)).Equals(InvariantUCase("GEN:TABLE")) Then
                        If Not IsNothing(nameStack) AndAlso (Not (nameStack.Count = 0)) Then
                            nameStack.Pop()
                        End If
                    ElseIf Not (item.IsStartTag) AndAlso (InvariantUCase(item.TagName).Equals(InvariantUCase("GEN:RECORD"))) Then
                        If Not IsNothing(nameStack) AndAlso (Not (nameStack.Count = 0)) Then
                            nameStack.Pop()
                        End If
                    End If

                    ' Descends into nested children with the same stack, so containers opened at
                    ' any depth are tracked. A True from below ends the whole walk immediately.
                    If TypeOf item Is NestedHTMLItem Then
                        Dim curItem As NestedHTMLItem = CType(item, NestedHTMLItem)

                        If curItem.GetParentControlName(childItem, nameStack) Then
                            Return True
                        End If
                    End If

                Next item
                Return False
            End Function

            ''' <summary>
            ''' Collects into itemList every child of the given item whose tag starts with GEN, and
            ''' descends into other nested children. A nested child whose tag starts with GEN
            ''' matches the first branch, so it is added but its own children are not visited.
            ''' </summary>
            Public Sub GetGenItemsInsideNestedItem(ByVal item As NestedHTMLItem, ByRef itemList As ArrayList)
                Dim eachItem As BaseItem
                Dim controlName As String = "NAME"

                If IsNothing(item) Then Exit Sub
                If IsNothing(item.ItemList) Then Exit Sub
                ' A Nothing item, a missing child list or an empty child list leaves itemList
                ' unchanged.
                If item.ItemList.Count <= 0 Then Exit Sub

                Dim genItem As NestedHTMLItem
                For Each eachItem In item.ItemList
                    If (TypeOf eachItem Is HTMLItem) AndAlso InvariantUCase(eachItem.TagName).StartsWith(InvariantUCase("GEN")) Then
                        itemList.Add(CType(eachItem, HTMLItem))
                    ElseIf TypeOf eachItem Is NestedHTMLItem Then
                        genItem = CType(eachItem, NestedHTMLItem)
                        genItem.GetGenItemsInsideNestedItem(genItem, itemList)
                    End If
                Next
            End Sub

            ''' <summary>
            ''' Acts only on HTML items whose tag starts with GEN. It finds the innermost enclosing
            ''' GEN container name, then the item-template state, and writes both to the compositor
            ''' named by the item's NAME.
            ''' </summary>
            Public Function UpdateCbf(ByVal item As BaseItem) As Boolean
                If (TypeOf item Is HTMLItem) AndAlso InvariantUCase(item.TagName).StartsWith(InvariantUCase("GEN")) Then
                    Dim htmlChild As HTMLItem = CType(item, HTMLItem)
                    Dim parentControlName As String = ""

                    Dim stackOfParents As New Stack
                    Me.GetParentControlName(htmlChild, stackOfParents)

                    ' we will only have one entry in the Stack, but we will use a stack to confirm
                    If (stackOfParents.Count > 0) Then
                        ' Pop takes the most recently pushed name. When the stack is empty, the
                        ' name stays "", and WriteToCbf then removes InsideControl.
                        parentControlName = CType(stackOfParents.Pop(), String)
                    End If

                    Dim lengthTillTemplate As Integer = 0
                    Dim isInsideItemTemplate As Boolean
                    ' The stack is cleared before it is reused for the item-template search, and
                    ' lengthTillTemplate starts at 0.
                    stackOfParents.Clear()

                    isInsideItemTemplate = Me.IsGenItemInsideItemTemplate(htmlChild, lengthTillTemplate, stackOfParents)

                    Me.UpdateCbFRecursively(htmlChild, parentControlName, isInsideItemTemplate)


                End If
            End Function

            ''' <summary>
            ''' Each attribute is either written or removed, so the compositor matches the current
            ''' state rather than keeping old values. Nothing is written when no compositor exists
            ''' under compositorName.
            ''' </summary>
            Private Sub WriteToCbf(ByVal compositorName As String, ByVal parentControlName As String, ByVal isInsideItemTemplate As Boolean)

                If Me.Editor.ComponentBinding.IsCompositorExisting(compositorName) Then
                    Dim comp As ComponentDefinitions.ComponentAttributeGroup = Me.Editor.ComponentBinding.GetCompositor(compositorName)

                    ' Nested Data Region
                    If parentControlName <> "" Then
                        comp.CreateOrUpdateAttribute("InsideControl", parentControlName)
                    Else
                        If comp.IsAttributePresent("InsideControl") Then
                            comp.RemoveAttribute("InsideControl")
                        End If

                    End If

                    If isInsideItemTemplate Then
                        ' True.ToString() gives "True", which is lower-cased to "true" before it
                        ' is stored.
                        comp.CreateOrUpdateAttribute("InsideItemTemplate", InvariantLCase(True.ToString()))
                    Else
                        If comp.IsAttributePresent("InsideItemTemplate") Then
                            comp.RemoveAttribute("InsideItemTemplate")
                        End If
                    End If
                End If

            End Sub

            ''' <summary>
            ''' Uses the item's NAME as the compositor name ("" when absent) and handles only this
            ''' one item; descendants are not visited.
            ''' </summary>
            Private Sub UpdateCbFRecursively(ByVal item As HTMLItem, ByVal parentControlName As String, ByVal isInsideItemTemplate As Boolean)
                Dim compositorName As String = ""

                If item.IsAttributePresent("NAME") Then
                    compositorName = item.Attribute("NAME")
                End If

                Me.WriteToCbf(compositorName, parentControlName, isInsideItemTemplate)
            End Sub

            ''' <summary>
            ''' The Deleted marker goes in at the item's current index before the removal, pushing
            ''' the item one place right. Removing A,B,C's B therefore gives A,M,C. ItemIndex must
            ''' be read while the item is still in the list.
            ''' </summary>
            Public Overrides Sub RemoveItem(ByVal item As BaseItem)
                If Not Editor.DoNotInsertMarkers Then
                    If Not item.IsMarker Then
                        Dim marker As New MarkerItem(Editor, Me, IDPrefix + Editor.NewID.ToString, MarkerItem.MarkerType.Deleted)
                        InsertItem(item.ItemIndex, marker)
                    End If
                End If

                MyBase.RemoveItem(item)
                _itemList.Remove(item)
                IsDirty = True
            End Sub

            ''' <summary>
            ''' Clears IsDirty only on immediate children; this item and deeper descendants keep
            ''' their flags.
            ''' </summary>
            Public Overrides Sub CleanAllChildren()
                Dim eachItem As BaseItem
                For Each eachItem In _itemList
                    eachItem.IsDirty = False
                Next
            End Sub

            ''' <summary>
            ''' A non-cell item hands the whole job to its nearest cell when one exists. Otherwise
            ''' only immediate children whose TagName is MARKER are deleted.
            ''' </summary>
            Public Overrides Sub DeleteAllMarkers()

                ' no marker deletions above a TD
                ' Ask the TD above this item to delete all markers for its children
                ' (except for cells, AND headers)
                If (TagName <> "TD") And (TagName <> "TH") Then
                    Dim nearestCell As BaseItem = FindNearestCell()
                    If Not IsNothing(nearestCell) Then
                        nearestCell.DeleteAllMarkers()
                        Exit Sub
                    End If
                End If
                ' if you get here then no cell item was found above this item
                ' therefore, delete all markers for all immediate children of this item
                Dim child As BaseItem

                ' Markers are gathered into a separate list before any is deleted, so no deletion
                ' happens while _itemList is being enumerated.
                Dim markersToDelete As New ArrayList(10)
                For Each child In _itemList
                    If (child.TagName = "MARKER") Then
                        markersToDelete.Add(child)
                    End If
                Next

                Dim marker As BaseItem
                For Each marker In markersToDelete
                    marker.Delete()
                Next
            End Sub

            ''' <summary>
            ''' Because the body is empty, renumbering requested on a nested item, such as the call
            ''' in MoveItemLeft, changes nothing here.
            ''' </summary>
            Public Overrides Sub RenumberIDs()
                ' GEN & End GEN tags are no longer renumbered with the same number,
                ' since start and end items are not paired up by ID
            End Sub

            ''' <summary>
            ''' Deselects only immediate children that are selected and whose tag starts with GEN:;
            ''' deeper items keep their selection.
            ''' </summary>
            Public Sub DeselectAllGENTags()
                If IsNothing(_itemList) Then
                    Exit Sub
                End If
                Dim curItemIndex As Integer = 0
                Dim loopItem As BaseItem
                For Each loopItem In _itemList
                    If (loopItem.Selected AndAlso loopItem.TagName.StartsWith("GEN:")) Then
                        loopItem.Selected = False
                    End If
                Next
            End Sub

            ''' <summary>
            ''' Works only when this item is a TD or TH start tag and the changed child is a marker
            ''' that is not a Bookmark; every other call returns at the guards.
            ''' </summary>
            Public Overrides Sub FixUpCell(ByVal itemThatChanged As BaseItem)
                ' used to strip out extraneous text
                ' this function is called whenever a marker is removed from a cell.
                ' -- strip out blank text that is not separated from a GEN control
                ' by linefeeds - these are extra labels
                ' -- replace other text with linefeeds if they are not separated

                If IsNothing(itemThatChanged) Then
                    Exit Sub
                End If

                If itemThatChanged.TagName <> "MARKER" Then
                    Exit Sub
                End If

                If Not Me.IsStartTag Then
                    Exit Sub
                End If

                If (TagName <> "TD") And (TagName <> "TH") Then
                    Exit Sub
                End If

                ' get here only if cell and marker item changing
                Dim startItem As Integer
                ' Despite its name, currentCell holds the nearest TABLE ancestor. It is used at
                ' the end to delete empty rows and columns around this cell.
                Dim currentCell As NestedHTMLItem = FindNearestTable()

                Dim changedMarker As MarkerItem = CType(itemThatChanged, MarkerItem)

                ' don't care about bookmark deletions
                If changedMarker.Type = MarkerItem.MarkerType.Bookmark Then
                    Exit Sub
                End If

                ' add extra breaks within cell only if there is tabular data in cell
                ' for case of mini-report within a data cell
                Dim childRecord As RecordInfo = Editor.FindRecordFromItemID(ID)

                ' The cell counts as tabular when the record found by this cell's ID is a table
                ' panel, or, as checked next, when the cell already holds a BR.
                Dim hasTabularData As Boolean = False

                If Not IsNothing(childRecord) Then
                    hasTabularData = childRecord.IsTablePanel
                End If

                ' The GEN start tag count is taken before any change, and the checks after the
                ' loop rely on this earlier value.
                Dim numberOfGenTags As Integer = GetNumberOfGENStartTags()

                ' Markers are suppressed for the whole pass, so the deletions and insertions below
                ' do not create new markers. The flag is reset before the row and column cleanup.
                Editor.DoNotInsertMarkers = True

                Dim cellText As TextItem
                Dim previousGenItem As BaseItem = Nothing
                Dim nextTextItem As BaseItem = Nothing
                Dim insertedItem As BaseItem = Nothing

                ' The loop walks a copy of the children, because it deletes and inserts items in
                ' _itemList as it goes.
                Dim savedChildItems As ArrayList = New ArrayList(CType(ItemList, ICollection))

                Dim item As BaseItem
                Dim childHTML As HTMLItem

                Select Case (hasTabularData)
                    Case False
                        ' a cell that already holds a <BR> is treated as tabular data
                        For Each item In savedChildItems
                            If item.TagName = "BR" Then
                                hasTabularData = True
                                Exit For
                            End If
                        Next
                End Select

                ' previousGenItem holds the last GEN tag that has no separator after it yet.
                ' nextTextItem holds the text or BR that became the latest separator, and the last
                ' one still held is deleted after the loop.
                For Each childItem As BaseItem In savedChildItems

                    startItem = childItem.ItemIndex()
                    Select Case (childItem.IsMarker)
                        Case False

                            If childItem.IsText Then
                                ' -- strip out blank text that is not separated from a GEN control
                                '    by linefeeds - these are extra labels
                                cellText = CType(childItem, TextItem)

                                If Not hasTabularData Then
                                    ' Only non-tabular text that starts or ends with whitespace,
                                    ' or contains SpecialNBSP, is examined. Before any GEN tag,
                                    ' such text is deleted when it is all whitespace or exactly
                                    ' SpecialNBSP, so "  " is removed and " x " is kept.
                                    If (Char.IsWhiteSpace(CType(cellText.Text.Substring(0, 1), Char))) OrElse
                                            Char.IsWhiteSpace(CType(cellText.Text.Substring(cellText.Text.Length - 1, 1), Char)) OrElse
                                            (cellText.Text.IndexOf(SpecialNBSP) >= 0) Then


                                        If IsNothing(previousGenItem) Then
                                            ' no previous GEN start item
                                            ' strip out text if all whitespace
                                            Dim allWhiteSpace As Boolean = True
                                            Dim singlechar As Char
                                            For Each singlechar In cellText.Text
                                                If Not Char.IsWhiteSpace(singlechar) Then
                                                    allWhiteSpace = False
                                                    Exit For
                                                End If
                                            Next

                                            If allWhiteSpace OrElse (cellText.Text = SpecialNBSP) Then
                                                cellText.Delete()
                                            End If
                                            ' else leave this text alone
                                        Else
                                            ' means there is a 'previous' GEN START item

                                            ' don't delete or modify the text
                                            ' merely reset the previousGenItem
                                            ' and set the 'nextTextItem'
                                            previousGenItem = Nothing
                                            nextTextItem = childItem
                                        End If
                                    End If

                                End If ' has tabular data

                            Else   ' not text
                                If childItem.IsHTML Then

                                    childHTML = CType(childItem, HTMLItem)

                                    ' GEN tags whose name contains BUTTON are ignored here. The
                                    ' first GEN tag is only remembered. A later GEN tag with no
                                    ' separator since the previous one gets a CRLF text inserted
                                    ' after the previous tag's furthest bundled end tag, and in
                                    ' tabular cells a BR is inserted at the same position ahead of
                                    ' it. For example, an end tag at 2 gives the CRLF at 3, and
                                    ' the BR then takes 3 and pushes the CRLF to 4.
                                    If childHTML.TagName.StartsWith("GEN:") AndAlso (childHTML.TagName.IndexOf("BUTTON") < 0) Then
                                        If IsNothing(previousGenItem) Then
                                            ' do not insert a <BR> after a BEGIN gen tag if there is no prior
                                            ' GEN tag
                                            nextTextItem = Nothing
                                            previousGenItem = childHTML
                                        Else
                                            ' insert a line break after the bundled end tag of the previous
                                            ' GEN tag (except for BUTTON)
                                            Dim endTagIndex As Integer = Editor.FindFurthestBundledEndTag(previousGenItem)

                                            Dim posForBreak As Integer = endTagIndex + 1
                                            insertedItem = New TextItem(Editor, Me, IDPrefix & Editor.NewID.ToString, vbCrLf)
                                            InsertItem(posForBreak, insertedItem)

                                            If hasTabularData Then
                                                insertedItem = New HTMLItem(Editor, Me, IDPrefix & Editor.NewID.ToString, "BR", True, SpecialBRTag)
                                                InsertItem(posForBreak, insertedItem)
                                            End If

                                            nextTextItem = Nothing
                                            previousGenItem = childHTML
                                        End If
                                    Else
                                        ' not a genTag
                                        If childHTML.TagName = "BR" Then
                                            If hasTabularData Then
                                                If IsNothing(previousGenItem) Then
                                                    If (childHTML.TagHTML = SpecialBRTag) Then
                                                        childHTML.Delete()
                                                    End If
                                                Else
                                                    ' has previous GEN item
                                                    ' leave text and BR
                                                    previousGenItem = Nothing
                                                    nextTextItem = childItem
                                                End If
                                            End If

                                        End If
                                    End If

                                End If
                            End If


                    End Select
                Next childItem

                ' handle cells with no nbsp & nothing in them
                If Not IsThereNonWhitespaceText() Then
                    If numberOfGenTags = 0 Then
                        cellText = New TextItem(Editor, Me, IDPrefix & Editor.NewID.ToString, SpecialNBSP)
                    End If
                End If
                ' remove a leading nbsp when there is other text and one GEN tag
                If IsThereNonWhitespaceText() Then
                    If numberOfGenTags = 1 Then
                        Dim genChildItem As BaseItem = CType(_itemList(0), BaseItem)
                        If Not IsNothing(genChildItem) Then
                            If genChildItem.IsText Then
                                Dim genTextItem As TextItem = CType(genChildItem, TextItem)
                                If genTextItem.Text = SpecialNBSP Then
                                    genTextItem.Delete()
                                End If
                            End If
                        End If
                    End If
                End If

                ' A separator that is still remembered followed the last GEN tag with no further
                ' GEN tag after it, so it is removed.
                If Not IsNothing(nextTextItem) Then
                    nextTextItem.Delete()
                End If
                Editor.DoNotInsertMarkers = False
                ' if in a table, check for empty rows and columns
                If Not IsNothing(currentCell) Then
                    ' This cell is passed so the table can work out which row and column to test
                    ' for emptiness.
                    currentCell.DeleteRowAndColumnIfEmpty(Me)
                End If

            End Sub

            ''' <summary>
            ''' Tests the column first and then the row, each against the same cell.
            ''' </summary>
            Public Overrides Sub DeleteRowAndColumnIfEmpty(ByVal item As BaseItem)

                DeleteColumnIfEmpty(item)
                DeleteRowIfEmpty(item)

            End Sub

            ''' <summary>
            ''' Keeps the row if any cell at column indices 0 to GetNumberOfColumns - 1 has
            ''' non-empty children; a missing cell at an index counts as empty. An all-empty row is
            ''' deleted only when Editor.OkayToDeleteEmptyStuff allows it. Editor IDs are renumbered
            ''' before any index is read.
            ''' </summary>
            Public Overrides Sub DeleteRowIfEmpty(ByVal item As BaseItem)
                Editor.RenumberIDs()

                Dim i As Integer
                Dim currentRow As BaseItem

                ' get cell & row Index
                Dim currentRowIndex As Integer = item.RowIndex()

                Dim currentTable As NestedHTMLItem = Me
                ' Works whether it is called on the TABLE itself or on any descendant; with no
                ' TABLE ancestor it does nothing.
                If Not (TagName = "TABLE") Then
                    currentTable = FindNearestTable()
                End If

                If IsNothing(currentTable) Then
                    Exit Sub
                End If

                If Not currentTable.FindRowByIndex(currentRowIndex, currentRow, True) Then
                    Exit Sub
                End If


                '  loop thru the cell index offsets  -  is there another cell there ?
                '  if there is a non-empty cell present - just exit
                For i = 0 To currentTable.GetNumberOfColumns - 1
                    Dim currentCell As NestedHTMLItem = Nothing
                    If currentRow.FindColumnByIndex(i, currentCell, True) Then
                        If Not currentCell.AreAllChildrenEmpty(False) Then
                            Exit Sub
                        End If
                    End If
                Next


                ' see if the code has the rights to delete stuff before doing anything
                If Editor.OkayToDeleteEmptyStuff Then
                    ' else delete it
                    currentRow.Delete()
                End If

            End Sub

            ''' <summary>
            ''' The first pass aborts if any row has a non-empty cell at cellIndex. The second pass
            ''' visits every row: a spanning cell loses one from its COLSPAN, and any other cell is
            ''' deleted. For example, COLSPAN "3" becomes "2", while a missing value, a non-numeric
            ''' value or one of 0 or less counts as 1 and the cell is deleted.
            ''' </summary>
            Public Overrides Sub DeleteColumnIfEmpty(ByVal item As BaseItem)

                Editor.RenumberIDs()

                ' get cell & row Index
                Dim cellIndex As Integer = item.ColumnIndex()

                Dim currentTable As NestedHTMLItem = Me
                If Not (TagName = "TABLE") Then
                    currentTable = FindNearestTable()
                End If

                If IsNothing(currentTable) Then
                    Exit Sub
                End If

                Dim currentRow As BaseItem
                Dim currentCell As NestedHTMLItem

                ' first pass
                '  loop thru the rows  -  is there a cell with the same cell index there ?
                '  if there is a non-empty cell present at the same cellIndex - just exit
                Dim j As Integer
                For j = 0 To currentTable.GetNumberOfRows - 1
                    If currentTable.FindRowByIndex(j, currentRow, True) Then

                        currentCell = Nothing
                        If currentRow.FindColumnByIndex(cellIndex, currentCell, True) Then


                            If Not currentCell.AreAllChildrenEmpty(False) Then
                                Exit Sub
                            End If
                        End If
                    End If
                Next


                Dim colSpanInt As Integer

                ' 2nd pass deletes the column, or reduces the colspan of spanning cells

                Dim i As Integer
                ' Permission is checked for each cell, so a refusal leaves that row's cell
                ' untouched while the loop continues.
                For i = 0 To currentTable.GetNumberOfRows - 1
                    If currentTable.FindRowByIndex(i, currentRow, True) Then

                        currentCell = Nothing
                        If currentRow.FindColumnByIndex(cellIndex, currentCell, True) Then
                            ' see if the code has the rights to delete stuff before doing anything
                            If Editor.OkayToDeleteEmptyStuff Then

                                Dim colSpanString As String = currentCell.Attribute("COLSPAN")
                                colSpanInt = 1
                                If colSpanString <> "" Then
                                    Try
                                        ' A value that cannot be parsed throws inside
                                        ' Integer.Parse. The exception is caught, and colSpanInt
                                        ' keeps its default of 1.
                                        colSpanInt = Integer.Parse(colSpanString)
                                    Catch ex As Exception
                                        Dim locErrorString As String = ""
                                    End Try

                                    If colSpanInt <= 0 Then
                                        colSpanInt = 1
                                    End If
                                End If
                                If colSpanInt > 1 Then
                                    colSpanInt = colSpanInt - 1
                                    currentCell.ReplaceAttribute("COLSPAN", colSpanInt.ToString)
                                Else
                                    ' if you get here the colSpan is 1 or no colSpan is specified, just delete the cell
                                    currentCell.Delete()
                                End If
                            End If
                        End If
                    End If
                Next

            End Sub

            ''' <summary>
            ''' Looks only at immediate children and returns the first selectable GEN: start tag in
            ''' child order, or Nothing.
            ''' </summary>
            Public Function FindFirstGENStartTag() As BaseItem
                If IsNothing(_itemList) Then
                    Return Nothing
                End If
                Dim eachItem As BaseItem
                For Each eachItem In _itemList
                    If eachItem.IsStartTag AndAlso eachItem.TagName.StartsWith("GEN:") AndAlso eachItem.IsSelectable Then
                        Return eachItem
                    End If
                Next
                Return Nothing
            End Function

            ''' <summary>
            ''' Counts selectable GEN: start tags among immediate children only; nested descendants
            ''' are not counted.
            ''' </summary>
            Public Overrides Function GetNumberOfGENStartTags() As Integer
                If (IsNothing(_itemList)) OrElse (_itemList.Count = 0) Then
                    Return 0
                End If
                Dim count As Integer = 0
                Dim eachItem As BaseItem
                For Each eachItem In _itemList
                    If eachItem.IsStartTag AndAlso eachItem.IsSelectable _
                    AndAlso eachItem.TagName.StartsWith("GEN:") Then
                        count += 1
                    End If
                Next
                Return count
            End Function

            ''' <summary>
            ''' Counts selectable start tags among immediate children whose TagName equals tagName
            ''' exactly, such as "GEN:FIELDVALUE".
            ''' </summary>
            Private Function GetNumberOfAGENStartTags(ByVal tagName As String) As Integer
                If IsNothing(_itemList) Then
                    Return 0
                End If
                Dim count As Integer = 0
                Dim Item As BaseItem

                For Each Item In _itemList
                    If Item.IsStartTag AndAlso Item.IsSelectable Then
                        Dim s As String = Item.TagName
                        Select Case s
                            Case tagName
                                count += 1
                        End Select
                    End If
                Next
                Return count
            End Function

            Public Overrides Function GetNumberOfGENFieldValueStartTags() As Integer
                Return GetNumberOfAGENStartTags("GEN:FIELDVALUE")
            End Function

            Public Overrides Function GetNumberOfGENFieldLabelStartTags() As Integer
                Return GetNumberOfAGENStartTags("GEN:FIELDLABEL")
            End Function

            Public Overrides Function GetNumberOfGENFieldFilterStartTags() As Integer
                Return GetNumberOfAGENStartTags("GEN:FIELDFILTER")
            End Function

            ''' <summary>
            ''' The search starts at this item, so a TABLE returns itself, and then climbs through
            ''' the ParentItem links. It returns Nothing once no parent is left.
            ''' </summary>
            Public Overrides Function FindNearestTable() As NestedHTMLItem
                Dim nestedItem As NestedHTMLItem = Me
                While Not IsNothing(nestedItem)
                    If nestedItem.TagName = "TABLE" Then
                        Return nestedItem
                    End If
                    nestedItem = CType(nestedItem.ParentItem, NestedHTMLItem)
                End While
                Return Nothing
            End Function

            ''' <summary>
            ''' Same upward climb as FindNearestTable, stopping at the first TR, which may be this
            ''' item itself.
            ''' </summary>
            Public Overrides Function FindNearestRow() As NestedHTMLItem
                Dim nestedItem As NestedHTMLItem = Me
                While Not IsNothing(nestedItem)
                    If nestedItem.TagName = "TR" Then
                        Return nestedItem
                    End If
                    nestedItem = CType(nestedItem.ParentItem, NestedHTMLItem)
                End While
                Return Nothing
            End Function

            ''' <summary>
            ''' Holds the children in document order. It is created with the item, and only the
            ''' methods above keep it consistent with markers and IsDirty.
            ''' </summary>
            Private _itemList As New ArrayList
            ''' <summary>
            ''' Set by the constructor or the EndTagHTML setter and lower-cased on every read.
            ''' </summary>
            Private _endTagHTML As String
            ' sets the doNotAddGenControl to true if need to remove ID attribute from the html tag.
            Private _doNotAddGenControl As Boolean = False

        End Class

#End Region

    End Class

#End Region ' class HTMLEditor

End Namespace
