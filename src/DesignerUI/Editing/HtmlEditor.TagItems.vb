' Provides the tree nodes for the HTML editor's items. TagItem holds one tag's raw text (TagHtml),
' its closing text and an attribute table keyed by upper-cased names. Its string helpers rewrite
' tag text while keeping an upper-cased copy aligned with the original. ContainerItem extends
' TagItem with an ordered Children list and recursive walks over it: collecting the tree in
' pre-order, finding dirty or selectable items, clearing or setting dirty flags, and locating
' table cells by row and column. DepthComparer orders selected items by row, then by position.
Imports System.Globalization

Namespace DesignerUI.Editing

Partial Class HtmlEditor

#Region "public Class Tag-EditorItem"
    Friend Class TagItem
        Inherits EditorItem

        ''' <summary>
        ''' Table tag names with a semicolon on both ends, for whole-name ";TAG;" lookups like those
        ''' on GeneratedTagList.
        ''' </summary>
        Friend Const TableTags As String = ";TD;TH;TR;TABLE;"

        Friend StartTagFlag As Boolean
        Friend TagHtml As String
        Friend InnerValue As String
        Friend ClosingHtml As String
        ''' <summary>
        ''' Attribute values keyed by upper-cased names. AttributeValue, HasAttribute and
        ''' RemoveAttribute all use upper-cased keys.
        ''' </summary>
        Friend Attributes As Hashtable = Nothing

        ''' <summary>
        ''' Generated tags (names in GeneratedTagList, any case) are made self-closing by inserting
        ''' " /" before the last "&gt;", unless a "/" already follows the last quote.
        ''' &lt;GEN:FieldValue Name="City"&gt; becomes &lt;GEN:FieldValue Name="City" /&gt;. In
        ''' &lt;GEN:Image Src="a/b.gif"&gt; the only slash lies before the last quote, so " /" is
        ''' still added, while &lt;GEN:Image Src="x" /&gt; stays as is. Empty html returns before
        ''' Refresh, which leaves ClosingHtml unset.
        ''' </summary>
        Friend Sub New(ByVal owner As HtmlEditor, ByVal parent As EditorItem, ByVal identifier As String, ByVal tag As String, ByVal startTag As Boolean, ByVal html As String)
            MyBase.New(owner, parent, tag, identifier)
            Dim updateStartTag As Boolean = True
            If HtmlEditor.GeneratedTagList.IndexOf(";" & tag & ";", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                Dim closePos, quotePos As Integer
                Dim slashPos As Integer = html.LastIndexOf("/", StringComparison.InvariantCulture)
                quotePos = html.LastIndexOf("""", StringComparison.InvariantCulture)
                closePos = html.LastIndexOf(">", StringComparison.InvariantCulture)
                If closePos >= 0 Then
                    If slashPos <= 0 OrElse slashPos <= quotePos Then
                        html = html.Substring(0, closePos) & " /" & html.Substring(closePos)
                    End If
                End If
            End If
            TagHtml = html
            If updateStartTag Then
                StartTagFlag = startTag
            End If
            Attributes = Nothing
            If TagHtml = "" Then
                Return
            End If
            Me.Refresh()
            ClosingHtml = ""
        End Sub

        Friend Overrides ReadOnly Property IsStartTag() As Boolean
            Get
                Return StartTagFlag
            End Get
        End Property

        ''' <summary>
        ''' Prefixes the first attributeName= in the tag with IGNORE, in html and in its upper-cased
        ''' copy at the same index, so the two stay aligned: for ONCLICK, onclick="f()" becomes
        ''' IGNOREonclick="f()". attributeName must be upper case because it is searched for in
        ''' upper.
        ''' </summary>
        Private Sub MarkAttributeIgnored(ByRef html As String, ByRef upper As String, ByVal attributeName As String)
            Dim pos As Integer = upper.IndexOf(attributeName & "=", StringComparison.InvariantCulture)
            If pos < 0 Then
                Return
            End If
            upper = upper.Substring(0, pos) & "IGNORE" & upper.Substring(pos)
            html = html.Substring(0, pos) & "IGNORE" & html.Substring(pos)
        End Sub

        ''' <summary>
        ''' Removes every &lt;% ... %&gt; block along with its delimiters, so a&lt;%=x%&gt;b becomes
        ''' ab. Text that starts with &lt;% is emptied entirely, and an unclosed &lt;% stops the
        ''' loop with the rest left as is.
        ''' </summary>
        Private Sub StripServerCode(ByRef html As String)
            If html.StartsWith("<%") Then
                html = ""
                Return
            End If
            Dim startPos As Integer = html.IndexOf("<%", StringComparison.InvariantCulture)
            While startPos >= 0
                Dim endPos As Integer = html.IndexOf("%>", startPos, StringComparison.InvariantCulture)
                If endPos < 0 Then
                    Exit While
                End If
                html = html.Substring(0, startPos) & html.Substring(endPos + 2)
                ' The search restarts at 0 because the text before startPos has no <% left.
                startPos = html.IndexOf("<%", StringComparison.InvariantCulture)
            End While
        End Sub

        ''' <summary>
        ''' Cuts each occurrence of tag through the next "&gt;" out of html and upper alike, keeping
        ''' the two the same length. tag is searched for in upper, so it must be upper case.
        ''' "&lt;FONT" turns x&lt;font size=2&gt;y&lt;/font&gt; into xy&lt;/font&gt;, because the
        ''' closing tag does not contain "&lt;FONT". An unclosed tag ends the loop. Any exception is
        ''' swallowed, and the edits made so far are kept.
        ''' </summary>
        Private Sub RemoveTags(ByRef html As String, ByRef upper As String, ByVal tag As String)
            Try
                Dim startPos As Integer = upper.IndexOf(tag, StringComparison.InvariantCulture)
                While startPos >= 0
                    Dim endPos As Integer = upper.IndexOf(">", startPos + tag.Length, StringComparison.InvariantCulture)
                    If endPos < 0 Then
                        Exit While
                    End If
                    Dim htmlBefore As String = ""
                    Dim upperBefore As String
                    Dim htmlAfter As String = ""
                    upperBefore = ""
                    Dim upperAfter As String = ""
                    If startPos > 0 Then
                        htmlBefore = html.Substring(0, startPos)
                        upperBefore = upper.Substring(0, startPos)
                    End If
                    If endPos + 1 < html.Length Then
                        htmlAfter = html.Substring(endPos + 1)
                        upperAfter = upper.Substring(endPos + 1)
                    End If
                    upper = upperBefore & upperAfter
                    html = htmlBefore & htmlAfter
                    startPos = upper.IndexOf(tag, StringComparison.InvariantCulture)
                End While
            Catch ex As Exception
            End Try
        End Sub

        Friend ReadOnly Property Html() As String
            Get
                Return TagHtml
            End Get
        End Property

        Protected Property InnerText() As String
            Get
                Return InnerValue
            End Get
            Set(ByVal Value As String)
                InnerValue = Value
            End Set
        End Property

        Friend ReadOnly Property EndTag() As String
            Get
                Return ClosingHtml
            End Get
        End Property

        ''' <summary>
        ''' Replaces the first case-insensitive match of find: for "Width=10", find "WIDTH" and
        ''' replacement "Height", the result is "Height=10". A match at the very end leaves nothing
        ''' after the replacement.
        ''' </summary>
        Private Sub ReplaceFirst(ByRef text As String, ByVal find As String, ByVal replacement As String)
            Dim pos As Integer
            Dim upper As String = text.ToUpper(CultureInfo.InvariantCulture)
            pos = upper.IndexOf(find.ToUpper(CultureInfo.InvariantCulture), StringComparison.InvariantCulture)
            If pos >= 0 Then
                Dim before As String = ""
                Dim after As String = ""
                If pos > 0 Then
                    before = text.Substring(0, pos)
                End If
                If pos + find.Length <= upper.Length - 1 Then
                    after = text.Substring(pos + find.Length)
                End If
                text = before & replacement & after
            End If
        End Sub

        ''' <summary>
        ''' Removes name="value" from TagHtml, matching the name in any case but only in
        ''' double-quoted form, then drops its upper-cased key. It returns early when the attribute
        ''' has no value, so an attribute with an empty value stays. The space before the attribute
        ''' is kept: removing width from &lt;td WIDTH="50" class="x"&gt; gives &lt;td
        ''' class="x"&gt;.
        ''' </summary>
        Friend Sub RemoveAttribute(ByVal name As String)
            If Me.AttributeValue(name) = "" Then
                Return
            End If
            Dim endPos As Integer
            Dim search As String = name.ToUpper(CultureInfo.InvariantCulture) & "="""
            Dim pos As Integer = TagHtml.ToUpper(CultureInfo.InvariantCulture).IndexOf(search, StringComparison.InvariantCulture)
            If pos < 0 Then
                Return
            End If
            endPos = TagHtml.ToUpper(CultureInfo.InvariantCulture).IndexOf("""", pos + search.Length)
            If endPos < 0 Then
                Return
            End If
            TagHtml = TagHtml.Substring(0, pos) & TagHtml.Substring(endPos + 1)
            Attributes.Remove(name.ToUpper(CultureInfo.InvariantCulture))
        End Sub

        ''' <summary>
        ''' Stores the key exactly as given, and only in the table, not in TagHtml. AttributeValue
        ''' and HasAttribute look keys up upper-cased, so they find only names set here in upper
        ''' case.
        ''' </summary>
        Friend Sub SetAttribute(ByVal name As String, ByVal value As String)
            If Attributes.ContainsKey(name) Then
                Attributes(name) = value
            Else
                Attributes.Add(name, value)
            End If
        End Sub

        Friend Overrides ReadOnly Property IsElement() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Empty for end tags and for missing names. The lookup upper-cases name, and
        ''' ClearDirtyFlag runs before it.
        ''' </summary>
        Friend ReadOnly Property AttributeValue(ByVal name As String) As String
            Get
                Dim result As String = ""
                If StartTagFlag Then
                    Me.ClearDirtyFlag()
                    If Attributes(name.ToUpper(CultureInfo.InvariantCulture)) Is Nothing Then
                        result = ""
                    Else
                        result = Attributes(name.ToUpper(CultureInfo.InvariantCulture)).ToString()
                    End If
                End If
                Return result
            End Get
        End Property

        ''' <summary>
        ''' False for end tags. The name is upper-cased for the lookup.
        ''' </summary>
        Friend ReadOnly Property HasAttribute(ByVal name As String) As Boolean
            Get
                If Not StartTagFlag Then
                    Return False
                End If
                Me.ClearDirtyFlag()
                Return Attributes.ContainsKey(name.ToUpper(CultureInfo.InvariantCulture))
            End Get
        End Property

        ''' <summary>
        ''' Leaf case: only the item itself can be dirty.
        ''' </summary>
        Friend Overrides Function FindDirtyItem() As EditorItem
            If Me.IsDirty Then
                Return Me
            End If
            Return Nothing
        End Function

        Friend Overrides Function HasChanges() As Boolean
            Return MyBase.HasChanges()
        End Function
    End Class
#End Region

#Region "public Class Container-Tag-EditorItem"
    Partial Friend Class ContainerItem
        Inherits TagItem

        Friend NameText As String
        Friend Children As ArrayList
        Friend IsFixedValue As Boolean

        Public Property ElementName() As String
            Get
                ' Always returned in lower case, whatever case was stored.
                Return NameText.ToLower(CultureInfo.InvariantCulture)
            End Get
            Set(ByVal Value As String)
                NameText = Value
            End Set
        End Property

        Friend ReadOnly Property ChildItems() As ArrayList
            Get
                Return Children
            End Get
        End Property

        ''' <summary>
        ''' True when every child's subtree reports valid. An empty container gives True.
        ''' </summary>
        Friend Overrides Function AllChildrenValid() As Boolean
            For Each child As EditorItem In Children
                If Not child.AllChildrenValid() Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Pre-order: the container is added before its children, recursively.
        ''' </summary>
        Friend Overrides Sub CollectItems(ByRef lookupList As ArrayList)
            lookupList.Add(Me)
            Dim child As EditorItem
            For Each child In Children
                child.CollectItems(lookupList)
            Next
        End Sub

        ''' <summary>
        ''' Registers the item under its NAME attribute, or under "" when it has none.
        ''' </summary>
        Private Sub AddNamedItem(ByVal item As TagItem, ByVal value As String, ByVal flag As Boolean)
            Dim name As String = ""
            Dim key As String = "NAME"
            If item.HasAttribute(key) Then
                name = item.AttributeValue(key)
            End If
            Me.RegisterName(name, value, flag)
        End Sub

        ''' <summary>
        ''' Deactivates direct children only; no call goes further down.
        ''' </summary>
        Friend Overrides Sub ClearState()
            Dim child As EditorItem
            For Each child In Children
                child.IsActive = False
            Next
        End Sub

        Friend Overrides Sub OnEmptied()
        End Sub

        ''' <summary>
        ''' DetachChild runs before AppendChild, so the item ends up after the existing children.
        ''' </summary>
        Friend Overrides Sub OnAttached(ByVal item As EditorItem)
            Me.DetachChild(item)
            Me.AppendChild(item)
        End Sub

        ''' <summary>
        ''' Counts through CountByTag for GEN:FIELDVALUE. The label and filter counts below do the
        ''' same for their tags.
        ''' </summary>
        Friend Overrides Function CountValues() As Integer
            Return Me.CountByTag("GEN:FIELDVALUE")
        End Function

        Friend Overrides Function CountLabels() As Integer
            Return Me.CountByTag("GEN:FIELDLABEL")
        End Function

        Friend Overrides Function CountFilters() As Integer
            Return Me.CountByTag("GEN:FIELDFILTER")
        End Function

        ''' <summary>
        ''' Finds the row first, then the child at columnIndex in that row. When the row is missing,
        ''' False is returned with cell left as Nothing.
        ''' </summary>
        Friend Overrides Function TryGetCell(ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByRef cell As ContainerItem) As Boolean
            cell = Nothing
            Dim row As EditorItem
            Dim rowTag As TagItem = Nothing
            row = Nothing
            If Me.TryGetRowAt(rowIndex, row, False) Then
                rowTag = DirectCast(row, TagItem)
                Return rowTag.TryGetChildAt(columnIndex, cell, False)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Bounds-checked child fetch. An out-of-range index returns False and leaves item as it
        ''' was.
        ''' </summary>
        Friend Overrides Function IsFirstIndex(ByVal itemIndex As Integer, ByRef item As EditorItem) As Boolean
            If itemIndex >= 0 AndAlso itemIndex < Children.Count Then
                item = CType(Children(itemIndex), EditorItem)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Collects the selected items into items, then orders them with DepthComparer.
        ''' </summary>
        Friend Sub SortItems(ByRef items As ArrayList)
            Me.CollectSelectedItems(items)
            items.Sort(New DepthComparer())
        End Sub

        ''' <summary>
        ''' Searches children from last to first and returns the first non-Nothing FindSelectionDown
        ''' result. Only when none is found does a dirty container return itself.
        ''' </summary>
        Friend Overrides Function FindSelectionUp() As EditorItem
            Dim index As Integer
            Dim child As EditorItem
            Dim found As EditorItem = Nothing
            For index = Children.Count - 1 To 0 Step -1
                child = CType(Children(index), EditorItem)
                found = child.FindSelectionDown()
                If Not IsNothing(found) Then
                    Exit For
                End If
            Next
            If IsNothing(found) AndAlso Me.IsDirty Then
                found = Me
            End If
            Return found
        End Function

        ''' <summary>
        ''' Returns this container if it is dirty. Otherwise it returns the first dirty item met in
        ''' child order, searching each child's subtree fully before moving to the next.
        ''' </summary>
        Friend Overrides Function FindDirtyItem() As EditorItem
            If IsNothing(Children) Then
                Return Nothing
            End If
            If Me.IsDirty Then
                Return Me
            End If
            Dim enumerator As IEnumerator = Children.GetEnumerator()
            Dim child As EditorItem
            Dim found As EditorItem = Nothing
            While enumerator.MoveNext() AndAlso IsNothing(found)
                child = CType(enumerator.Current, EditorItem)
                found = child.FindDirtyItem()
            End While
            Return found
        End Function

        Friend Overrides ReadOnly Property IsContainer() As Boolean
            Get
                Return True
            End Get
        End Property

        Private Property IsFixed() As Boolean
            Get
                Return IsFixedValue
            End Get
            Set(ByVal Value As Boolean)
                IsFixedValue = Value
            End Set
        End Property

        Friend Function GetChildren() As ArrayList
            Return Children
        End Function

        ''' <summary>
        ''' Recurses into the children but leaves this container's own flag unchanged.
        ''' </summary>
        Friend Overrides Sub ClearDirtyFlag()
            If IsNothing(Children) Then
                Return
            End If
            Dim enumerator As IEnumerator = Children.GetEnumerator()
            While enumerator.MoveNext()
                Dim child As EditorItem = CType(enumerator.Current, EditorItem)
                child.ClearDirtyFlag()
            End While
        End Sub

        ''' <summary>
        ''' Marks each direct child dirty; grandchildren are not touched here.
        ''' </summary>
        Friend Overrides Sub Reset()
            If IsNothing(Children) Then
                Return
            End If
            Dim enumerator As IEnumerator = Children.GetEnumerator()
            While enumerator.MoveNext()
                Dim child As EditorItem = CType(enumerator.Current, EditorItem)
                child.IsDirty = True
            End While
        End Sub

        Friend Overrides Function CanDrop() As Boolean
            If IsNothing(Children) Then
                Return False
            End If
            Dim enumerator As IEnumerator = Children.GetEnumerator()
            While enumerator.MoveNext()
                Dim child As EditorItem = CType(enumerator.Current, EditorItem)
                ' True only when a direct child is text with visible content. "&nbsp;" counts as
                ' content here because False is passed.
                If child.IsText AndAlso Not child.IsWhitespace(False) Then
                    Return True
                End If
            End While
            Return False
        End Function

        Friend Overrides Function CountSiblings() As Integer
            Return Children.Count
        End Function

        ''' <summary>
        ''' Returns the first selectable direct child, or Nothing.
        ''' </summary>
        Friend Overrides Function FindActiveParent() As EditorItem
            Dim child As EditorItem
            For index As Integer = 0 To Children.Count - 1
                child = CType(Children(index), EditorItem)
                If child.IsSelectable Then
                    Return child
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the last selectable direct child, scanning from the end, or Nothing.
        ''' </summary>
        Friend Overrides Function FindSelectionLast() As EditorItem
            Dim child As EditorItem
            For index As Integer = Children.Count - 1 To 0 Step -1
                child = CType(Children(index), EditorItem)
                If child.IsSelectable Then
                    Return child
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the cell in the same column one row up. The first row, a missing row or a row
        ''' too short for that column gives Nothing.
        ''' </summary>
        Friend Overrides Function FindItemAbove(ByVal currentRow As EditorItem, ByVal currentCell As EditorItem) As EditorItem
            Dim rowIndex As Integer = currentRow.GetRowIndex()
            Dim row As EditorItem
            Dim previousIndex As Integer = rowIndex - 1
            If previousIndex < 0 Then
                Return Nothing
            End If
            row = Nothing
            If Me.TryGetRowAt(previousIndex, row, False) Then
                Dim cell As EditorItem
                Dim columnIndex As Integer = currentCell.GetColumnIndex()
                cell = Nothing
                If row.TryGetChildAt(columnIndex, cell, False) Then
                    Return cell
                End If
            End If
            Return Nothing
        End Function

        Private Class DepthComparer
            Implements IComparer

            ''' <summary>
            ''' The sort key is (row index + 1) * 5000 + index, so rows come first: row 0 index 3
            ''' gives 5003, and row 1 index 0 gives 10000. This order holds only while indexes stay
            ''' below 5000. Nothing arguments throw ArgumentNullException.
            ''' </summary>
            Friend Function Compare(ByVal a As Object, ByVal b As Object) As Integer Implements IComparer.Compare
                If a Is Nothing Then
                    Throw New ArgumentNullException("a")
                End If
                If b Is Nothing Then
                    Throw New ArgumentNullException("b")
                End If
                Dim first As EditorItem = CType(a, EditorItem)
                Dim second As EditorItem = CType(b, EditorItem)
                Dim firstKey As Integer = (first.GetRowIndex() + 1) * 5000 + first.GetIndex()
                Dim secondKey As Integer = (second.GetRowIndex() + 1) * 5000 + second.GetIndex()
                Return firstKey.CompareTo(secondKey)
            End Function
        End Class

        Private Structure AttributeEntry
            Friend AttributeText As String
            Friend IsSet As Boolean
        End Structure
    End Class
#End Region

End Class
End Namespace
