Imports System.Text

Namespace Global.Parser

    ''' <summary>What a markup node is: an element with content (Start), a self-closed or void element (Empty), or text.</summary>
    Public Enum TagType
        ''' <summary>
        ''' Given to a tag that neither ends in "/&gt;" nor is a void element; Parse makes it the
        ''' open element, so what follows nests in it.
        ''' </summary>
        Start
        Empty
        Text
    End Enum

    ''' <summary>
    ''' A node of page markup (HTML, asp: and GEN: tags, text). Name is the tag as written
    ''' (e.g. GEN:RECORD); Value is the node's whole markup; the Identifier is its NAME or ID.
    ''' </summary>
    Public Class Tag
        Inherits EventArgs

        Friend m_Name As String = ""
        Friend m_Type As TagType = TagType.Text
        ''' <summary>
        ''' For text nodes, the text itself; for elements, the start tag exactly as read, which
        ''' StartTag returns until an attribute is set.
        ''' </summary>
        Friend m_StartText As String = ""
        ''' <summary>
        ''' Set only when a matching end tag is found, so it stays "" for Empty tags and for Start
        ''' tags closed implicitly or never.
        ''' </summary>
        Friend m_EndText As String = ""
        ''' <summary>
        ''' Two-string arrays of name and value in markup order; a name with no "=" has value "",
        ''' and duplicate names are all kept.
        ''' </summary>
        Friend m_Attributes As New ArrayList
        ''' <summary>
        ''' Once True, StartTag rebuilds the tag from m_Attributes, so its original spacing and
        ''' quoting are lost on output.
        ''' </summary>
        Friend m_Changed As Boolean
        Friend ReadOnly Children As New ArrayList
        Friend Parent As Tag

        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property TagType() As TagType
            Get
                Return m_Type
            End Get
        End Property

        ''' <summary>
        ''' Built afresh on each read from start tag, children and end text, so it shows changes
        ''' made after parsing.
        ''' </summary>
        Public ReadOnly Property Value() As String
            Get
                Dim text As New StringBuilder
                Write(text)
                Return text.ToString()
            End Get
        End Property

        ''' <summary>The value of the attribute (any case), or Nothing.</summary>
        Public Function GetAttribute(ByVal attributeName As String) As String
            ' A linear scan in markup order, so with duplicate names the first one wins.
            For Each pair As String() In m_Attributes
                If String.Equals(pair(0), attributeName, StringComparison.OrdinalIgnoreCase) Then Return pair(1)
            Next
            Return Nothing
        End Function

        ''' <summary>Sets the attribute, adding it when the tag has none of that name.</summary>
        Public Sub UpdateAttribute(ByVal attributeName As String, ByVal attributeValue As String)
            ' Set before the search, so even writing the current value makes the tag rebuilt on
            ' output.
            m_Changed = True
            For Each pair As String() In m_Attributes
                If String.Equals(pair(0), attributeName, StringComparison.OrdinalIgnoreCase) Then
                    pair(1) = attributeValue
                    Return
                End If
            Next
            m_Attributes.Add(New String() {attributeName, attributeValue})
        End Sub

        Public ReadOnly Property Identifier() As String
            Get
                ' NAME wins; ID is read only when NAME is missing or empty, and the result is
                ' Nothing when neither gives a value.
                Dim id As String = GetAttribute("NAME")
                If String.IsNullOrEmpty(id) Then id = GetAttribute("ID")
                Return id
            End Get
        End Property

        Public ReadOnly Property HasIdentifier() As Boolean
            Get
                Return Not String.IsNullOrEmpty(Identifier)
            End Get
        End Property

        Friend ReadOnly Property IsGenOrAsp() As Boolean
            Get
                ' Text nodes never count; the prefix test ignores case, so asp:Label and ASP:LABEL
                ' both match, while a name of just "GEN" does not.
                Return m_Type <> TagType.Text AndAlso (m_Name.StartsWith("GEN:", StringComparison.OrdinalIgnoreCase) OrElse m_Name.StartsWith("ASP:", StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        ''' <summary>
        ''' Unchanged tags give the text as read; otherwise each attribute is written name="value",
        ''' in single quotes when the value holds a double quote, and a Nothing value prints as
        ''' name="".
        ''' </summary>
        Private Function StartTag() As String
            If Not m_Changed Then Return m_StartText
            Dim text As New StringBuilder("<" & m_Name)
            For Each pair As String() In m_Attributes
                Dim quote As String = If(pair(1) IsNot Nothing AndAlso pair(1).Contains(""""), "'", """")
                text.Append(" ").Append(pair(0)).Append("=").Append(quote).Append(pair(1)).Append(quote)
            Next
            ' Only an Empty tag first written with "/>" gets " />" back; a void tag written as
            ' <br> keeps a plain ">".
            text.Append(If(m_Type = TagType.Empty AndAlso m_StartText.EndsWith("/>"), " />", ">"))
            Return text.ToString()
        End Function

        Friend Sub Write(ByVal text As StringBuilder)
            If m_Type = TagType.Text Then
                text.Append(m_StartText)
                Return
            End If
            text.Append(StartTag())
            For Each child As Tag In Children
                child.Write(text)
            Next
            text.Append(m_EndText)
        End Sub

        ''' <summary>
        ''' One node per line; with indent, depth 2 gets four spaces. Text is trimmed and
        ''' whitespace-only text dropped, so unlike Write this does not reproduce the markup.
        ''' </summary>
        Friend Sub WritePretty(ByVal text As StringBuilder, ByVal depth As Integer, ByVal indent As Boolean)
            Dim pad As String = If(indent, New String(" "c, depth * 2), "")
            If m_Type = TagType.Text Then
                Dim trimmed As String = m_StartText.Trim()
                If trimmed <> "" Then text.Append(pad).Append(trimmed).Append(vbCrLf)
                Return
            End If
            text.Append(pad).Append(StartTag()).Append(vbCrLf)
            For Each child As Tag In Children
                child.WritePretty(text, depth + 1, indent)
            Next
            If m_EndText <> "" Then text.Append(pad).Append(m_EndText).Append(vbCrLf)
        End Sub
    End Class

    ''' <summary>
    ''' Reads page markup into a tree of Tags that can be searched, changed and written back.
    ''' Text, comments and &lt;% %&gt; blocks are kept as they are; an end tag with no open tag
    ''' stays text.
    ''' </summary>
    Public Class ASPXParser

        ''' <summary>
        ''' Upper case, compared with the upper-cased tag name, so &lt;BR&gt; and &lt;br&gt; are
        ''' both Empty without "/&gt;".
        ''' </summary>
        Private Shared ReadOnly VoidElements As String() = {"AREA", "BASE", "BR", "COL", "EMBED", "HR", "IMG", "INPUT", "LINK", "META", "PARAM", "SOURCE", "WBR"}

        Private m_Root As New Tag

        ''' <summary>
        ''' Replaces any earlier tree; position is where the next '&lt;' search starts, textStart
        ''' where unstored text starts, and open is the element new nodes go into.
        ''' </summary>
        Public Sub Parse(ByVal markup As String)
            m_Root = New Tag
            m_Root.m_Type = TagType.Start
            Dim open As Tag = m_Root
            Dim position As Integer = 0
            Dim textStart As Integer = 0
            markup = If(markup, "")
            While position < markup.Length
                Dim lt As Integer = markup.IndexOf("<"c, position)
                ' No '<' left, or '<' as the last character: the loop ends and the rest becomes
                ' text.
                If lt < 0 OrElse lt + 1 >= markup.Length Then Exit While
                Dim nextChar As Char = markup(lt + 1)
                Dim tagEnd As Integer
                ' Server blocks and comments are skipped without moving textStart, so they end up
                ' verbatim in the next text node.
                If nextChar = "%"c Then
                    tagEnd = markup.IndexOf("%>", lt + 2)
                    position = If(tagEnd < 0, markup.Length, tagEnd + 2)
                    Continue While
                ElseIf String.CompareOrdinal(markup, lt, "<!--", 0, 4) = 0 Then
                    tagEnd = markup.IndexOf("-->", lt + 4)
                    position = If(tagEnd < 0, markup.Length, tagEnd + 3)
                    Continue While
                ElseIf nextChar <> "/"c AndAlso Not Char.IsLetter(nextChar) Then
                    position = lt + 1
                    Continue While
                End If
                tagEnd = FindTagEnd(markup, lt + 1)
                ' A tag with no closing '>' ends parsing; everything from textStart on becomes one
                ' text node.
                If tagEnd < 0 Then Exit While
                Dim tagText As String = markup.Substring(lt, tagEnd + 1 - lt)
                If nextChar = "/"c Then
                    Dim closeName As String = tagText.Substring(2, tagText.Length - 3).Trim()
                    Dim match As Tag = open
                    ' Walks up to the nearest open element of that name, any case; the elements
                    ' passed over close with it but get no end text, as p does in <div><p>x</div>.
                    While match IsNot m_Root AndAlso Not String.Equals(match.m_Name, closeName, StringComparison.OrdinalIgnoreCase)
                        match = match.Parent
                    End While
                    ' No open element of that name: the end tag is skipped without moving
                    ' textStart, so it stays in the text.
                    If match Is m_Root Then
                        position = tagEnd + 1
                        Continue While
                    End If
                    ' Text before the end tag belongs to the innermost open element, which may be
                    ' a descendant of the matched one.
                    AddText(open, markup, textStart, lt)
                    match.m_EndText = tagText
                    open = match.Parent
                Else
                    AddText(open, markup, textStart, lt)
                    Dim element As Tag = ReadStartTag(tagText)
                    element.Parent = open
                    open.Children.Add(element)
                    If element.m_Type = TagType.Start Then open = element
                End If
                position = tagEnd + 1
                textStart = position
            End While
            ' Trailing text goes into whatever element is still open.
            AddText(open, markup, textStart, markup.Length)
        End Sub

        ''' <summary>
        ''' Adds markup from start up to end, exclusive; an empty range adds nothing, so adjacent
        ''' tags get no empty text node.
        ''' </summary>
        Private Shared Sub AddText(ByVal parent As Tag, ByVal markup As String, ByVal start As Integer, ByVal [end] As Integer)
            If [end] <= start Then Return
            Dim text As New Tag
            text.m_StartText = markup.Substring(start, [end] - start)
            text.Parent = parent
            parent.Children.Add(text)
        End Sub

        ''' <summary>The index of the "&gt;" that ends the tag, skipping quoted values and &lt;% %&gt; blocks.</summary>
        Private Shared Function FindTagEnd(ByVal markup As String, ByVal start As Integer) As Integer
            ' quote holds the open quote character, or Nothing outside quotes, so the '>' in
            ' title="a>b" does not end the tag.
            Dim quote As Char = Nothing
            Dim i As Integer = start
            While i < markup.Length
                Dim c As Char = markup(i)
                If quote <> Nothing Then
                    If c = quote Then quote = Nothing
                ElseIf c = """"c OrElse c = "'"c Then
                    quote = c
                ElseIf c = "<"c AndAlso i + 1 < markup.Length AndAlso markup(i + 1) = "%"c Then
                    ' A <% %> block inside the tag is skipped whole; i goes to the '>' of "%>",
                    ' and the increment steps past it.
                    Dim close As Integer = markup.IndexOf("%>", i + 2)
                    If close < 0 Then Return -1
                    i = close + 1
                ElseIf c = ">"c Then
                    Return i
                End If
                i += 1
            End While
            Return -1
        End Function

        Private Shared Function ReadStartTag(ByVal tagText As String) As Tag
            Dim element As New Tag
            element.m_StartText = tagText
            Dim i As Integer = 1
            ' The name runs from after '<' up to whitespace, '>' or '/': "<GEN:RECORD NAME='r'>"
            ' gives GEN:RECORD.
            While i < tagText.Length AndAlso Not Char.IsWhiteSpace(tagText(i)) AndAlso tagText(i) <> ">"c AndAlso tagText(i) <> "/"c
                i += 1
            End While
            element.m_Name = tagText.Substring(1, i - 1)
            Dim selfClosed As Boolean = tagText.EndsWith("/>")
            element.m_Type = If(selfClosed OrElse Array.IndexOf(VoidElements, element.m_Name.ToUpperInvariant()) >= 0, TagType.Empty, TagType.Start)
            ' For <img src=a /> the name ends at index 4, and the body is " src=a ".
            Dim body As String = tagText.Substring(i, tagText.Length - i - If(selfClosed, 2, 1))
            Dim j As Integer = 0
            While j < body.Length
                While j < body.Length AndAlso Char.IsWhiteSpace(body(j))
                    j += 1
                End While
                Dim nameStart As Integer = j
                While j < body.Length AndAlso Not Char.IsWhiteSpace(body(j)) AndAlso body(j) <> "="c
                    j += 1
                End While
                ' No name character here, at the body's end or at a stray '=': reading stops, and
                ' the rest of the body is dropped.
                If j = nameStart Then Exit While
                Dim attrName As String = body.Substring(nameStart, j - nameStart)
                Dim attrValue As String = ""
                While j < body.Length AndAlso Char.IsWhiteSpace(body(j))
                    j += 1
                End While
                If j < body.Length AndAlso body(j) = "="c Then
                    j += 1
                    While j < body.Length AndAlso Char.IsWhiteSpace(body(j))
                        j += 1
                    End While
                    If j < body.Length AndAlso (body(j) = """"c OrElse body(j) = "'"c) Then
                        ' A quoted value runs to the next quote of the same kind, or to the body's
                        ' end if there is none.
                        Dim close As Integer = body.IndexOf(body(j), j + 1)
                        If close < 0 Then close = body.Length
                        attrValue = body.Substring(j + 1, close - j - 1)
                        j = close + 1
                    Else
                        ' An unquoted value runs to the next whitespace; a name with no "=", such
                        ' as disabled, keeps the value "".
                        Dim valueStart As Integer = j
                        While j < body.Length AndAlso Not Char.IsWhiteSpace(body(j))
                            j += 1
                        End While
                        attrValue = body.Substring(valueStart, j - valueStart)
                    End If
                End If
                element.m_Attributes.Add(New String() {attrName, attrValue})
            End While
            Return element
        End Function

        ''' <summary>
        ''' Pre-order, depth first: each element comes before its descendants, which gives document
        ''' order; text nodes are left out.
        ''' </summary>
        Private Shared Sub CollectElements(ByVal parent As Tag, ByVal result As ArrayList)
            For Each child As Tag In parent.Children
                If child.m_Type <> TagType.Text Then
                    result.Add(child)
                    CollectElements(child, result)
                End If
            Next
        End Sub

        Private Function AllElements() As ArrayList
            Dim result As New ArrayList
            CollectElements(m_Root, result)
            Return result
        End Function

        ''' <summary>The tags named name, with or without their prefix (any case), in document order.</summary>
        Public Function GetTagByName(ByVal tagName As String) As ArrayList
            Dim result As New ArrayList
            For Each element As Tag In AllElements()
                ' The part after the first ':', or the whole name when there is none, as IndexOf
                ' gives -1: so RECORD finds GEN:RECORD.
                Dim localName As String = element.m_Name.Substring(element.m_Name.IndexOf(":"c) + 1)
                If String.Equals(element.m_Name, tagName, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(localName, tagName, StringComparison.OrdinalIgnoreCase) Then result.Add(element)
            Next
            Return result
        End Function

        ''' <summary>The first tag whose NAME or ID is id, or Nothing.</summary>
        Public Function GetTagById(ByVal id As String) As Tag
            For Each element As Tag In AllElements()
                ' Compared through Identifier, so an element whose NAME is set is not found by its
                ' ID; a Nothing id matches the first element whose Identifier is Nothing.
                If String.Equals(element.Identifier, id, StringComparison.OrdinalIgnoreCase) Then Return element
            Next
            Return Nothing
        End Function

        ''' <summary>The first node of the markup (an element, or text).</summary>
        Public Function ConvertToTag(ByVal markup As String) As Tag
            ' Parsed in a separate parser, so this tree is untouched; the node returned keeps that
            ' parser's root as its Parent.
            Dim reader As New ASPXParser
            reader.Parse(markup)
            If reader.m_Root.Children.Count = 0 Then Return New Tag
            Return CType(reader.m_Root.Children(0), Tag)
        End Function

        ''' <summary>The GEN: and asp: tags nearest the top: found through plain HTML, not inside one another.</summary>
        Public ReadOnly Property GenAndAspInCurrentDomLevel() As ArrayList
            Get
                Dim result As New ArrayList
                CollectGenAndAsp(m_Root, result)
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Does not descend into a GEN: or asp: tag once found, so in
        ''' &lt;div&gt;&lt;gen:a&gt;&lt;asp:b/&gt;&lt;/gen:a&gt;&lt;/div&gt; only gen:a is returned.
        ''' </summary>
        Private Shared Sub CollectGenAndAsp(ByVal parent As Tag, ByVal result As ArrayList)
            For Each child As Tag In parent.Children
                If child.IsGenOrAsp Then
                    result.Add(child)
                ElseIf child.m_Type <> TagType.Text Then
                    CollectGenAndAsp(child, result)
                End If
            Next
        End Sub

        ''' <summary>Puts markup in front of the tag whose NAME or ID is id.</summary>
        Public Sub InsertAbove(ByVal id As String, ByVal markup As String)
            ' No element with that identifier: nothing happens. The markup goes in unparsed as one
            ' text node, so no search finds tags inside it.
            Dim target As Tag = GetTagById(id)
            If target Is Nothing Then Return
            Dim text As New Tag
            text.m_StartText = markup
            text.Parent = target.Parent
            target.Parent.Children.Insert(target.Parent.Children.IndexOf(target), text)
        End Sub

        ''' <summary>Takes the tag out; with removeChildren False its content takes its place.</summary>
        Public Sub Remove(ByVal target As Tag, ByVal removeChildren As Boolean)
            ' A detached tag, the root, or a tag its parent no longer lists is left as it is.
            If target Is Nothing OrElse target.Parent Is Nothing Then Return
            Dim siblings As ArrayList = target.Parent.Children
            Dim index As Integer = siblings.IndexOf(target)
            If index < 0 Then Return
            siblings.RemoveAt(index)
            If Not removeChildren Then
                For Each child As Tag In target.Children
                    child.Parent = target.Parent
                Next
                ' The children take the removed tag's index, in order; with removeChildren True,
                ' they stay on the detached tag.
                siblings.InsertRange(index, target.Children)
            End If
            target.Parent = Nothing
        End Sub

        Public Sub RemoveTagAndMoveChildrenUp(ByVal target As Tag)
            Remove(target, False)
        End Sub

        ''' <summary>Gives the tags named oldName (NAME or ID) the name newName.</summary>
        Public Sub Rename(ByVal oldName As String, ByVal newName As String)
            ' NAME and ID are both checked, so both can be renamed; each rename sets m_Changed, so
            ' that start tag is rebuilt.
            For Each element As Tag In AllElements()
                For Each attributeName As String In New String() {"NAME", "ID"}
                    If String.Equals(element.GetAttribute(attributeName), oldName, StringComparison.OrdinalIgnoreCase) Then element.UpdateAttribute(attributeName, newName)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Writes the root's children, not the root; an unchanged tree gives back the parsed
        ''' markup, as all text and tags are kept verbatim.
        ''' </summary>
        Public Function ConvertToString() As String
            Dim text As New StringBuilder
            For Each child As Tag In m_Root.Children
                child.Write(text)
            Next
            Return text.ToString()
        End Function

        Public Overrides Function ToString() As String
            Return ConvertToString()
        End Function

        ''' <summary>The markup one tag a line; with indent, each level two spaces in.</summary>
        Public Function PrettyPrint(ByVal indent As Boolean) As String
            Dim text As New StringBuilder
            For Each child As Tag In m_Root.Children
                child.WritePretty(text, 0, indent)
            Next
            Return text.ToString()
        End Function

    End Class

End Namespace

Namespace Global.GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes

    ''' <summary>The tags added to and removed from a layout by an edit in the layout grid.</summary>
    Public Class ChangeOnQEEventArgs
        Inherits EventArgs

        Private ReadOnly m_Added As Parser.Tag()
        Private ReadOnly m_Removed As Parser.Tag()

        Public Sub New(ByVal addedTags As Parser.Tag(), ByVal removedTags As Parser.Tag())
            ' A Nothing list of added tags becomes an empty array, but removedTags is kept as
            ' passed, so RemovededTag can return Nothing.
            m_Added = If(addedTags, New Parser.Tag() {})
            m_Removed = removedTags
        End Sub

        Public ReadOnly Property AddedTag() As Parser.Tag()
            Get
                Return m_Added
            End Get
        End Property

        Public ReadOnly Property RemovededTag() As Parser.Tag()
            Get
                Return m_Removed
            End Get
        End Property
    End Class

    ''' <summary>The tags taken out of a cell of the layout grid.</summary>
    Public Class RemoveFromCellEventArgs
        Inherits EventArgs

        Private ReadOnly m_Tags As Parser.Tag()

        Public Sub New(ByVal tags As Parser.Tag())
            ' Stored by reference, so later changes to the caller's array show through Tag.
            m_Tags = tags
        End Sub

        Public ReadOnly Property Tag() As Parser.Tag()
            Get
                Return m_Tags
            End Get
        End Property
    End Class

    ''' <summary>The binder tree node whose bindings changed (Nothing when the change concerns no one node).</summary>
    Public Class BinderTreeNodeArgs
        Inherits EventArgs

        Private ReadOnly m_Node As TreeNode

        Public Sub New(ByVal node As TreeNode)
            m_Node = node
        End Sub

        Public ReadOnly Property Node() As TreeNode
            Get
                Return m_Node
            End Get
        End Property
    End Class

End Namespace
