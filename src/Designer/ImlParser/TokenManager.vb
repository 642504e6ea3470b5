Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.Schema

Namespace Designer.ImlParser

    Friend Enum ImlTokenKind
        Passthrough
        StartTag
        EmptyTag
        EndTag
    End Enum

    ''' <summary>One piece of IML text: plain text or an IML tag (Name is prefixed, e.g. GEN:RECORD).</summary>
    Friend Class ImlToken
        ''' <summary>
        ''' Passthrough tokens carry text only; tag tokens carry the upper-cased prefixed name and,
        ''' for start and empty tags, their attributes.
        ''' </summary>
        Friend Kind As ImlTokenKind
        Friend Name As String
        Friend Attributes As IDictionary
        Friend Line As Integer
        Friend Column As Integer
        ''' <summary>
        ''' The text this token was read from: the plain text, or the whole tag as written.
        ''' </summary>
        Friend Text As String
    End Class

    ''' <summary>
    ''' Collects the tokens of an IML text in order, filters them and checks them against the
    ''' parser policy before the element tree is built.
    ''' </summary>
    Public Class TokenManager

        ''' <summary>
        ''' Tokens are kept in document order. ApplyFilters replaces this list, and the checks read
        ''' whichever list is current.
        ''' </summary>
        Private m_Tokens As New ArrayList

        Public Sub PassthroughText(ByVal line As Integer, ByVal column As Integer, ByVal text As String)
            Add(ImlTokenKind.Passthrough, Nothing, Nothing, line, column, text)
        End Sub

        Public Sub EmptyTag(ByVal name As String, ByVal attributes As IDictionary, ByVal line As Integer, ByVal column As Integer, ByVal text As String)
            Add(ImlTokenKind.EmptyTag, name, attributes, line, column, text)
        End Sub

        Public Sub StartFullTag(ByVal name As String, ByVal attributes As IDictionary, ByVal line As Integer, ByVal column As Integer, ByVal text As String)
            Add(ImlTokenKind.StartTag, name, attributes, line, column, text)
        End Sub

        Public Sub EndFullTag(ByVal name As String, ByVal line As Integer, ByVal column As Integer, ByVal text As String)
            Add(ImlTokenKind.EndTag, name, Nothing, line, column, text)
        End Sub

        Private Sub Add(ByVal kind As ImlTokenKind, ByVal name As String, ByVal attributes As IDictionary, ByVal line As Integer, ByVal column As Integer, ByVal text As String)
            Dim t As New ImlToken
            t.Kind = kind
            ' Names are upper-cased, so policy lookups and the matching of start and end tags
            ' ignore case: "gen:Record" and "GEN:RECORD" are one tag. Text tokens pass Nothing and
            ' keep no name.
            If name IsNot Nothing Then t.Name = name.ToUpperInvariant()
            t.Attributes = attributes
            t.Line = line
            t.Column = column
            t.Text = text
            m_Tokens.Add(t)
        End Sub

        Public Function GetTokenList() As IList
            Return m_Tokens
        End Function

        ''' <summary>
        ''' Drops the tags the policy marks as skipped (their content stays as text) and joins
        ''' neighbouring pieces of text.
        ''' </summary>
        Public Sub ApplyFilters()
            Dim result As New ArrayList
            For Each t As ImlToken In m_Tokens
                ' Tokens of tags the policy skips are dropped. The text inside such a tag is not
                ' dropped, because it is held by separate passthrough tokens.
                If t.Kind <> ImlTokenKind.Passthrough AndAlso PolicyManager.IsSkippedTag(t.Name) Then Continue For
                ' When a skipped tag is removed, the text on either side becomes adjacent and is
                ' merged into the earlier token. For example, "a<GEN:B>b</GEN:B>c" with GEN:B
                ' skipped becomes one text token "abc". The earlier token's Text is changed in
                ' place.
                If t.Kind = ImlTokenKind.Passthrough AndAlso result.Count > 0 AndAlso CType(result(result.Count - 1), ImlToken).Kind = ImlTokenKind.Passthrough Then
                    CType(result(result.Count - 1), ImlToken).Text &= t.Text
                    Continue For
                End If
                result.Add(t)
            Next
            m_Tokens = result
        End Sub

        ''' <summary>Every end tag must close the tag opened last; every opened tag must be closed.</summary>
        Public Function CheckWellFormedness() As IList
            Dim problems As New ArrayList
            Dim open As New Stack
            For Each t As ImlToken In m_Tokens
                If t.Kind = ImlTokenKind.StartTag Then
                    ' The stack matches each end tag against the tag opened most recently.
                    open.Push(t)
                ElseIf t.Kind = ImlTokenKind.EndTag Then
                    If open.Count = 0 Then
                        problems.Add(String.Format("End tag </{0}> at Line {1}, Column {2} has no start tag.", t.Name, t.Line, t.Column))
                    Else
                        ' A mismatched pair is still popped, so later tags are matched against the
                        ' level outside it. For <GEN:A><GEN:B></GEN:A>, the mismatch of GEN:A
                        ' against GEN:B is reported, and then GEN:A is reported as not closed.
                        Dim start As ImlToken = CType(open.Pop(), ImlToken)
                        If start.Name <> t.Name Then
                            problems.Add(String.Format("End tag </{0}> at Line {1}, Column {2} does not match <{3}> at Line {4}, Column {5}.", t.Name, t.Line, t.Column, start.Name, start.Line, start.Column))
                        End If
                    End If
                End If
            Next
            ' Enumerating a Stack starts from its top, so unclosed tags are listed from the
            ' innermost outward.
            For Each t As ImlToken In open
                problems.Add(String.Format("Tag <{0}> at Line {1}, Column {2} is not closed.", t.Name, t.Line, t.Column))
            Next
            Return problems
        End Function

        ''' <summary>Each tag must carry the attributes the policy requires of it.</summary>
        Public Function CheckAttributes() As IList
            Dim problems As New ArrayList
            For Each t As ImlToken In m_Tokens
                ' Only start tags and empty tags carry attributes; end tags and text are not
                ' checked.
                If t.Kind <> ImlTokenKind.StartTag AndAlso t.Kind <> ImlTokenKind.EmptyTag Then Continue For
                For Each required As String In PolicyManager.GetRequiredAttributes(t.Name)
                    Dim found As Boolean = False
                    If t.Attributes IsNot Nothing Then
                        For Each key As String In t.Attributes.Keys
                            ' Names are compared without regard to case: a policy that requires
                            ' NAME accepts name="x".
                            If String.Equals(key, required, StringComparison.OrdinalIgnoreCase) Then found = True
                        Next
                    End If
                    If Not found Then
                        problems.Add(String.Format("Tag <{0}> at Line {1}, Column {2} needs the attribute {3}.", t.Name, t.Line, t.Column, required))
                    End If
                Next
            Next
            Return problems
        End Function

        ''' <summary>
        ''' \G anchors the match at the index given to Match, so only a tag that begins exactly at
        ''' the "&lt;" found by Scan can match. The groups capture an optional end slash, a
        ''' letter-only prefix, the colon, the tag name, any attributes, and an optional closing
        ''' slash for empty tags. Attribute values may be double-quoted, single-quoted, or bare.
        ''' </summary>
        Private Shared ReadOnly TagPattern As New Regex( _
            "\G<(?<end>/)?(?<prefix>[A-Za-z]+):(?<name>[A-Za-z0-9_]+)(?<attrs>(?:\s+[A-Za-z][\w:.\-]*\s*=\s*(?:""[^""]*""|'[^']*'|[^\s/>""']+))*)\s*(?<empty>/)?>", _
            RegexOptions.Compiled)
        ''' <summary>
        ''' This re-reads the captured attribute text. Exactly one of the three value alternatives
        ''' matches, and each fills the shared group "value".
        ''' </summary>
        Private Shared ReadOnly AttributePattern As New Regex( _
            "(?<name>[A-Za-z][\w:.\-]*)\s*=\s*(?:""(?<value>[^""]*)""|'(?<value>[^']*)'|(?<value>[^\s/>""']+))", RegexOptions.Compiled)

        ''' <summary>
        ''' Splits IML text into tokens. Tags of configured prefixes are tokens, all else is text;
        ''' the content of a comment tag (C or COMMENT) is dropped.
        ''' </summary>
        Friend Shared Function Scan(ByVal iml As String) As TokenManager
            Dim tm As New TokenManager
            Dim position As Integer = 0
            Dim textStart As Integer = 0
            While position < iml.Length
                Dim lt As Integer = iml.IndexOf("<"c, position)
                If lt < 0 Then Exit While
                ' A "<" that does not begin a matching tag, or whose prefix the policy does not
                ' know (such as an HTML tag), is treated as ordinary text.
                Dim m As Match = TagPattern.Match(iml, lt)
                If Not m.Success OrElse Not PolicyManager.GetPrefixes().Contains(m.Groups("prefix").Value.ToUpperInvariant()) Then
                    ' A failed match is an error only when the text after "<" starts with a
                    ' configured prefix and a colon, as in "<GEN:RECORD NAME=" with no closing
                    ' ">".
                    If Not m.Success AndAlso LooksLikeImlTag(iml, lt) Then
                        Throw New ImlParseException(String.Format("Unclosed or malformed IML tag at Line {0}, Column {1}.", LineOf(iml, lt), ColumnOf(iml, lt)))
                    End If
                    ' textStart stays where it was, so the "<" and what follows it remain part of
                    ' the pending text.
                    position = lt + 1
                    Continue While
                End If
                ' The text gathered since the previous tag is stored before the tag itself, which
                ' keeps the tokens in document order.
                If lt > textStart Then tm.PassthroughText(LineOf(iml, textStart), ColumnOf(iml, textStart), iml.Substring(textStart, lt - textStart))
                Dim name As String = m.Groups("prefix").Value & ":" & m.Groups("name").Value
                Dim line As Integer = LineOf(iml, lt), column As Integer = ColumnOf(iml, lt)
                Dim tagName As String = m.Groups("name").Value.ToUpperInvariant()
                ' The scan continues after the whole tag as written.
                position = lt + m.Length
                If m.Groups("end").Success Then
                    tm.EndFullTag(name, line, column, m.Value)
                ElseIf tagName = "C" OrElse tagName = "COMMENT" Then
                    ' A comment's content runs to the first matching close tag with the same
                    ' prefix, in any case. No token is made for the comment tags or their content,
                    ' so the comment disappears from the output.
                    Dim close As Match = New Regex("</" & m.Groups("prefix").Value & ":(C|COMMENT)\s*>", RegexOptions.IgnoreCase).Match(iml, position)
                    If Not close.Success Then
                        Throw New ImlParseException(String.Format("Unclosed IML Comment block at Line {0}, Column {1}.", line, column))
                    End If
                    ' Scanning resumes after the close tag. textStart is then set from position,
                    ' so the comment is not added to the text either.
                    position = close.Index + close.Length
                Else
                    ' A repeated attribute name makes the tag invalid instead of one value
                    ' silently replacing the other.
                    Dim attributes As New SortedList
                    For Each a As Match In AttributePattern.Matches(m.Groups("attrs").Value)
                        If attributes.Contains(a.Groups("name").Value) Then
                            Throw New ImlParseException(String.Format("Attribute {0} is given twice at Line {1}, Column {2}.", a.Groups("name").Value, line, column))
                        End If
                        attributes.Add(a.Groups("name").Value, a.Groups("value").Value)
                    Next
                    If m.Groups("empty").Success Then
                        tm.EmptyTag(name, attributes, line, column, m.Value)
                    Else
                        tm.StartFullTag(name, attributes, line, column, m.Value)
                    End If
                End If
                ' The next piece of text starts right after the tag or comment just handled.
                textStart = position
            End While
            ' Text after the last tag is stored too; an input with no tags becomes a single text
            ' token.
            If textStart < iml.Length Then tm.PassthroughText(LineOf(iml, textStart), ColumnOf(iml, textStart), iml.Substring(textStart))
            Return tm
        End Function

        Private Shared Function LooksLikeImlTag(ByVal iml As String, ByVal index As Integer) As Boolean
            For Each prefix As String In PolicyManager.GetPrefixes()
                ' The prefix is compared with its colon, ignoring case, for both the start form
                ' "<GEN:" and the end form "</GEN:". Compare uses at most the given length, so a
                ' text that ends early yields a non-zero result rather than an exception.
                If String.Compare(iml, index + 1, prefix & ":", 0, prefix.Length + 1, StringComparison.OrdinalIgnoreCase) = 0 Then Return True
                If String.Compare(iml, index + 1, "/" & prefix & ":", 0, prefix.Length + 2, StringComparison.OrdinalIgnoreCase) = 0 Then Return True
            Next
            Return False
        End Function

        Private Shared Function LineOf(ByVal text As String, ByVal index As Integer) As Integer
            Dim line As Integer = 1
            For i As Integer = 0 To index - 1
                If text(i) = ControlChars.Lf Then line += 1
            Next
            Return line
        End Function

        Private Shared Function ColumnOf(ByVal text As String, ByVal index As Integer) As Integer
            ' Index 0 is handled first because the backward search below would start at -1.
            If index = 0 Then Return 1
            ' The column is the distance from the last LF before the index. For index 4 in "ab" LF
            ' "cd", the LF is at 2, so the column is 2. With no LF, LastIndexOf returns -1 and the
            ' column is index + 1.
            Return index - text.LastIndexOf(ControlChars.Lf, index - 1)
        End Function

    End Class

    ''' <summary>
    ''' The parser policy (Designer\XML\Parser.policy, checked against ParserConfigurationXML.xsd):
    ''' the IML tag prefixes, tags whose markers are dropped, the attributes each tag requires, and
    ''' whether component names must be unique in a document. Until a policy is read, the prefix
    ''' GEN is known and nothing else is required.
    ''' </summary>
    Public Class PolicyManager

        Friend Const PolicyNamespace As String = "urn:galvavik-designer:parser-policy"

        Private Shared s_SchemaPath As String
        Private Shared s_PolicyPath As String
        ''' <summary>
        ''' Upper-cased prefixes from the last policy read. This list is also the lock object, so it
        ''' is never replaced, only refilled.
        ''' </summary>
        Private Shared s_Prefixes As New ArrayList
        Private Shared s_SkippedTags As New ArrayList
        ''' <summary>
        ''' Maps each upper-cased prefixed tag name to the list of attribute names it requires.
        ''' </summary>
        Private Shared s_Required As New Hashtable
        Private Shared s_UniqueNames As Boolean

        Public Shared Sub Init(ByVal schemaPath As String, ByVal policyPath As String)
            ' Init only stores the paths; ValidatePolicy and ReadPolicy use them later.
            s_SchemaPath = ImlParserUtil.LocalPath(schemaPath)
            s_PolicyPath = ImlParserUtil.LocalPath(policyPath)
        End Sub

        ''' <summary>True once a policy naming this prefix has been read.</summary>
        Public Shared Function IsConfiguedPrefix(ByVal prefix As String) As Boolean
            SyncLock s_Prefixes
                ' Before any policy has been read, this returns False even for GEN, although
                ' GetPrefixes already reports GEN.
                Return s_Prefixes.Contains(prefix.ToUpperInvariant())
            End SyncLock
        End Function

        Friend Shared Function GetPrefixes() As IList
            ' Until a policy is read, GEN alone is recognised. This is the same prefix
            ' IsdXmlSerializer writes.
            If s_Prefixes.Count = 0 Then Return New String() {"GEN"}
            Return s_Prefixes
        End Function

        Friend Shared Function IsSkippedTag(ByVal prefixedName As String) As Boolean
            Return s_SkippedTags.Contains(prefixedName.ToUpperInvariant())
        End Function

        Friend Shared Function GetRequiredAttributes(ByVal prefixedName As String) As IList
            Dim list As IList = CType(s_Required(prefixedName.ToUpperInvariant()), IList)
            ' A tag without requirements gets an empty array, so callers can loop over the result
            ' without testing for Nothing.
            If list Is Nothing Then Return New String() {}
            Return list
        End Function

        ''' <summary>Checks the policy file against its schema; returns the faults found.</summary>
        Public Shared Function ValidatePolicy() As IList
            Dim problems As New ArrayList
            ' A missing file is reported at once; the other check is not attempted.
            If Not File.Exists(s_SchemaPath) Then
                problems.Add("The parser policy schema " & s_SchemaPath & " does not exist.")
                Return problems
            End If
            If Not File.Exists(s_PolicyPath) Then
                problems.Add("The parser policy file " & s_PolicyPath & " does not exist.")
                Return problems
            End If
            Dim settings As New XmlReaderSettings
            settings.ValidationType = ValidationType.Schema
            ' The schema is registered under the policy namespace, so a policy file must use that
            ' namespace for its elements to be validated.
            settings.Schemas.Add(PolicyNamespace, s_SchemaPath)
            ' With a handler attached, validation errors are collected instead of thrown, so every
            ' fault in the file is reported.
            AddHandler settings.ValidationEventHandler, Sub(sender As Object, e As ValidationEventArgs) problems.Add(String.Format("Line {0}: {1}", e.Exception.LineNumber, e.Message))
            Try
                Using reader As XmlReader = XmlReader.Create(s_PolicyPath, settings)
                    ' The loop reads the whole document only to drive validation; nothing is kept.
                    While reader.Read()
                    End While
                End Using
            Catch ex As XmlException
                ' Malformed XML stops reading at the first error, which is added after any
                ' validation faults found before it.
                problems.Add(ex.Message)
            End Try
            Return problems
        End Function

        ''' <summary>Reads the policy into effect; returns the faults found (then nothing changes).</summary>
        Public Shared Function ReadPolicy() As IList
            Dim problems As New ArrayList
            Dim doc As New XmlDocument
            Try
                doc.Load(s_PolicyPath)
            Catch ex As Exception
                problems.Add(ex.Message)
                Return problems
            End Try
            ' The policy is first read into local lists, so a policy with faults leaves the one in
            ' effect unchanged.
            Dim prefixes As New ArrayList, skipped As New ArrayList, required As New Hashtable
            ' Only child elements of the document element are read; text and comments between them
            ' are ignored.
            For Each node As XmlNode In doc.DocumentElement.ChildNodes
                Dim e As XmlElement = TryCast(node, XmlElement)
                If e Is Nothing Then Continue For
                Select Case e.LocalName
                    Case "Prefix"
                        prefixes.Add(e.GetAttribute("Name").ToUpperInvariant())
                    Case "Tag"
                        Dim name As String = e.GetAttribute("Name").ToUpperInvariant()
                        ' Tag entries must carry the prefix, such as GEN:RECORD, because tokens
                        ' are looked up by their prefixed name.
                        If name.IndexOf(":"c) < 0 Then
                            problems.Add("Tag " & name & " must be written with its prefix.")
                            Continue For
                        End If
                        ' Only the exact text "true" marks a tag as skipped.
                        If e.GetAttribute("Skip") = "true" Then skipped.Add(name)
                        Dim req As String = e.GetAttribute("Required")
                        ' The required names are split on spaces and commas with empty entries
                        ' removed: "Name, Type" becomes NAME and TYPE.
                        If req <> "" Then required(name) = New ArrayList(req.ToUpperInvariant().Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries))
                End Select
            Next
            If prefixes.Count = 0 Then problems.Add("The parser policy names no tag prefix.")
            ' Any problem stops the read before the shared state is touched.
            If problems.Count > 0 Then Return problems
            ' The new settings are swapped in under the lock used by IsConfiguedPrefix. The prefix
            ' list is cleared and refilled rather than replaced, because it is itself the lock
            ' object.
            SyncLock s_Prefixes
                s_SkippedTags = skipped
                s_Required = required
                s_UniqueNames = doc.DocumentElement.GetAttribute("UniqueNames") = "true"
                s_Prefixes.Clear()
                s_Prefixes.AddRange(prefixes)
            End SyncLock
            Return problems
        End Function

        ''' <summary>With UniqueNames set, no two tags of a document may have the same NAME.</summary>
        Public Shared Function RunSemanticValidations(ByVal root As IsdRootElement) As IList
            Dim problems As New ArrayList
            If s_UniqueNames Then CheckNames(root.GetTopLevelElements(), New Hashtable(StringComparer.OrdinalIgnoreCase), problems)
            Return problems
        End Function

        Private Shared Sub CheckNames(ByVal elements As IList, ByVal seen As Hashtable, ByVal problems As IList)
            For Each element As IsdElement In elements
                Dim markup As IsdMarkupElement = TryCast(element, IsdMarkupElement)
                If markup Is Nothing Then Continue For
                ' The attribute dictionary ignores case, so this finds NAME however it was
                ' written. Tags without a name are not checked, though their children still are.
                Dim name As String = CStr(markup.GetAttributes()("NAME"))
                If Not String.IsNullOrEmpty(name) Then
                    If seen.Contains(name) Then
                        problems.Add(String.Format("The name {0} at Line {1}, Column {2} is already used at Line {3}.", name, markup.Line, markup.Column, seen(name)))
                    Else
                        ' Only the first use is recorded, so every later duplicate cites the line
                        ' of that first use.
                        seen(name) = markup.Line
                    End If
                End If
                CheckNames(markup.GetImmediateChildren(), seen, problems)
            Next
        End Sub

    End Class

End Namespace
