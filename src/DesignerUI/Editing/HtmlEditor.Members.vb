Imports System.Globalization
Imports System.Text

Namespace DesignerUI.Editing

Partial Class HtmlEditor

    ''' <summary>
    ''' Loads the file into a fresh tree and shows it in the preview. The editor counts as ready
    ''' only after the first load, so LoadSourceFile neutralises scripts on that load alone.
    ''' </summary>
    Private Sub ReactivateFile(ByVal fullFilePath As String, ByRef previewControl As HtmlPreviewControl, ByVal editable As Boolean, ByVal selectable As Boolean, ByVal highlightMenu As Boolean, ByVal resetState As Boolean, ByVal keepSelection As Boolean)
        Dim selectionHandle As String = ""
        If keepSelection AndAlso Not IsNothing(ItemsById) Then
            selectionHandle = Me.GetSelectionHandle()
        End If
        If resetState OrElse IsNothing(RootItem) Then
            Me.ResetDocument()
        End If
        FilePath2 = fullFilePath
        Browser = previewControl
        IsEditableFlag = editable
        IsFocusEnabled = selectable
        If Me.LoadSourceFile() Then
            Definition = Me.LoadDefinition(fullFilePath)
            Me.ParseDocument()
            IsLoadedFlag = True
        End If
        If Not IsNothing(Browser) Then
            Browser.PagePreviewer = Me
        End If
        IsReadyFlag = True
        If keepSelection Then
            Me.RestoreSelection(selectionHandle, False)
        End If
        Me.RefreshDisplay()
    End Sub

    ''' <summary>
    ''' Parses html into a new tree, keeping the file path and the selection.
    ''' </summary>
    Private Sub LoadSource(ByVal html As String)
        Me.ReparseSource(html)
    End Sub

    ''' <summary>
    ''' Parses SourceChars from the start into the tree under RootItem and indexes the items by id.
    ''' </summary>
    Private Sub ParseDocument()
        Dim parent As ContainerItem = RootItem
        Dim item As EditorItem = Nothing
        Dim handled As Boolean = False
        Position = 0
        ItemCounter = 0
        If Not IsNothing(SourceChars) Then
            While Me.ParseNextItem(parent, item, handled)
                If handled Then
                    ItemCounter += 1
                End If
            End While
        End If
        Me.RebuildItemIndex()
    End Sub

    ''' <summary>
    ''' Reads one tag at Position. A start tag of an element that has content opens a container
    ''' that becomes the parent; its end tag closes it again. Comments, declarations, void and
    ''' generated tags are single items. An end tag with no open element is kept as it is.
    ''' </summary>
    Private Function ParseTag(ByRef parent As ContainerItem, ByRef item As EditorItem, ByRef handled As Boolean) As Boolean
        Dim source As New String(SourceChars)
        Dim endPos As Integer
        If source.IndexOf("<!--", Position, StringComparison.InvariantCulture) = Position Then
            endPos = source.IndexOf("-->", Position + 4, StringComparison.InvariantCulture)
            endPos = If(endPos < 0, source.Length - 1, endPos + 2)
        Else
            endPos = Position + 1
            Dim quote As Char = Nothing
            While endPos < SourceChars.Length
                Dim c As Char = SourceChars(endPos)
                If quote <> Nothing Then
                    If c = quote Then
                        quote = Nothing
                    End If
                ElseIf c = """"c OrElse c = "'"c Then
                    quote = c
                ElseIf c = ">"c Then
                    Exit While
                End If
                endPos += 1
            End While
            If endPos >= SourceChars.Length Then
                endPos = SourceChars.Length - 1
            End If
        End If
        Dim html As String = source.Substring(Position, endPos - Position + 1)
        Position = endPos + 1
        Dim isEndTag As Boolean = html.StartsWith("</", StringComparison.InvariantCulture)
        Dim nameStart As Integer = If(isEndTag, 2, 1)
        Dim nameEnd As Integer = nameStart
        While nameEnd < html.Length AndAlso Not Char.IsWhiteSpace(html(nameEnd)) AndAlso html(nameEnd) <> ">"c AndAlso Not (html(nameEnd) = "/"c AndAlso nameEnd > nameStart)
            nameEnd += 1
        End While
        Dim tag As String = html.Substring(nameStart, nameEnd - nameStart).ToUpper(CultureInfo.InvariantCulture)
        Dim id As String = EditorItem.IdPrefix & CStr(Me.NextSequence())
        If isEndTag Then
            Dim open As EditorItem = parent
            While Not IsNothing(open) AndAlso Not open Is RootItem
                If open.TagText = tag Then
                    DirectCast(open, ContainerItem).ClosingHtml = html
                    parent = DirectCast(open.Parent, ContainerItem)
                    item = open
                    handled = True
                    Return True
                End If
                open = open.Parent
            End While
            item = New TagItem(Me, parent, id, tag, False, html)
        ElseIf html.StartsWith("<!", StringComparison.InvariantCulture) OrElse html.StartsWith("<?", StringComparison.InvariantCulture) _
            OrElse html.EndsWith("/>", StringComparison.InvariantCulture) _
            OrElse VoidTags.IndexOf(";" & tag & ";", StringComparison.InvariantCulture) >= 0 _
            OrElse GeneratedTagList.IndexOf(";" & tag & ";", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            item = New TagItem(Me, parent, id, tag, True, html)
        Else
            Dim container As New ContainerItem(Me, parent, id, tag, True, html)
            item = container
            parent = container
        End If
        handled = True
        Return True
    End Function

    ''' <summary>
    ''' HTML elements that never have content or an end tag.
    ''' </summary>
    Private Const VoidTags As String = ";AREA;BASE;BR;COL;HR;IMG;INPUT;LINK;META;PARAM;"

    ''' <summary>
    ''' Reads the text from Position up to the next tag or the end.
    ''' </summary>
    Private Function ParseText(ByRef parent As ContainerItem, ByRef item As EditorItem, ByRef handled As Boolean) As Boolean
        Dim start As Integer = Position
        While Position < SourceChars.Length AndAlso (Position = start OrElse SourceChars(Position) <> "<"c)
            Position += 1
        End While
        item = New TextItem(Me, parent, EditorItem.IdPrefix & CStr(Me.NextSequence()), New String(SourceChars, start, Position - start))
        handled = True
        Return True
    End Function

    ''' <summary>
    ''' Pushes the rendered page to the preview. A failure while rendering reports itself through
    ''' HandleException, which calls back here; IsRefreshing stops that loop.
    ''' </summary>
    Private Sub RefreshDisplay()
        If IsNothing(Browser) OrElse Not IsReadyFlag OrElse IsRefreshing Then
            Return
        End If
        IsRefreshing = True
        Try
            Browser.SetPreviewContent(New StringBuilder(Me.RenderHtml()), False)
            NeedsRefresh = False
        Finally
            IsRefreshing = False
        End Try
    End Sub

    Private Sub SetStatusText(ByVal text As String)
        If Not IsNothing(Browser) Then
            Browser.PreviewStatus = text
        End If
    End Sub

    ''' <summary>
    ''' Record set of the edited page, read from its file; Nothing before a file is loaded.
    ''' </summary>
    Private Function GetRecordSet() As RecordSet
        If FilePath2 = "" Then
            Return Nothing
        End If
        Return New RecordSet(FilePath2)
    End Function

    Private Sub LocateItem(ByVal item As EditorItem, ByRef row As Integer, ByRef column As Integer)
        row = item.GetRowIndex()
        column = item.GetColumnIndex()
    End Sub

    ''' <summary>
    ''' The generated field items (GEN: tags) inside container, in tree order.
    ''' </summary>
    Private Function CollectPanelItems(ByRef panel As QueryPanel, ByVal container As ContainerItem) As ArrayList
        Dim allItems As New ArrayList()
        Dim result As New ArrayList()
        container.CollectItems(allItems)
        For Each item As EditorItem In allItems
            If Not item Is container AndAlso GeneratedTagList.IndexOf(";" & item.TagText & ";", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                result.Add(item)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' The ids of the selected items joined with the separator. Ids are handed out in parse order,
    ''' so they name the same items again after the same markup is reparsed.
    ''' </summary>
    Private Function GetSelectionHandle() As String
        If IsNothing(RootItem) Then
            Return ""
        End If
        Dim items As New ArrayList()
        RootItem.CollectSelectedItems(items)
        Dim ids As New List(Of String)
        For Each item As EditorItem In items
            ids.Add(item.Id)
        Next
        Return String.Join(Separators.Separator, ids.ToArray())
    End Function

    ''' <summary>
    ''' Selects again the items named in handle that still exist; the first becomes the current
    ''' selection, marked dirty when forceSelected is set.
    ''' </summary>
    Private Sub RestoreSelection(ByVal handle As String, ByVal forceSelected As Boolean)
        SelectedItem = Nothing
        SelectionCount = 0
        If IsNothing(handle) OrElse handle = "" Then
            Return
        End If
        For Each id As String In handle.Split(Separators.SeparatorChar)
            Dim item As EditorItem = TryCast(ItemsById(id), EditorItem)
            If Not IsNothing(item) Then
                item.IsSelected = True
                SelectionCount += 1
                If IsNothing(SelectedItem) Then
                    Me.CurrentSelection(forceSelected) = item
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Takes the selection from the items' selected flags; with reselect and nothing selected,
    ''' the nearest selectable item is taken.
    ''' </summary>
    Private Sub UpdateSelection(ByVal reselect As Boolean)
        Dim items As New ArrayList()
        RootItem.CollectSelectedItems(items)
        SelectionCount = items.Count
        If items.Count > 0 Then
            SelectedItem = CType(items(0), EditorItem)
        ElseIf reselect Then
            SelectedItem = RootItem.FindNearestSelection()
        End If
        Me.ShowTip()
    End Sub

    Partial Friend MustInherit Class EditorItem

        ''' <summary>
        ''' Makes this item the parent of item and lets the container take it in.
        ''' </summary>
        Friend Sub AddChild(ByVal item As EditorItem)
            item.ParentItem = Me
            Me.OnAttached(item)
        End Sub

        ''' <summary>
        ''' An item is enabled while it is visible and not hidden.
        ''' </summary>
        Friend ReadOnly Property IsEnabled() As Boolean
            Get
                Return Me.IsVisible AndAlso Not Me.IsHidden
            End Get
        End Property

        ''' <summary>
        ''' A fixed container and everything inside it is locked.
        ''' </summary>
        Friend ReadOnly Property IsLocked() As Boolean
            Get
                Dim item As EditorItem = Me
                While Not IsNothing(item)
                    If TypeOf item Is ContainerItem AndAlso DirectCast(item, ContainerItem).IsFixedValue Then
                        Return True
                    End If
                    item = item.ParentItem
                End While
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Position among the parent's children; -1 for the root.
        ''' </summary>
        Friend Function GetIndex() As Integer
            If IsNothing(ParentItem) Then
                Return -1
            End If
            Return ParentItem.IndexOfChild(Me)
        End Function

        ''' <summary>
        ''' Index of the table row (TR) that holds this item, or is it; -1 outside a row.
        ''' </summary>
        Friend Function GetRowIndex() As Integer
            Dim item As EditorItem = Me
            While Not IsNothing(item)
                If String.Compare(item.TagText, "TR", True, CultureInfo.InvariantCulture) = 0 Then
                    Return item.GetIndex()
                End If
                item = item.ParentItem
            End While
            Return -1
        End Function

        ''' <summary>
        ''' Index of the table cell (TD or TH) that holds this item, or is it, within its row; -1
        ''' outside a cell.
        ''' </summary>
        Friend Function GetColumnIndex() As Integer
            Dim item As EditorItem = Me
            While Not IsNothing(item)
                If String.Compare(item.TagText, "TD", True, CultureInfo.InvariantCulture) = 0 OrElse String.Compare(item.TagText, "TH", True, CultureInfo.InvariantCulture) = 0 Then
                    Return item.GetIndex()
                End If
                item = item.ParentItem
            End While
            Return -1
        End Function

        Friend Overridable Function HasChanges() As Boolean
            Return Me.IsDirty
        End Function

        Friend Overridable Function AllChildrenValid() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Called on a container when its last child leaves it.
        ''' </summary>
        Friend Overridable Sub OnEmptied()
        End Sub

    End Class

    Partial Friend Class ContainerItem

        Friend Sub New(ByVal owner As HtmlEditor, ByVal parent As EditorItem, ByVal identifier As String, ByVal tag As String, ByVal startTag As Boolean, ByVal html As String)
            MyBase.New(owner, parent, identifier, tag, startTag, html)
            Children = New ArrayList()
            NameText = tag
        End Sub

        Friend Overrides Sub AppendChild(ByVal item As EditorItem)
            Children.Add(item)
        End Sub

        Friend Overrides Sub DetachChild(ByVal item As EditorItem)
            If Children.Contains(item) Then
                Children.Remove(item)
                If Children.Count = 0 Then
                    Me.OnEmptied()
                End If
            End If
        End Sub

        Friend Overrides Function IndexOfChild(ByVal item As EditorItem) As Integer
            Return Children.IndexOf(item)
        End Function

        ''' <summary>
        ''' Counts the items with the given tag in this container and below, compared without case.
        ''' </summary>
        Friend Function CountByTag(ByVal tag As String) As Integer
            Dim count As Integer = 0
            For Each child As EditorItem In Children
                If String.Compare(child.TagText, tag, True, CultureInfo.InvariantCulture) = 0 Then
                    count += 1
                End If
                If child.IsContainer Then
                    count += DirectCast(child, ContainerItem).CountByTag(tag)
                End If
            Next
            Return count
        End Function

        ''' <summary>
        ''' Adds the selected items in this container and below, in tree order.
        ''' </summary>
        Friend Sub CollectSelectedItems(ByRef items As ArrayList)
            For Each child As EditorItem In Children
                If child.IsSelected Then
                    items.Add(child)
                End If
                If child.IsContainer Then
                    DirectCast(child, ContainerItem).CollectSelectedItems(items)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Puts this container and every item below it into itemsById under its id.
        ''' </summary>
        Friend Sub IndexItems(ByVal itemsById As Hashtable)
            Dim allItems As New ArrayList()
            Me.CollectItems(allItems)
            For Each item As EditorItem In allItems
                itemsById(item.Id) = item
            Next
        End Sub

        ''' <summary>
        ''' Records a NAME attribute value among the used names (upper-cased, as RegisterElement
        ''' keeps them), or among the reserved names when reserved is set.
        ''' </summary>
        Private Sub RegisterName(ByVal name As String, ByVal value As String, ByVal reserved As Boolean)
            If name = "" Then
                Return
            End If
            Dim key As String = name.ToUpper(CultureInfo.InvariantCulture)
            If reserved Then
                If IsNothing(ReservedNames) Then
                    ReservedNames = New Hashtable()
                End If
                ReservedNames(key) = value
            Else
                If IsNothing(UsedNames) Then
                    UsedNames = New Hashtable()
                End If
                UsedNames(key) = value
            End If
        End Sub

    End Class

End Class
End Namespace
