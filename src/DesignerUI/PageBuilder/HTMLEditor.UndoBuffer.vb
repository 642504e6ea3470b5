Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.DesignerUI

Imports BaseClasses.Utils

Namespace DesignerUI.PageBuilder

    Partial Public Class HTMLEditor
        Inherits HTMLUpdator

#Region "UndoBuffer"

        'A structure to store data about a Undo/Redo
        ' change frame
        Private Class UndoChangeFrame

            Private _html As String
            Private _sourceCode As String
            Private _controlsCode As String
            Private _selectedItems As String
            Private _componentBindings As String
            Private _scrollLeft As String
            Private _scrollTop As String
            Private _collapsedGroups As String
            Private _unsaved As Boolean

            Public Sub New(ByVal HTML As String, ByVal selectedItems As String, ByVal XML As String, ByVal scrollLeft As String, _
                           ByVal scrollTop As String, ByVal collapsedGroups As String, ByVal firstFrame As Boolean, _
                           ByVal sourceCode As String, ByVal controlsCode As String)
                _html = HTML
                _selectedItems = selectedItems
                _componentBindings = XML
                _scrollLeft = scrollLeft
                _scrollTop = scrollTop
                _collapsedGroups = collapsedGroups
                ' The first frame of a buffer starts saved. Every later frame starts unsaved.
                _unsaved = Not (firstFrame)
                _sourceCode = sourceCode
                _controlsCode = controlsCode
            End Sub

            Public ReadOnly Property HTML() As String
                Get
                    Return _html
                End Get
            End Property

            Public ReadOnly Property SourceCode() As String
                Get
                    Return _sourceCode
                End Get
            End Property

            Public ReadOnly Property ControlsCode() As String
                Get
                    Return _controlsCode
                End Get
            End Property

            Public ReadOnly Property SelectedItems() As String
                Get
                    Return _selectedItems
                End Get
            End Property

            Public ReadOnly Property ComponentBindings() As String
                Get
                    Return _componentBindings
                End Get
            End Property

            Public ReadOnly Property ScrollLeft() As String
                Get
                    Return _scrollLeft
                End Get
            End Property

            Public ReadOnly Property Scrolltop() As String
                Get
                    Return _scrollTop
                End Get
            End Property

            Public ReadOnly Property CollapsedGroups() As String
                Get
                    Return _collapsedGroups
                End Get
            End Property


            Public Property Unsaved() As Boolean
                Get
                    Return _unsaved
                End Get
                Set(ByVal value As Boolean)
                    _unsaved = value
                End Set
            End Property

            'Calculate the size of the frame.
            Public ReadOnly Property Size() As Integer
                Get
                    ' This is a length in characters, summed over all eight strings. Every field
                    ' must be non-Nothing, because reading Length on Nothing throws
                    ' NullReferenceException, and Push reads Size for each new frame.
                    Return (HTML.Length + SelectedItems.Length + ComponentBindings.Length + ScrollLeft.Length + _
                    Scrolltop.Length + CollapsedGroups.Length + SourceCode.Length + ControlsCode.Length)
                End Get
            End Property

            'Return false if the change frame 1) is null or 2) is not the same type
            'as this change frame or 3) is the same type but whose contents is not
            'the same as this change frame.
            Public Overloads Function Equals(ByVal obj As Object) As Boolean
                ' Only HTML, ComponentBindings, CollapsedGroups, ControlsCode and SourceCode are
                ' compared. SelectedItems, ScrollLeft, ScrollTop and Unsaved are ignored, so a
                ' push that only changes selection or scroll position counts as the same frame and
                ' does not add an undo step. Visual Basic string comparison treats Nothing and ""
                ' as equal here.
                If IsNothing(obj) Then
                    Return False
                End If

                If Not TypeOf obj Is UndoChangeFrame Then
                    Return False
                End If

                Dim changeFrame As UndoChangeFrame = obj

                'Added "ComponentBindings" to the comparison so that when
                'Undoing something, the flag is set to indicate that the 
                'Component Binding document needs to be saved for the Undo 
                'to be persistent. Note that collapsedGroups is only used 
                'for non-PagedComponent undo.
                If HTML <> changeFrame.HTML OrElse ComponentBindings <> changeFrame.ComponentBindings OrElse _
                        Not (CollapsedGroups = changeFrame.CollapsedGroups) OrElse _
                        Not (ControlsCode = changeFrame.ControlsCode) OrElse Not (SourceCode = changeFrame.SourceCode) Then
                    Return False
                End If

                Return True
            End Function
        End Class


        'HTMLEditor's undo buffer.
        Private Class UndoBuffer

            ''' <summary>
            ''' The list starts with capacity MinNumberOfUndos * 3 = 30. Push may raise
            ''' MaxTotalBufferSize for large frames.
            ''' </summary>
            Private MinNumberOfUndos As Integer = 10 '10 previous changes at least.
            Private MaxTotalBufferSize As Integer = 500000 '1/2 Meg by default.

            'This delimiter is also used in HTMLEditor.Vb. These should be kept in sync
            'Setter selection list delimiter characters
            Public Const SelectionItemSeparator As String = ";"

            'Current state of the buffer.
            Private _changes As ArrayList = New ArrayList(MinNumberOfUndos * 3)
            ''' <summary>
            ''' -1 means no frame has been pushed yet. After the first push it is always a valid
            ''' index into _changes.
            ''' </summary>
            Private _currentChange As Integer = -1

            Public ReadOnly Property CurrentChange() As Integer
                Get
                    Return _currentChange
                End Get
            End Property

            'Return true if there are unsaved changes.
            Public Property AreThereUnsavedChanges() As Boolean
                Get
                    ' A single frame is the initial state and never counts as unsaved. With no
                    ' frames, GetChange(-1) returns Nothing and the result is also False.
                    If _changes.Count = 1 Then
                        Return False
                    End If

                    Dim changeFrame As UndoChangeFrame = GetChange(_currentChange)

                    If IsNothing(changeFrame) Then
                        Return False
                    End If

                    Return changeFrame.Unsaved
                End Get

                'Set the unsaved state of the current change.
                Set(ByVal value As Boolean)
                    ' Setting True changes no frame, because new frames already start unsaved from
                    ' their constructor. It only refreshes the save state.
                    If value Then
                        UpdateUnsavedChanges()
                        Return
                    End If

                    'Mark all changes as unsaved, then mark the current change as saved.
                    For i As Integer = 0 To _changes.Count - 1
                        ' Every frame except the current one is marked unsaved. After a save,
                        ' undoing or redoing away from the saved frame then reports unsaved
                        ' changes, and coming back to it reports none.
                        GetChange(i).Unsaved = True
                    Next
                    Dim changeFrame As UndoChangeFrame = GetChange(_currentChange)

                    If Not IsNothing(changeFrame) Then
                        changeFrame.Unsaved = value
                    End If

                    UpdateUnsavedChanges()
                End Set
            End Property

            'Return the total size of the undo buffer.
            Public ReadOnly Property Size() As Integer
                Get
                    Dim totalSize As Integer = 0

                    For i As Integer = 0 To _changes.Count - 1
                        totalSize += GetChange(i).Size
                    Next

                    Return totalSize
                End Get
            End Property

            'Return the number of changes currently in the
            'buffer.
            Public ReadOnly Property NumberOfChanges() As Integer
                Get
                    Return _changes.Count
                End Get
            End Property


            'Return a change from the list of changes.
            Private Function GetChange(ByVal index As Integer) As UndoChangeFrame
                ' Out-of-range indexes, including -1 on an empty buffer, return Nothing instead of
                ' throwing.
                If index < 0 OrElse index >= _changes.Count Then
                    Return Nothing
                End If

                Return CType(_changes(index), UndoChangeFrame)
            End Function

            'Replace an existing change.
            Private Sub SetChange(ByVal index As Integer, ByVal change As UndoChangeFrame)
                ' Out-of-range indexes are ignored without any change.
                If index < 0 OrElse index >= _changes.Count Then
                    Return
                End If

                ' The replacement takes over the old frame's Unsaved flag, so overwriting an equal
                ' frame leaves the save state unchanged. _changes holds Object, so this member
                ' access is late-bound.
                change.Unsaved = _changes(index).unsaved
                _changes(index) = change

            End Sub

            'Update the Save in the parent frame.
            Private Sub UpdateUnsavedChanges()
                ' SaveContext follows the current frame: FileEditInProgress when it is unsaved or
                ' the page's HTML tab holds edits, Disabled otherwise.
                If AreThereUnsavedChanges OrElse WorkAreaManager.IsSourceModified Then
                    ContextManager.SaveContext = ContextManager.SaveState.FileEditInProgress
                Else
                    ContextManager.SaveContext = ContextManager.SaveState.Disabled
                End If
            End Sub

            'Push a new change. Remove all the changes following the current change
            'in the list and insert this change at the end of list. Return false if
            'this change's type and contents is the same as the last change at the 
            'end of the list.
            Public Function Push(ByVal layout As String, ByVal selectionList As String, ByVal componentBindings As String, _
                    ByVal scrollLeft As String, ByVal scrollTop As String, ByVal collapsedGroups As String, ByVal sourceCode As String, _
                    ByVal controlsCode As String) As Boolean

                Try
                    ' This is decided before the frame is added, so only the very first push
                    ' yields a frame that starts saved.
                    Dim firstFrame As Boolean = (_changes.Count = 0)
                    Dim change As UndoChangeFrame = New UndoChangeFrame(layout, selectionList, componentBindings, scrollLeft, scrollTop, _
                                                                         collapsedGroups, firstFrame, sourceCode, controlsCode)

                    'Make room in the buffer to save the new change.
                    Dim normalSize As Integer = Math.Max(MaxTotalBufferSize, change.Size * MinNumberOfUndos)
                    ' The character budget grows so it can always hold MinNumberOfUndos frames of
                    ' the newest frame's size, and it never shrinks. Example: an 80,000-character
                    ' frame gives 80,000 * 10 = 800,000, which replaces the 500,000 default.
                    If normalSize > MaxTotalBufferSize Then
                        MaxTotalBufferSize = normalSize
                    End If


                    ' When the new frame equals the current one, it overwrites the current frame
                    ' in place, so the latest selection and scroll values are kept. The redo
                    ' frames after it are dropped, and False tells the caller no undo step was
                    ' added.
                    If _changes.Count > 0 AndAlso change.Equals(GetChange(_currentChange)) Then
                        SetChange(_currentChange, change)
                        RemoveObsolete()
                        Return False
                    End If

                    'Remove the current change thru to the end of the buffer.
                    RemoveObsolete()

                    'Push the change at the end of the buffer and make it the current 
                    'change.
                    _changes.Add(change)

                    ' RemoveObsolete ran first, so the new frame sits directly after the old
                    ' current frame and the redo branch is gone. The pointer is set after Add so
                    ' it names the frame just appended.
                    _currentChange = _changes.Count - 1

                    'The new change is not "Saved" to the database yet.
                    AreThereUnsavedChanges = True

                    'Trim the start of the Undo buffer to maintain the overall size.
                    TrimSpace()

                    Return True

                Finally
                    ' This runs on every exit, including the early False return and exceptions, so
                    ' the save state shown always matches the buffer.
                    UpdateUnsavedChanges()
                End Try
            End Function

            'Perform undo of the current change if we can undo. Return the
            'html associated with the undo change.
            Public Function Undo(ByRef layout As String, ByRef selectionList As String, ByRef componentBinding As ComponentDefinitions.ComponentDefinition, _
               ByRef scrollLeft As String, ByRef scrollTop As String, ByRef collapsedGroups As String, ByRef sourceCode As String, _
            ByRef controlsCode As String) As Boolean
                Try
                    'Move the change pointer.
                    If CanUndo AndAlso _currentChange >= 0 Then
                        ' CanUndo requires _currentChange > 0, so the pointer never drops below 0
                        ' and frame 0 is the oldest state that can be restored. The ByRef
                        ' arguments are assigned only when True is returned.
                        _currentChange -= 1
                        Dim changeFrame As UndoChangeFrame = GetChange(_currentChange)

                        If Not IsNothing(changeFrame) Then
                            layout = changeFrame.HTML
                            selectionList = changeFrame.SelectedItems

                            scrollLeft = changeFrame.ScrollLeft
                            scrollTop = changeFrame.Scrolltop
                            collapsedGroups = changeFrame.CollapsedGroups
                            sourceCode = changeFrame.SourceCode
                            controlsCode = changeFrame.ControlsCode
                            Dim strXml As String = changeFrame.ComponentBindings
                            ' A new ComponentDefinition is built from the stored XML on each call.
                            componentBinding = New ComponentDefinition
                            componentBinding.FromStrXml(strXml)

                            Return True
                        End If
                    End If

                    Return False

                Finally
                    UpdateUnsavedChanges()
                End Try
            End Function

            'Perform Redo of the current change if we can redo. Return the
            'html associated with the Redo change.
            Public Function Redo(ByRef layout As String, ByRef selectionList As String, ByRef componentBinding As ComponentDefinitions.ComponentDefinition, _
                  ByRef scrollLeft As String, ByRef scrollTop As String, ByRef collapsedGroups As String, ByRef sourceCode As String, _
                  ByRef controlsCode As String) As Boolean
                Try
                    'Move the change pointer.
                    If CanRedo Then
                        ' CanRedo guarantees _currentChange + 1 < Count, so the new index is in
                        ' range.
                        _currentChange += 1
                        Dim changeFrame As UndoChangeFrame = GetChange(_currentChange)

                        If Not IsNothing(changeFrame) Then

                            layout = changeFrame.HTML
                            selectionList = changeFrame.SelectedItems
                            scrollLeft = changeFrame.ScrollLeft
                            scrollTop = changeFrame.Scrolltop
                            collapsedGroups = changeFrame.CollapsedGroups
                            sourceCode = changeFrame.SourceCode
                            controlsCode = changeFrame.ControlsCode

                            Dim strXml As String = changeFrame.ComponentBindings
                            componentBinding = New ComponentDefinition
                            componentBinding.FromStrXml(strXml)
                            Return True
                        End If
                    End If

                    Return False

                Finally
                    UpdateUnsavedChanges()
                End Try
            End Function

            'Return true if there is a following change that can be redone.
            Public ReadOnly Property CanRedo() As Boolean
                Get

                    If Not AnyChanges OrElse _currentChange + 1 >= _changes.Count Then Return False
                    Return True
                End Get
            End Property

            'Return true if the current state is not at the start.
            Public ReadOnly Property CanUndo() As Boolean
                Get

                    If Not AnyChanges OrElse _currentChange <= 0 Then Return False
                    Return True
                End Get
            End Property

            'Return true if there are any changes.
            Public ReadOnly Property AnyChanges() As Boolean
                Get
                    Return (_changes.Count > 0)
                End Get
            End Property


            'Remove the Obsolete changes (almost like a stack).
            Private Sub RemoveObsolete()
                ' This drops every frame after the current one. The Count > 1 test keeps the loop
                ' from emptying the list: with _currentChange at -1 and one frame, that frame
                ' stays.
                While (_changes.Count > 1 AndAlso _currentChange + 1 < _changes.Count)
                    _changes.RemoveAt(_currentChange + 1)
                End While
            End Sub

            'Trim the space in the buffer. If the _changes collection is exceeding
            'the maximum space allowed, trim it until it is not, to a minimum limit
            'of MinNumberOfUndos.
            Private Sub TrimSpace()
                ' Trimming stops once fewer than MinNumberOfUndos frames remain, so the buffer can
                ' stay above MaxTotalBufferSize. Example: with 10 frames still over the limit, one
                ' more is removed and trimming stops at 9. Index 0 is never removed, so the oldest
                ' frame stays as the undo floor.
                While Size > MaxTotalBufferSize AndAlso _changes.Count >= MinNumberOfUndos
                    'Remove the one after the first item, the 1st item is the dummy
                    ' change. Make sure that the _currentChange is not at
                    'the first item and also make it point to the same guy.
                    'If it is at the first item, make it be at the 2nd item.
                    _changes.RemoveAt(1)

                    'If the _CurrentChange is being pointed at by 3rd guy, 
                    'we need to adjust this to keep pointing to the same change.
                    If _currentChange > 1 Then
                        ' Indexes above 1 shift down with the removal, so _currentChange keeps
                        ' naming the same frame. At 1 it stays put and now names the frame that
                        ' followed the removed one. At 0 nothing shifts.
                        _currentChange -= 1
                    End If
                End While
            End Sub

        End Class
#End Region

#Region "Types and Enums"

        Public Enum GenMenu
            None
            FieldValue
        End Enum

        ' Note:
        ' This enum is only tentatively public because a menu for "Display As Check
        ' Box Group" has to be added and the code to set the menu item type in
        ' SetMenuItemType() has to be modified before switching back to private.
        Public Enum PanelMenuType
            None
            Record
            Table
        End Enum

        Public Enum DeleteEmptyStatus
            DoNotDelete
            DeleteWithPrompting
            Delete
        End Enum

        'Drag/Drop actions after a drop
        Public Enum DragDirection
            Above
            Below
            Right
        End Enum

        'HTML Alignment property
        Public Enum TextAlignmentType
            Left
            Center
            Justify
            Right
            Unknown
        End Enum

        Public Enum VerticalAlignmentType
            Baseline
            Bottom
            Middle
            Subscript
            Superscript
            TextTop
            TextBottom
            Top
            Unknown
        End Enum

#End Region

#Region "Components for NestedHTMLItem"

        'Nested HTML items defined a table, row, etc.
        Partial Public Class NestedHTMLItem
            Inherits HTMLItem

            'List of child items.

            'Find the GEN start tag with the given index among the child items.
            Public Overrides Function FindItemByGENStartTagIndex(ByVal GENStartTagIndex As Integer, ByRef item As BaseItem) As Boolean
                ' Only direct children are searched, counting GEN: start tags from 0 in list
                ' order; other children do not advance the index. When _itemList is Nothing the
                ' method returns before item is reset, so item keeps the caller's value.
                If IsNothing(_itemList) Then
                    Return False
                End If

                Dim e As IEnumerator
                Dim currentItem As BaseItem
                Dim index As Integer = 0

                ' Start from the top level items and check each item.
                e = _itemList.GetEnumerator()
                item = Nothing
                While (e.MoveNext())

                    currentItem = CType(e.Current(), BaseItem)
                    ' The prefix match is case-sensitive.
                    If currentItem.IsStartTag AndAlso currentItem.TagName.StartsWith("GEN:") Then
                        If index = GENStartTagIndex Then
                            item = currentItem
                            Return True
                        End If
                        index += 1
                    End If
                End While

                Return False
            End Function

            ' Summary:
            'Used when generating the existing menu for a repeating section. Determine whenther all the _components 
            'inside of the enclsoing table are either empty or selected, in addition, it checks whether there is anything
            'that needs to be deleted by the REMOVE menu (e.g. delete menu will enter in the condition when _component is
            'selected)
            Public Overrides Function AreAllNestableChildrenSelectedOrEmpty() As Boolean
                ' A Nothing list returns False here, while AreAllChildrenEmpty treats it as empty.
                If IsNothing(_itemList) Then
                    Return False
                End If

                Dim e As IEnumerator
                Dim item As BaseItem

                ' Start from the top level items and check each item.
                e = _itemList.GetEnumerator()
                ' A TABLE only weighs its TR children and a TR only its TD and TH children; nested
                ' children with other tags are skipped. Any other tag checks every nested child.
                ' The bracketed form lets one IndexOf test cover both cell tags,
                ' case-insensitively.
                Dim tagFilter As String = ""
                If TagName = "TABLE" Then
                    tagFilter = "TR"
                ElseIf TagName = "TR" Then
                    tagFilter = "[TD][TH]"
                End If
                While (e.MoveNext())

                    item = CType(e.Current(), BaseItem)
                    If item.IsNested Then
                        'If tagFilter is set, then filter out the nested children that don't match 
                        'the TagFilter.
                        If tagFilter = "" OrElse item.TagName = tagFilter OrElse UCase(tagFilter).IndexOf(UCase("[" & item.TagName & "]")) >= 0 Then
                            Dim nestedItem As NestedHTMLItem = CType(item, NestedHTMLItem)
                            'If a nested item is selected, we have to assume that all the children of
                            'the nested item are selected.
                            If Not nestedItem.Selected Then
                                ' A selected nested item passes without its contents being
                                ' inspected. An item with zero or several children is checked
                                ' recursively. An item with exactly one child is judged on that
                                ' child below.
                                If nestedItem.ItemList.Count > 1 OrElse nestedItem.ItemList.Count = 0 Then
                                    If Not (nestedItem.AreAllNestableChildrenSelectedOrEmpty()) Then
                                        Return False
                                    End If
                                Else
                                    Dim curBaseItem As BaseItem = nestedItem._itemList(0)
                                    If curBaseItem.IsText Then
                                        Dim curTextItem As TextItem = CType(curBaseItem, TextItem)
                                        ' A lone text child passes only as SpecialNBSP or
                                        ' SpecialText. Any other text, even blank text, fails the
                                        ' check.
                                        If curTextItem.Text = HTMLEditor.SpecialNBSP Then
                                            'If nested item has only one child and it's a "space" text, it meets the
                                            'requirements
                                        ElseIf curTextItem.Text = HTMLEditor.SpecialText Then
                                            'If nested item is a Special text whose value is "empty", then it meets the
                                            'requirements
                                        ElseIf curTextItem.Text = HTMLEditor.SpecialNBSP Then
                                            'If nested item is a Special text whose value is "space", then it meets the
                                            'requirements
                                        Else
                                            Return False
                                        End If
                                    ElseIf curBaseItem.Selected = True Then
                                    Else
                                        ' Before returning false make sure that the item is not 
                                        ' a supressible (delete-able) _component like a space.gif or a
                                        ' a %= line or a GEN:BUTTON or DIV line.

                                        Dim YesCanSuppress As Boolean = False

                                        Dim curHTMLItem As HTMLItem
                                        ' Any tag without a case here leaves YesCanSuppress False
                                        ' and fails the whole check.
                                        Select Case curBaseItem.TagName
                                            Case "IMG"

                                                curHTMLItem = CType(curBaseItem, HTMLItem)

                                                ' Can't suppress anything other than the space .gif
                                                If curHTMLItem("SRC") = "../Images/space.gif" Then
                                                    YesCanSuppress = True
                                                End If

                                            Case "GEN:TEXT"
                                                ' Total fields are suppressible only when this item
                                                ' is a TABLE, since tagFilter is TR only then.
                                                If tagFilter = "TR" Then 'Only check for the following controls when it is in a 
                                                    'table
                                                    ' Can't suppress anything other than the Total title 
                                                    ' and value fields or the empty field with a space.
                                                    Dim curGenHTMLItem As HTMLItem = CType(curBaseItem, HTMLItem)
                                                    Dim nameAttrib As String = curGenHTMLItem("NAME")
                                                    If Not nameAttrib.IndexOf("PageTotalText") < 0 _
                                                      OrElse Not nameAttrib.IndexOf("GrandTotalText") < 0 Then
                                                        YesCanSuppress = True
                                                    End If
                                                End If

                                            Case "%=", "%"
                                                curHTMLItem = CType(curBaseItem, HTMLItem)

                                                If curHTMLItem.TagHTML.IndexOf(".GenerateEnterKeyCapture") >= 0 Then
                                                    YesCanSuppress = True
                                                End If

                                            Case "GEN:BUTTON"

                                                ' Can't suppress a "Filter" button
                                                curHTMLItem = CType(curBaseItem, HTMLItem)

                                                ' A button counts as suppressible when its NAME
                                                ' contains FilterButton anywhere.
                                                If curHTMLItem("NAME").IndexOf("FilterButton") >= 0 Then
                                                    YesCanSuppress = True
                                                End If

                                            Case "DIV"
                                                If curBaseItem.IsStartTag Then

                                                    ' Can suppress only if it is the empty filter div
                                                    curHTMLItem = CType(curBaseItem, HTMLItem)

                                                    If curHTMLItem("CLASS") = "columnHeaderFilterPadding" Then
                                                        YesCanSuppress = True
                                                    End If
                                                Else
                                                    ' It is end div tag, ignore.
                                                    YesCanSuppress = True
                                                End If

                                        End Select

                                        If Not (YesCanSuppress) Then
                                            Return False
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Do nothing, ignore this nested item.
                        End If
                    ElseIf Not item.Selected AndAlso item.TagName <> "MARKER" AndAlso Not item.IsEmptyItem(True) Then
                        ' We have an unselected or non-empty item that is not nested. In this case,
                        ' we return false.
                        Return False
                    End If
                End While

                ' A non-nested child passes if it is selected, a MARKER, or empty by
                ' IsEmptyItem(True). A list with no children returns True.
                Return True
            End Function

            Public Overrides Function AreAllNestableChildrenSelected() As Boolean

                ' Leaf children must all be selected, with no exception for MARKER or empty items.
                ' The MARKER exemption applies only to nested children that pass the tag filter.
                ' Nested children outside the filter are ignored.
                If IsNothing(_itemList) Then
                    Return False
                End If
                Dim e As IEnumerator
                Dim item As BaseItem

                ' Start from the top level items and check each item.
                e = _itemList.GetEnumerator()
                Dim tagFilter As String = ""
                If TagName = "TABLE" Then
                    tagFilter = "TR"
                ElseIf TagName = "TR" Then
                    tagFilter = "[TD][TH]"
                End If
                While (e.MoveNext())

                    item = CType(e.Current(), BaseItem)
                    If item.IsNested Then
                        'If tagFilter is set, then filter out the nested children that don't match 
                        'the TagFilter.
                        If tagFilter = "" OrElse item.TagName = tagFilter OrElse StringUtils.InvariantUCase(tagFilter).IndexOf(StringUtils.InvariantUCase("[" & item.TagName & "]")) >= 0 Then
                            Dim nestedItem As NestedHTMLItem = CType(item, NestedHTMLItem)
                            ' The marker is not considered when checking the selection.
                            If nestedItem.TagName <> "MARKER" AndAlso Not nestedItem.Selected Then
                                Return False
                            End If
                        Else
                            ' Do nothing, ignore this nested item.
                        End If
                    Else
                        If Not item.Selected Then
                            Return False
                        End If
                    End If
                End While

                Return True
            End Function

            Public Overrides Function AreAnyNestableChildrenSelected() As Boolean

                ' Only nested children that pass the tag filter count; a selected leaf child never
                ' makes this True. An empty or Nothing list returns False.
                If IsNothing(_itemList) Then
                    Return False
                End If
                Dim e As IEnumerator
                Dim item As BaseItem

                ' Start from the top level items and check each item.
                e = _itemList.GetEnumerator()
                Dim tagFilter As String = ""
                If TagName = "TABLE" Then
                    tagFilter = "TR"
                ElseIf TagName = "TR" Then
                    tagFilter = "[TD][TH]"
                End If
                While (e.MoveNext())

                    item = CType(e.Current(), BaseItem)
                    If item.IsNested Then
                        'If tagFilter is set, then filter out the nested children that don't match 
                        'the TagFilter.
                        If tagFilter = "" OrElse item.TagName = tagFilter OrElse StringUtils.InvariantUCase(tagFilter).IndexOf(StringUtils.InvariantUCase("[" & item.TagName & "]")) >= 0 Then
                            Dim nestedItem As NestedHTMLItem = CType(item, NestedHTMLItem)
                            ' The marker is not considered when checking the selection.
                            If nestedItem.TagName <> "MARKER" AndAlso nestedItem.Selected Then
                                Return True
                            End If
                        Else
                            ' Do nothing, ignore this nested item.
                        End If
                    End If
                End While

                Return False
            End Function

            Public Overrides Function AreAllChildrenEmpty(Optional ByVal ignoreTotalsHeadings As Boolean = False) As Boolean
                ' A missing list counts as empty, unlike the selection checks, which return False
                ' for Nothing.
                If IsNothing(_itemList) Then
                    Return True
                End If

                Dim e As IEnumerator
                Dim item As BaseItem

                ' Start from the top level items and check each item.
                e = _itemList.GetEnumerator()

                While (e.MoveNext())

                    item = CType(e.Current(), BaseItem)
                    ' Nested children are checked recursively with no tag filter, and
                    ' ignoreTotalsHeadings is passed down to every level.
                    If item.IsNested Then
                        Dim nestedItem As NestedHTMLItem = CType(item, NestedHTMLItem)

                        If Not nestedItem.AreAllChildrenEmpty(ignoreTotalsHeadings) Then
                            Return False
                        End If
                    Else
                        ' Ignore any MARKER tags
                        If item.TagName <> "MARKER" AndAlso Not item.IsEmptyItem(True) Then
                            Dim result As Boolean = False

                            Select Case item.TagName
                                Case "IMG"
                                    Dim curHTMLItem As HTMLItem = CType(item, HTMLItem)

                                    ' Can't suppress anything other than the space .gif
                                    If curHTMLItem("SRC") = "../Images/space.gif" Then
                                        ' The SRC value must equal this relative path exactly.
                                        result = True
                                    End If

                                Case "GEN:TEXT"

                                    ' Total text fields count as empty only when the caller asks
                                    ' to ignore totals headings. Otherwise any GEN:TEXT that is
                                    ' not empty by IsEmptyItem makes the item non-empty.
                                    If ignoreTotalsHeadings Then
                                        ' Can't suppress anything other than the Total title 
                                        ' and value fields or the empty field with a space.
                                        Dim curGenHTMLItem As HTMLItem = CType(item, HTMLItem)
                                        Dim nameAttrib As String = curGenHTMLItem("NAME")

                                        If Not nameAttrib.IndexOf("PageTotalText") < 0 _
                                          OrElse Not nameAttrib.IndexOf("GrandTotalText") < 0 Then
                                            result = True
                                        End If
                                    End If

                                Case "%=", "%"

                                    Dim curHTMLItem As HTMLItem = CType(item, HTMLItem)
                                    If curHTMLItem.TagHTML.IndexOf(".GenerateEnterKeyCapture") >= 0 Then
                                        result = True
                                    End If

                                Case "DIV"
                                    ' A closing DIV always passes. An opening DIV passes only when
                                    ' its CLASS is exactly columnHeaderFilterPadding.
                                    If item.IsStartTag Then

                                        ' Can suppress only if it is the empty filter div
                                        Dim curHTMLItem As HTMLItem = CType(item, HTMLItem)

                                        If curHTMLItem("CLASS") = "columnHeaderFilterPadding" Then
                                            result = True
                                        End If
                                    Else
                                        ' It is end div tag, ignore.
                                        result = True
                                    End If
                            End Select

                            If Not result Then
                                Return False
                            End If
                        End If
                    End If
                End While

                Return True
            End Function

            'Recursive version of checking if there is any HTML text
            'inside the item.
            Public Overrides Function IsThereNonWhitespaceText() As Boolean
                ' Only direct text children are examined; text inside nested children is not
                ' reached by this method.
                If IsNothing(_itemList) Then
                    Return False
                End If

                Dim e As IEnumerator
                'Start from the top level items and check each item.
                e = _itemList.GetEnumerator()
                While (e.MoveNext())

                    Dim item As BaseItem = CType(e.Current(), BaseItem)
                    If item.IsText Then
                        If Not item.IsEmptyItem(False) Then
                            Return True
                        End If

                    End If

                End While

                Return False
            End Function

            Public Overrides Function GetNumberOfChildren() As Integer
                ' _itemList must be set. A Nothing list raises NullReferenceException here and in
                ' the FindFirstSelectableTag and FindLastSelectableTag searches.
                Return _itemList.Count
            End Function

            'Iterate through the whole _component to find first selectable 
            'Tag
            Public Overrides Function FindFirstSelectableTag() As BaseItem

                'Start searching from the first item.
                For i As Integer = 0 To _itemList.Count - 1

                    ' Only direct children are searched, in list order. The result is Nothing when
                    ' none is selectable.
                    Dim currentItem As BaseItem = _itemList(i)

                    If currentItem.IsSelectable Then
                        Return currentItem
                    End If

                Next i

                Return Nothing
            End Function

            'Iterate through the whole _component to find last selectable 
            'Tag
            Public Overrides Function FindLastSelectableTag() As BaseItem

                'Start searching from the last item.
                For i As Integer = _itemList.Count - 1 To 0 Step -1
                    Dim currentItem As BaseItem = _itemList(i)

                    If currentItem.IsSelectable Then
                        Return currentItem
                    End If

                Next i

                Return Nothing
            End Function

            'Find previous selectable tag from the given item.
            Public Overrides Function FindPreviousSelectableTag(ByVal item As BaseItem) As BaseItem

                ' ItemIndex() is used as item's position in this list, so item must be a direct
                ' child. A selectable neighbour is returned only when both are TD/TH cells or both
                ' are GEN: tags. Other selectable children are passed over, and an item with any
                ' other tag never finds a neighbour.
                For i As Integer = item.ItemIndex() - 1 To 0 Step -1
                    Dim currentItem As BaseItem = _itemList(i)

                    If currentItem Is item Then
                        Return Nothing
                    ElseIf currentItem.IsSelectable Then

                        'Let user tab from a TD to a TH or other _component
                        'and back to TD. SupportTableStructure causes
                        'tabs to alternate from TH to TD instead of thru.
                        If (item.TagName = "TD" OrElse item.TagName = "TH") AndAlso _
                        (currentItem.TagName = "TD" OrElse currentItem.TagName = "TH") Then
                            Return currentItem

                            'Let user tab from a GEN:TEXT title field to
                            'the data value field even if the paired field
                            'was deleted by SupportTableStructure.
                        ElseIf item.TagName.StartsWith("GEN:") AndAlso currentItem.TagName.StartsWith("GEN:") Then
                            Return currentItem
                        End If
                    End If

                Next i

                Return Nothing
            End Function

            Public Overrides Function FindNextRowSelectableTag(ByVal currentRow As BaseItem, ByVal currentCell As BaseItem) As BaseItem
                ' Get the next row
                Dim i As Integer = 0
                Dim nextRow As BaseItem = Nothing
                Dim currentFound As Boolean = False
                ' This is a linear scan of this item's children. The first TR after currentRow is
                ' the next row, and any non-TR children between them are skipped. If currentRow is
                ' not a child, nextRow stays Nothing.
                While i < _itemList.Count
                    Dim tmp As BaseItem = CType(_itemList(i), BaseItem)
                    If tmp Is currentRow Then
                        currentFound = True
                    ElseIf currentFound AndAlso tmp.TagName = "TR" Then
                        nextRow = tmp
                        Exit While
                    End If
                    i += 1
                End While

                If IsNothing(nextRow) Then
                    Return Nothing
                End If

                ' At this point, nextRow should be the next row if it exists
                Dim cellToLookFor As Integer = currentCell.ColumnIndex()

                Dim foundCell As BaseItem = Nothing
                ' The Boolean result is not used. Whatever foundCell holds afterwards is returned,
                ' which is Nothing if it was not assigned.
                nextRow.FindColumnByIndex(cellToLookFor, foundCell, False)
                Return foundCell
            End Function

            Public Overrides Function FindPreviousRowSelectableTag(ByVal currentRow As BaseItem, ByVal currentCell As BaseItem) As BaseItem
                ' Unlike the next-row search, this goes by RowIndex() and FindRowByIndex instead
                ' of scanning this item's list for currentRow. Row 0 has no previous row.
                Dim currentRowIndex As Integer = currentRow.RowIndex()
                Dim prevRowIndex As Integer = currentRowIndex - 1

                If prevRowIndex < 0 Then
                    Return Nothing
                End If

                ' Now, try to get the prev row tag
                Dim prevRow As BaseItem = Nothing
                If FindRowByIndex(prevRowIndex, prevRow, False) Then
                    ' We found something
                    Dim columnIndex As Integer = currentCell.ColumnIndex()
                    Dim foundItem As BaseItem = Nothing
                    If prevRow.FindColumnByIndex(columnIndex, foundItem, False) Then
                        Return foundItem
                    End If
                End If

                ' Failure
                Return Nothing
            End Function

            'Find next selectable tag from the given item.
            Public Overrides Function FindNextSelectableTag(ByVal item As BaseItem) As BaseItem

                'Start searching from the start index
                For i As Integer = item.ItemIndex() + 1 To _itemList.Count - 1

                    ' This uses the same pairing rule as FindPreviousSelectableTag: TD/TH with
                    ' TD/TH, and GEN: with GEN:. A TD can therefore move to a TH and back.
                    Dim currentItem As BaseItem = _itemList(i)

                    If currentItem.IsSelectable Then

                        'Let user tab from a TD or TH to other TD or TH
                        'and back to TD. SupportTableStructure forces
                        'tabs to alternate from TD or TH to the other if are not the same type.
                        If (item.TagName = "TD" OrElse item.TagName = "TH") AndAlso _
                        (currentItem.TagName = "TD" OrElse currentItem.TagName = "TH") Then
                            Return currentItem

                            'Let user tab from a GEN:TEXT title field to
                            'the data value field even if the paired field
                            'was deleted by SupportTableStructure.
                        ElseIf item.TagName.StartsWith("GEN:") AndAlso currentItem.TagName.StartsWith("GEN:") Then
                            Return currentItem
                        End If

                    End If

                Next i

                Return Nothing
            End Function

            Private Class TableItemComparer
                Implements IComparer

                Public Function [Compare](ByVal a As Object, ByVal b As Object) As Integer Implements IComparer.Compare
                    ' Nothing entries throw ArgumentNullException, so a list sorted with this
                    ' comparer must not contain Nothing.
                    If a Is Nothing Then
                        Throw New ArgumentNullException("a")
                    End If

                    If b Is Nothing Then
                        Throw New ArgumentNullException("b")
                    End If

                    Dim itemA As BaseItem = CType(a, BaseItem)
                    Dim itemB As BaseItem = CType(b, BaseItem)

                    ' The sort key puts row before position: (RowIndex + 1) * 5000 + ItemIndex.
                    ' Example: row 0, item 3 gives 5003; row 2, item 7 gives 15007. This order
                    ' holds only while ItemIndex stays below 5000. A RowIndex of -1 yields just
                    ' ItemIndex, which sorts before row 0.
                    Dim row_i As Integer = (itemA.RowIndex() + 1) * 5000 + itemA.ItemIndex()
                    Dim row_j As Integer = (itemB.RowIndex() + 1) * 5000 + itemB.ItemIndex()

                    Return (row_i.CompareTo(row_j))

                End Function
            End Class

            Private Structure itemAttribute
                Public parentControlName As String
                Public isInsideItemTemplate As Boolean
            End Structure

        End Class

#End Region

    End Class
End Namespace

Namespace DesignerUI.PageBuilder

    ' PagePreview class - responsible for file preview functions
    Public Class PagePreview
        Public Shared Function HTML(ByVal fullFilePath As String, ByRef browser As WebBrowserControl, Optional ByVal allowSelection As Boolean = False, Optional ByVal highlightMenu As Boolean = True) As Boolean
            ' The editor is not kept; only its IsVertical value is returned.
            Dim layout As New HTMLEditor(fullFilePath, browser, False, allowSelection, highlightMenu)
            Return layout.IsVertical
        End Function
        Public Shared Function HTML(ByVal fullFilePath As String, ByVal browserControl As AxSHDocVw.AxWebBrowser) As Boolean
            ' This does the same as the overload above, for the ActiveX web browser control.
            Dim layout As New HTMLEditor(fullFilePath, browserControl)
            Return layout.IsVertical
        End Function
    End Class

End Namespace
