Imports System.IO
Imports System.Xml

Namespace Designer.ImlParser

    ''' <summary>Raised for any IML tokenizing, policy or validation failure; Problems holds each message.</summary>
    Public Class ImlParseException
        Inherits Exception

        ''' <summary>
        ''' The list the messages came from, kept as given; the exception message is built from the
        ''' same list by JoinProblems.
        ''' </summary>
        Private ReadOnly m_Problems As IList

        Public Sub New(ByVal problems As IList)
            ' The message joins the problems one per line: two problems "A" and "B" give "A", a
            ' newline, then "B". A Nothing list gives an empty message, and Problems then returns
            ' Nothing.
            MyBase.New(JoinProblems(problems))
            m_Problems = problems
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
            ' A single message is wrapped in a one-item list, so callers that read Problems find
            ' the same text there as in Message.
            m_Problems = New ArrayList(New String() {message})
        End Sub

        Public ReadOnly Property Problems() As IList
            Get
                Return m_Problems
            End Get
        End Property

        Private Shared Function JoinProblems(ByVal problems As IList) As String
            Dim text As New System.Text.StringBuilder
            If problems IsNot Nothing Then
                For Each p As Object In problems
                    ' The separator goes before every item except the first, so the message has no
                    ' leading or trailing newline.
                    If text.Length > 0 Then text.Append(Environment.NewLine)
                    text.Append(CStr(p))
                Next
            End If
            Return text.ToString()
        End Function

    End Class

    Public Class ImlParserUtil
        ''' <summary>The folder the designer is installed in (the folder of the program).</summary>
        Public Shared Function GetInstallDirectory() As String
            ' Trailing separators are trimmed, so a base folder of "/opt/app/" comes back as
            ' "/opt/app" and callers add their own separator.
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        End Function

        ''' <summary>A path written with \ opened on this system.</summary>
        Friend Shared Function LocalPath(ByVal fileName As String) As String
            ' Paths are written with backslashes. Where the system separator is /,
            ' "XML\Parser.policy" becomes "XML/Parser.policy"; where it is \, the text is
            ' unchanged.
            Return fileName.Replace("\"c, Path.DirectorySeparatorChar)
        End Function
    End Class

    ''' <summary>A node of a parsed IML document.</summary>
    Public MustInherit Class IsdElement
        ''' <summary>
        ''' The element's start position, 1-based, copied from its token by IsdElementFactory and
        ''' quoted in problem messages.
        ''' </summary>
        Friend Line As Integer
        Friend Column As Integer
    End Class

    ''' <summary>Text between IML tags (HTML, code), kept as it was written.</summary>
    Public Class IsdTextElement
        Inherits IsdElement

        Private ReadOnly m_Text As String

        Public Sub New(ByVal text As String)
            m_Text = text
        End Sub

        Public Function GetText() As String
            Return m_Text
        End Function
    End Class

    ''' <summary>An IML tag such as &lt;GEN:RECORD NAME="Orders"&gt;…&lt;/GEN:RECORD&gt;. Tag and attribute names are upper case.</summary>
    Public Class IsdMarkupElement
        Inherits IsdElement

        Private ReadOnly m_Prefix As String
        Private ReadOnly m_Tag As String
        Private ReadOnly m_Attributes As IDictionary
        Private ReadOnly m_Children As New ArrayList
        ''' <summary>
        ''' Set for tags written as &lt;GEN:X/&gt;. IsdXmlSerializer reads it to keep such tags
        ''' self-closed when they are written back.
        ''' </summary>
        Friend IsEmptyTag As Boolean

        Public Sub New(ByVal prefix As String, ByVal tag As String, ByVal attributes As IDictionary)
            ' Upper-casing here makes tags compare without regard to case: "gen" and "record" are
            ' stored as GEN and RECORD.
            m_Prefix = prefix.ToUpperInvariant()
            m_Tag = tag.ToUpperInvariant()
            ' Attributes are copied into a new case-insensitive dictionary with upper-cased keys,
            ' so NAME and name reach the same entry; if the source holds both spellings, the one
            ' enumerated last wins. A Nothing source gives an empty dictionary.
            m_Attributes = New Specialized.ListDictionary(StringComparer.OrdinalIgnoreCase)
            If attributes IsNot Nothing Then
                For Each entry As DictionaryEntry In attributes
                    m_Attributes(CStr(entry.Key).ToUpperInvariant()) = entry.Value
                Next
            End If
        End Sub

        Public Function GetTag() As String
            Return m_Tag
        End Function

        Public Function GetPrefix() As String
            Return m_Prefix
        End Function

        Public Function GetPrefixedName() As String
            Return m_Prefix & ":" & m_Tag
        End Function

        Public Function GetAttributes() As IDictionary
            Return m_Attributes
        End Function

        ''' <summary>
        ''' This returns the live list, not a copy; IsdElementFactory builds the tree by adding
        ''' elements to it.
        ''' </summary>
        Public Function GetImmediateChildren() As ArrayList
            Return m_Children
        End Function
    End Class

    ''' <summary>The parsed document: its top-level elements in order.</summary>
    Public Class IsdRootElement
        Inherits IsdElement

        Private ReadOnly m_TopLevel As IList

        Public Sub New(ByVal topLevelElements As IList)
            ' Nothing becomes an empty list, so the tree walkers can always enumerate the top
            ' level.
            m_TopLevel = If(topLevelElements, New ArrayList)
        End Sub

        Public Function GetTopLevelElements() As IList
            Return m_TopLevel
        End Function

        ''' <summary>
        ''' Checks every IML tag of the tree: a tag must have a name, and each attribute a name that
        ''' starts with a letter. Throws ImlParseException listing every fault.
        ''' </summary>
        Public Sub ValidateMarkupElements()
            Dim problems As New ArrayList
            ' The whole tree is checked before anything is thrown, so a single exception reports
            ' every fault.
            ValidateList(m_TopLevel, problems)
            If problems.Count > 0 Then Throw New ImlParseException(problems)
        End Sub

        Private Shared Sub ValidateList(ByVal elements As IList, ByVal problems As IList)
            For Each element As IsdElement In elements
                Dim markup As IsdMarkupElement = TryCast(element, IsdMarkupElement)
                If markup Is Nothing Then Continue For
                If markup.GetTag() = "" Then
                    problems.Add(String.Format("IML tag without a name at Line {0}, Column {1}.", markup.Line, markup.Column))
                End If
                For Each key As String In markup.GetAttributes().Keys
                    ' A key such as "1X" or "_X" fails because its first character is not a
                    ' letter. The empty key is tested first so that key(0) is never read on an
                    ' empty string.
                    If key = "" OrElse Not Char.IsLetter(key(0)) Then
                        problems.Add(String.Format("Invalid attribute name '{0}' in {1} at Line {2}, Column {3}.", key, markup.GetPrefixedName(), markup.Line, markup.Column))
                    End If
                Next
                ' The method recurses into the children, so nested tags are checked in document
                ' order after their parent.
                ValidateList(markup.GetImmediateChildren(), problems)
            Next
        End Sub
    End Class

    ''' <summary>Builds the element tree from a checked token list.</summary>
    Public Class IsdElementFactory

        Public Function ConstructDom(ByVal tokens As IList) As IList
            Dim top As New ArrayList
            ' Holds the start tags whose end tag has not come yet; the innermost is on top.
            Dim open As New Stack
            For Each token As ImlToken In tokens
                Dim target As IList = top
                ' A new element goes under the innermost open tag, or to the top level when no tag
                ' is open.
                If open.Count > 0 Then target = CType(open.Peek(), IsdMarkupElement).GetImmediateChildren()
                Select Case token.Kind
                    Case ImlTokenKind.Passthrough
                        Dim text As New IsdTextElement(token.Text)
                        text.Line = token.Line
                        text.Column = token.Column
                        target.Add(text)
                    Case ImlTokenKind.StartTag, ImlTokenKind.EmptyTag
                        ' "GEN:RECORD" splits into "GEN" and "RECORD". A name with no colon yields
                        ' one part, which is used as both prefix and tag.
                        Dim parts() As String = token.Name.Split(":"c)
                        Dim markup As New IsdMarkupElement(parts(0), parts(parts.Length - 1), token.Attributes)
                        markup.Line = token.Line
                        markup.Column = token.Column
                        markup.IsEmptyTag = token.Kind = ImlTokenKind.EmptyTag
                        target.Add(markup)
                        ' Only start tags are pushed; an empty tag has no content and no end tag
                        ' to wait for.
                        If token.Kind = ImlTokenKind.StartTag Then open.Push(markup)
                    Case ImlTokenKind.EndTag
                        ' The innermost open tag is popped without comparing names; ParseText
                        ' relies on CheckWellFormedness for matching. An end tag that arrives with
                        ' nothing open is ignored.
                        If open.Count > 0 Then open.Pop()
                End Select
            Next
            Return top
        End Function

    End Class

    ''' <summary>
    ''' Turns the element tree into XML and back into IML text. Each IML tag becomes an element in
    ''' NameSpaceUri with prefix GEN (e.g. GEN:RECORD) and attributes GEN:NAME …; text between tags
    ''' becomes text nodes; the whole document is the element GEN:ISDROOTELEMENT.
    ''' </summary>
    Public Class IsdXmlSerializer

        Public Shared ReadOnly NameSpaceUri As String = "urn:galvavik-designer:iml"
        Friend Const Prefix As String = "GEN"
        Friend Const RootTag As String = "ISDROOTELEMENT"

        Public Function Visit(ByVal root As IsdRootElement) As XmlElement
            Dim doc As New XmlDocument
            ' Whitespace-only text between tags is kept as nodes, so GetImlDocument writes it back
            ' unchanged.
            doc.PreserveWhitespace = True
            Dim rootNode As XmlElement = doc.CreateElement(Prefix, RootTag, NameSpaceUri)
            doc.AppendChild(rootNode)
            AppendChildren(doc, rootNode, root.GetTopLevelElements())
            Return rootNode
        End Function

        Private Sub AppendChildren(ByVal doc As XmlDocument, ByVal parent As XmlElement, ByVal elements As IList)
            For Each element As IsdElement In elements
                If TypeOf element Is IsdTextElement Then
                    parent.AppendChild(doc.CreateTextNode(CType(element, IsdTextElement).GetText()))
                ElseIf TypeOf element Is IsdMarkupElement Then
                    Dim markup As IsdMarkupElement = CType(element, IsdMarkupElement)
                    ' Every element uses the one namespace whatever its prefix, so tags of
                    ' different prefixes share a namespace.
                    Dim node As XmlElement = doc.CreateElement(markup.GetPrefix(), markup.GetTag(), NameSpaceUri)
                    For Each entry As DictionaryEntry In markup.GetAttributes()
                        node.SetAttribute(CStr(entry.Key), NameSpaceUri, CStr(entry.Value))
                        ' The attribute takes the element's prefix, so it appears as GEN:NAME
                        ' beside GEN:RECORD.
                        node.GetAttributeNode(CStr(entry.Key), NameSpaceUri).Prefix = markup.GetPrefix()
                    Next
                    ' A new element without children counts as empty and would be written
                    ' self-closed. Clearing IsEmpty for a tag that was not written as <GEN:X/>
                    ' makes it keep a start tag and an end tag even when it has no content.
                    If Not markup.IsEmptyTag Then node.IsEmpty = False
                    AppendChildren(doc, node, markup.GetImmediateChildren())
                    parent.AppendChild(node)
                End If
            Next
        End Sub

        ''' <summary>The IML text of a serialized document (or of one element and its content).</summary>
        Public Function GetImlDocument(ByVal element As XmlElement) As String
            Dim text As New System.Text.StringBuilder
            ' The wrapper element itself is not written, only its content; any other element is
            ' written with its own tag.
            If element.LocalName = RootTag AndAlso element.NamespaceURI = NameSpaceUri Then
                WriteChildren(element, text)
            Else
                WriteNode(element, text)
            End If
            Return text.ToString()
        End Function

        Private Sub WriteChildren(ByVal element As XmlNode, ByVal text As System.Text.StringBuilder)
            For Each child As XmlNode In element.ChildNodes
                WriteNode(child, text)
            Next
        End Sub

        Private Sub WriteNode(ByVal node As XmlNode, ByVal text As System.Text.StringBuilder)
            Select Case node.NodeType
                Case XmlNodeType.Text, XmlNodeType.Whitespace, XmlNodeType.SignificantWhitespace, XmlNodeType.CDATA
                    ' Text, whitespace and CDATA values are appended as they are, without XML
                    ' escaping, which keeps the HTML and code between tags as they were written.
                    text.Append(node.Value)
                Case XmlNodeType.Element
                    Dim e As XmlElement = CType(node, XmlElement)
                    ' The name always takes the constant prefix GEN and is upper-cased, whatever
                    ' prefix the element had: an element read as xyz:record is written as
                    ' <GEN:RECORD>.
                    Dim name As String = Prefix & ":" & e.LocalName.ToUpperInvariant()
                    text.Append("<").Append(name)
                    For Each attr As XmlAttribute In e.Attributes
                        ' Namespace declarations belong only to the XML form and are not written
                        ' to IML.
                        If attr.Prefix = "xmlns" OrElse attr.Name = "xmlns" Then Continue For
                        ' A value that contains a double quote is put in single quotes, as
                        ' NAME='a"b'; any other value is put in double quotes.
                        Dim quote As String = If(attr.Value.Contains(""""), "'", """")
                        text.Append(" ").Append(attr.LocalName.ToUpperInvariant()).Append("=").Append(quote).Append(attr.Value).Append(quote)
                    Next
                    ' Only elements that have no children and were left empty by AppendChildren
                    ' are written as <GEN:X/>.
                    If e.IsEmpty Then
                        text.Append("/>")
                    Else
                        text.Append(">")
                        WriteChildren(e, text)
                        text.Append("</").Append(name).Append(">")
                    End If
            End Select
        End Sub

    End Class

    ''' <summary>Reads IML text with its own scanner (the reference parser; FastImlParser is the quick one).</summary>
    Public Class Parser

        Public Function ParseFile(ByVal filePath As String) As IsdRootElement
            Return ParseText(File.ReadAllText(ImlParserUtil.LocalPath(filePath)))
        End Function

        Friend Shared Function ParseText(ByVal iml As String, Optional ByVal checkWellFormedness As Boolean = True) As IsdRootElement
            ' The steps run in this order: scan, filter, check nesting, check required attributes,
            ' build the tree, run the policy's semantic checks, then check tag and attribute
            ' names. Each failing step throws with all of its problems, so a later step can rely
            ' on what the earlier steps checked.
            Dim tokens As TokenManager = TokenManager.Scan(iml)
            ' Filtering comes first, so the checks below never see skipped tags: those tags are
            ' not matched for nesting and are not checked for attributes.
            tokens.ApplyFilters()
            Dim problems As IList
            ' With the check off, unbalanced tags reach ConstructDom. It ignores stray end tags,
            ' and a tag that is never closed takes in the rest of the document.
            If checkWellFormedness Then
                problems = tokens.CheckWellFormedness()
                If problems.Count > 0 Then Throw New ImlParseException(problems)
            End If
            problems = tokens.CheckAttributes()
            If problems.Count > 0 Then
                ' The marker is added after the problems, so it forms the last line of the
                ' message.
                problems.Add("Attribute check FAILURE!")
                Throw New ImlParseException(problems)
            End If
            Dim root As New IsdRootElement(New IsdElementFactory().ConstructDom(tokens.GetTokenList()))
            problems = PolicyManager.RunSemanticValidations(root)
            If problems.Count > 0 Then
                problems.Add("Semantic validation FAILURE!")
                Throw New ImlParseException(problems)
            End If
            root.ValidateMarkupElements()
            Return root
        End Function

    End Class

    ''' <summary>Parses an IML template given as text.</summary>
    Public Class TemplateParser
        Public Function Parse(ByVal template As String) As IsdRootElement
            ' This uses ParseText's defaults, so the nesting check runs.
            Return Parser.ParseText(template)
        End Function
    End Class

End Namespace
