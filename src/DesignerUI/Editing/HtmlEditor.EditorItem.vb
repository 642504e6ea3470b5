Imports System.Text

Namespace DesignerUI.Editing

Partial Class HtmlEditor

    Partial Friend MustInherit Class EditorItem
        ''' <summary>
        ''' Item ids are this prefix followed by a sequence number, for example "ISD1000000000".
        ''' </summary>
        Friend Const IdPrefix As String = "ISD"

        ''' <summary>
        ''' The editor that owns this item, given to the constructor and read by subclasses through
        ''' the protected Editor property.
        ''' </summary>
        Friend Editor2 As HtmlEditor
        ''' <summary>
        ''' Backing flag for IsSelected; CollectSelectedItems reads it when it builds the selection
        ''' list.
        ''' </summary>
        Friend SelectedState As Boolean
        ''' <summary>
        ''' Backing flag for IsHidden. IsEnabled requires it to be False, and the base WriteHtml
        ''' sets it to True.
        ''' </summary>
        Friend HiddenState As Boolean
        Friend ExpandedState As Boolean
        ''' <summary>
        ''' Starts at 0 and changes only through IncrementNesting and DecrementNesting.
        ''' </summary>
        Friend NestingLevel As Integer
        ''' <summary>
        ''' Upper-case for items that ParseTag creates, because it upper-cases the tag name. It is
        ''' "MARKER" for markers and "TEXT" for text runs.
        ''' </summary>
        Friend TagText As String
        ''' <summary>
        ''' For parsed items this is IdPrefix followed by NextSequence. IndexItems uses it as the
        ''' key in the id table, so a second item with the same id would replace the first there.
        ''' </summary>
        Friend ItemId As String
        ''' <summary>
        ''' Nothing only for the root. GetIndex returns -1 in that case, and the upward walks in
        ''' IsLocked, GetRowIndex and GetColumnIndex stop there.
        ''' </summary>
        Friend ParentItem As EditorItem
        ''' <summary>
        ''' Holds text that IsActive reads with Boolean.Parse. Writing any other text directly into
        ''' this field makes that getter throw.
        ''' </summary>
        Friend ActiveFlagText As String
        ''' <summary>
        ''' Holds text for IsVisible under the same rule: only "True" or "False" parse without an
        ''' exception.
        ''' </summary>
        Friend VisibleFlagText As String
        ''' <summary>
        ''' Read by FindDirtyItem and HasChanges, and cleared by ClearDirtyFlag.
        ''' </summary>
        Friend DirtyFlag As Boolean

        ''' <summary>
        ''' Base of every tree node. Passing a parent attaches the new item through AddChild during
        ''' construction; the root passes Nothing.
        ''' </summary>
        Friend Sub New(ByVal owner As HtmlEditor, ByVal parent As EditorItem, ByVal tag As String, ByVal identifier As String)
            ' Every field is assigned before AddChild runs at the end, so the parent's OnAttached
            ' sees a fully initialised base item.
            ItemId = identifier
            ParentItem = parent
            ActiveFlagText = Boolean.TrueString
            VisibleFlagText = Boolean.TrueString
            DirtyFlag = False
            TagText = tag
            Editor2 = owner
            SelectedState = False
            ExpandedState = False
            NestingLevel = 0
            HiddenState = False
            If Not IsNothing(parent) Then
                ' AddChild sets ParentItem again, to the same parent, and then calls the parent's
                ' OnAttached. This happens inside the base constructor, before a subclass
                ' constructor sets its own fields, so OnAttached must not rely on values such as
                ' TextItem.TextValue or MarkerItem.Type.
                parent.AddChild(Me)
            End If
        End Sub

        Protected ReadOnly Property Editor() As HtmlEditor
            Get
                Return Editor2
            End Get
        End Property

        Friend Property IsSelected() As Boolean
            Get
                Return SelectedState
            End Get
            Set(ByVal Value As Boolean)
                SelectedState = Value
            End Set
        End Property

        Friend Property IsHidden() As Boolean
            Get
                Return HiddenState
            End Get
            Set(ByVal Value As Boolean)
                HiddenState = Value
            End Set
        End Property

        ''' <summary>
        ''' Getter returns the stored flag unchanged. Items whose IsStartTag stays False, such as
        ''' MarkerItem and TextItem, can never change it through the setter.
        ''' </summary>
        Friend Property IsExpanded() As Boolean
            Get
                Return ExpandedState
            End Get
            Set(ByVal Value As Boolean)
                ' Only enabled start tags can expand, and only a real change marks the item
                ' active.
                If Me.IsStartTag AndAlso Me.IsEnabled AndAlso ExpandedState <> Value Then
                    ExpandedState = Value
                    Me.IsActive = True
                End If
            End Set
        End Property

        Protected ReadOnly Property Nesting() As Integer
            Get
                Return NestingLevel
            End Get
        End Property

        Friend Sub IncrementNesting()
            NestingLevel = NestingLevel + 1
        End Sub

        Friend Sub DecrementNesting()
            ' The guard clamps at zero, so surplus calls leave the level at 0 instead of going
            ' negative. For example 1 becomes 0, and a further call keeps 0.
            If NestingLevel > 0 Then
                NestingLevel = NestingLevel - 1
            End If
        End Sub

        Friend ReadOnly Property TagName() As String
            Get
                Return TagText
            End Get
        End Property

        Friend ReadOnly Property Id() As String
            Get
                Return ItemId
            End Get
        End Property

        ''' <summary>
        ''' The setter changes only this link. It neither removes the item from the old parent's
        ''' child list nor adds it to the new one; AppendChild and DetachChild do that.
        ''' </summary>
        Friend Property Parent() As EditorItem
            Get
                Return ParentItem
            End Get
            Set(ByVal Value As EditorItem)
                ParentItem = Value
            End Set
        End Property

        Friend Property IsActive() As Boolean
            Get
                ' Stored as text and read back with Boolean.Parse. The setter always writes "True"
                ' or "False", so parsing succeeds.
                Return Boolean.Parse(ActiveFlagText)
            End Get
            Set(ByVal Value As Boolean)
                ActiveFlagText = Value.ToString()
            End Set
        End Property

        Friend Overridable Sub ClearState()
        End Sub

        Friend Property IsVisible() As Boolean
            Get
                ' Parses the stored text back into a Boolean. It starts as "True" from the
                ' constructor.
                Return Boolean.Parse(VisibleFlagText)
            End Get
            Set(ByVal Value As Boolean)
                VisibleFlagText = Value.ToString()
            End Set
        End Property

        ''' <summary>
        ''' These type tests all answer False in the base. MarkerItem overrides IsMarker, and
        ''' TextItem overrides IsText and IsWhitespace.
        ''' </summary>
        Friend Overridable ReadOnly Property IsStartTag() As Boolean
            Get
                Return False
            End Get
        End Property

        Friend Overridable ReadOnly Property IsSelectable() As Boolean
            Get
                Return False
            End Get
        End Property

        Friend Overridable ReadOnly Property IsText() As Boolean
            Get
                Return False
            End Get
        End Property

        Friend Overridable ReadOnly Property IsMarker() As Boolean
            Get
                Return False
            End Get
        End Property

        Friend Overridable ReadOnly Property IsElement() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' CountByTag and CollectSelectedItems cast any child that answers True here to
        ''' ContainerItem. An override returning True must therefore belong to a ContainerItem, or
        ''' those casts throw.
        ''' </summary>
        Friend Overridable ReadOnly Property IsContainer() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The base ignores treatNbspAsWhitespace and reports False for every item.
        ''' </summary>
        Friend Overridable ReadOnly Property IsWhitespace(Optional ByVal treatNbspAsWhitespace As Boolean = True) As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Leaf items add only themselves; containers also add their children.
        ''' </summary>
        Friend Overridable Sub CollectItems(ByRef lookupList As ArrayList)
            ' IndexItems and CollectPanelItems build their item lists through this method. An item
            ' that does not add itself here gets no entry in the id table.
            lookupList.Add(Me)
        End Sub

        Friend Property IsDirty() As Boolean
            Get
                Return DirtyFlag
            End Get
            Set(ByVal Value As Boolean)
                DirtyFlag = Value
            End Set
        End Property

        Friend Overridable Sub ClearDirtyFlag()
            Me.IsDirty = False
        End Sub

        ''' <summary>
        ''' AddChild calls this on the new parent after setting the child's ParentItem. The base
        ''' ignores the call.
        ''' </summary>
        Friend Overridable Sub OnAttached(ByVal item As EditorItem)
        End Sub

        ''' <summary>
        ''' The base ignores the item; ContainerItem adds it to its Children list.
        ''' </summary>
        Friend Overridable Sub AppendChild(ByVal item As EditorItem)
        End Sub

        ''' <summary>
        ''' The base ignores the item. ContainerItem removes it if present and calls OnEmptied when
        ''' the last child leaves. ParentItem is not cleared here.
        ''' </summary>
        Friend Overridable Sub DetachChild(ByVal item As EditorItem)
        End Sub

        Friend Overridable Sub Refresh()
        End Sub

        ''' <summary>
        ''' The base writes no markup and hides the item, so items that render must override this.
        ''' </summary>
        Friend Overridable Sub WriteHtml(ByRef builder As StringBuilder, Optional ByVal prefix As String = "", Optional ByRef suffix As String = Nothing)
            Me.IsHidden = True
        End Sub

        Friend Overridable Function CountPanels() As Integer
            Return 0
        End Function

        Friend Overridable Function CountLabels() As Integer
            Return 0
        End Function

        Friend Overridable Function CountValues() As Integer
            Return 0
        End Function

        Friend Overridable Function CountFilters() As Integer
            Return 0
        End Function

        ''' <summary>
        ''' Returning False leaves the ByRef item as the caller passed it.
        ''' </summary>
        Friend Overridable Function TryGetItemAt(ByVal index As Integer, ByRef item As EditorItem) As Boolean
            Return False
        End Function

        Friend Overridable Function TryGetItemById(ByVal identifier As String, ByRef item As EditorItem, ByRef index As Integer) As Boolean
            ' The base matches only the item's own full id, for example "ISD1000000000".
            If identifier = Me.Id Then
                item = Me
                ' GetIndex gives -1 for the root, otherwise the parent's IndexOfChild. For the
                ' third child of a ContainerItem that is 2.
                index = Me.GetIndex()
                Return True
            End If
            ' On a mismatch both item and index keep the values the caller passed in.
            Return False
        End Function

        Friend Overridable Function IsFirstIndex(ByVal itemIndex As Integer, ByRef item As EditorItem) As Boolean
            ' The base answers True only for index 0 and never sets item.
            Return itemIndex = 0
        End Function

        Friend Overridable Function TryFindByName(ByVal name As String, ByRef item As EditorItem, ByRef index As Integer) As Boolean
            Return False
        End Function

        Friend Overridable Function TryGetRowAt(ByVal rowIndex As Integer, ByRef row As EditorItem, Optional ByVal create As Boolean = False) As Boolean
            Return False
        End Function

        Friend Overridable Function CountRows() As Integer
            Return 0
        End Function

        Friend Overridable Function CountColumns() As Integer
            Return 0
        End Function

        Friend Overridable Function CountButtons() As Integer
            Return 0
        End Function

        ''' <summary>
        ''' Unlike the other lookups, the found cell is typed ContainerItem.
        ''' </summary>
        Friend Overridable Function TryGetCell(ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByRef cell As ContainerItem) As Boolean
            Return False
        End Function

        Friend Overridable Function TryFindByTag(ByVal tag As String, ByRef item As EditorItem, ByRef index As Integer) As Boolean
            Return False
        End Function

        Friend Overridable Function TryGetChildAt(ByVal index As Integer, ByRef item As EditorItem, Optional ByVal create As Boolean = False) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Marks this item active; the return value is left at its default.
        ''' </summary>
        Protected Overridable Function MarkChanged(ByVal item As EditorItem) As Boolean
            Me.IsActive = True
        End Function

        ''' <summary>
        ''' Sets the active flag like MarkChanged. With no Return statement the function yields
        ''' False.
        ''' </summary>
        Friend Overridable Function CommitState() As Boolean
            Me.IsActive = True
        End Function

        Friend Overridable Sub Reset()
        End Sub

        ''' <summary>
        ''' The base reports 0, so GetIndex gives 0 for any child whose parent does not override
        ''' this. ContainerItem returns Children.IndexOf, which is -1 when the item is not among its
        ''' children.
        ''' </summary>
        Friend Overridable Function IndexOfChild(ByVal item As EditorItem) As Integer
            Return 0
        End Function

        ''' <summary>
        ''' Searches downward first and looks upward only when nothing is found below.
        ''' </summary>
        Friend Function FindNearestSelection() As EditorItem
            Dim found As EditorItem = Me.FindSelectionDown()
            If IsNothing(found) Then
                found = Me.FindSelectionUp()
            End If
            ' Nothing when neither direction finds anything. With only the base overrides both
            ' searches return Nothing, so the result is Nothing.
            Return found
        End Function

        Friend Overridable Function FindSelectionDown() As EditorItem
            Return Nothing
        End Function

        Friend Overridable Function FindSelectionUp() As EditorItem
            Return Nothing
        End Function

        Friend Overridable Function FindSelectionLast() As EditorItem
            Return Nothing
        End Function

        ''' <summary>
        ''' An active child takes precedence over a dirty item.
        ''' </summary>
        Friend Function FindActiveTarget() As EditorItem
            Dim found As EditorItem = Me.FindActiveChild()
            If IsNothing(found) Then
                found = Me.FindDirtyItem()
            End If
            Return found
        End Function

        ''' <summary>
        ''' The base checks only this item itself and answers Nothing when it is clean.
        ''' </summary>
        Friend Overridable Function FindDirtyItem() As EditorItem
            If Me.IsDirty Then
                Return Me
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The base has no children to search and answers Nothing, so FindActiveTarget falls back
        ''' to FindDirtyItem.
        ''' </summary>
        Friend Overridable Function FindActiveChild() As EditorItem
            Return Nothing
        End Function

        Friend Overridable Function FindActiveParent() As EditorItem
            Return Nothing
        End Function

        Friend Overridable Function FindNextItem(ByVal item As EditorItem) As EditorItem
            Return Nothing
        End Function

        Friend Overridable Function FindItemAbove(ByVal currentRow As EditorItem, ByVal currentCell As EditorItem) As EditorItem
            Return Nothing
        End Function

        Friend Overridable Function FindPreviousItem(ByVal item As EditorItem) As EditorItem
            Return Nothing
        End Function

        Friend Overridable Function FindItemBelow(ByVal currentRow As EditorItem, ByVal currentCell As EditorItem) As EditorItem
            Return Nothing
        End Function

        ''' <summary>
        ''' The base allows every move; subclasses restrict it.
        ''' </summary>
        Friend Overridable Function CanMoveUp() As Boolean
            Return True
        End Function

        Friend Overridable Function CanMoveDown() As Boolean
            Return True
        End Function

        Friend Overridable Function CanIndent() As Boolean
            Return True
        End Function

        Friend Overridable Function CanSave(Optional ByVal force As Boolean = False) As Boolean
            Return True
        End Function

        Friend Overridable Function CanDrop() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' The base reports no siblings.
        ''' </summary>
        Friend Overridable Function CountSiblings() As Integer
            Return 0
        End Function
    End Class

#Region "public Class Marker-EditorItem"
    ''' <summary>
    ''' Placeholder node with tag "MARKER" that records a deleted, inserted or bookmarked spot.
    ''' </summary>
    Private Class MarkerItem
        Inherits EditorItem

        ''' <summary>
        ''' Backing field for Type.
        ''' </summary>
        Private kind As MarkerType

        Friend Sub New(ByVal owner As HtmlEditor, ByVal parent As EditorItem, ByVal identifier As String, ByVal markerKind As MarkerType)
            MyBase.New(owner, parent, "MARKER", identifier)
            ' Assigned only after MyBase.New has run AddChild. While the parent's OnAttached runs,
            ' kind still holds the enum default, Deleted.
            Me.Type = markerKind
        End Sub

        Friend Property Type() As MarkerType
            Get
                Return kind
            End Get
            Set(ByVal Value As MarkerType)
                kind = Value
            End Set
        End Property

        Friend Overrides ReadOnly Property IsMarker() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Deleted is the first member, so it has value 0 and is the default for an unassigned
        ''' MarkerType.
        ''' </summary>
        Friend Enum MarkerType
            Deleted
            Inserted
            Bookmark
        End Enum
    End Class
#End Region

#Region "public Class Text-EditorItem"
    ''' <summary>
    ''' Holds a run of literal text between tags, with tag "TEXT".
    ''' </summary>
    Private Class TextItem
        Inherits EditorItem

        ''' <summary>
        ''' The text as it stands in the markup, with entities left undecoded; ParseText fills it
        ''' with the characters between two tags.
        ''' </summary>
        Friend TextValue As String

        Friend Sub New(ByVal owner As HtmlEditor, ByVal parent As EditorItem, ByVal identifier As String, ByVal text As String)
            MyBase.New(owner, parent, "TEXT", identifier)
            ' Set after MyBase.New, so the parent's OnAttached sees TextValue as Nothing.
            TextValue = text
        End Sub

        ''' <summary>
        ''' Returns TextValue unchanged, entities included.
        ''' </summary>
        Friend ReadOnly Property TextHTML() As String
            Get
                Return TextValue
            End Get
        End Property

        Friend Overrides ReadOnly Property IsText() As Boolean
            Get
                Return True
            End Get
        End Property

        Friend Overrides ReadOnly Property IsWhitespace(Optional ByVal treatNbspAsWhitespace As Boolean = True) As Boolean
            Get
                ' Empty text counts as whitespace. "  &nbsp;" followed by CRLF is whitespace when
                ' treatNbspAsWhitespace is True, and not when it is False. Only the lower-case
                ' "&nbsp;" is stripped.
                Dim stripped As String = TextValue
                ' Only space, CR, LF, vertical tab and tab are removed. Any other character, such
                ' as a form feed or a literal U+00A0, stays, and the text then counts as
                ' non-whitespace.
                stripped = stripped.Replace(" ", "").Replace(vbCr, "").Replace(vbLf, "").Replace(vbVerticalTab, "").Replace(vbTab, "")
                If treatNbspAsWhitespace Then
                    ' "a&nbsp;b" becomes "ab" after this step. Its length is 2, so it is not
                    ' whitespace.
                    stripped = stripped.Replace("&nbsp;", "").Replace("&nbsp;", "")
                End If
                Return stripped.Length = 0
            End Get
        End Property
    End Class
#End Region

End Class
End Namespace
