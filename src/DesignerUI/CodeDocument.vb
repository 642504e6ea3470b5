Imports System.IO
Imports System.Text.RegularExpressions

Namespace DesignerUI

    ''' <summary>
    ''' A code file (or code text) of a generated application seen as blocks: namespaces, classes
    ''' and procedures, each found by a begin and an end pattern that the language subclass defines.
    ''' It tells whether a class has a member, finds elements and record controls, and inserts code
    ''' into a class or one of its procedures, writing a file-backed document back to its file.
    ''' </summary>
    Friend MustInherit Class CodeDocument

        Private ReadOnly _source As String
        Private ReadOnly _isFilePath As Boolean
        Private ReadOnly _isReadOnly As Boolean
        Private _contents As String = ""
        Private ReadOnly _elements As New List(Of CodeElement)

        ''' <summary>
        ''' source is a file path when isFilePath is set, otherwise the code text itself. A
        ''' read-only document never writes inserted code back to its file.
        ''' </summary>
        Protected Sub New(ByVal source As String, ByVal isFilePath As Boolean, ByVal isReadOnly As Boolean)
            _source = source
            _isFilePath = isFilePath
            _isReadOnly = isReadOnly
            If Not isFilePath Then _contents = If(source, "")
            Refresh()
        End Sub

        Friend ReadOnly Property FilePath() As String
            Get
                Return If(_isFilePath, _source, "")
            End Get
        End Property

        Friend ReadOnly Property Contents() As String
            Get
                Return _contents
            End Get
        End Property

#Region "Language specifics"

        ''' <summary>The indentation put before each line of inserted code.</summary>
        Protected MustOverride ReadOnly Property CommentPrefix() As String
        ''' <summary>The text that starts a comment line; blocks starting on such a line are ignored.</summary>
        Protected MustOverride ReadOnly Property LineCommentPrefix() As String
        ''' <summary>True when blocks are closed by counting braces rather than by end keywords.</summary>
        Protected MustOverride ReadOnly Property SupportsIteration() As Boolean
        Protected MustOverride Function GetLanguageId() As String
        Protected MustOverride Sub DefineBlockTokens(ByVal contents As String, ByRef blockTokens As BlockTokenSet)
        Protected MustOverride Sub StripProcedureSignatures(ByRef contents As String)

#End Region

        ''' <summary>
        ''' Reads the file again (a file-backed document) and finds its blocks anew.
        ''' </summary>
        Friend Sub Refresh()
            If _isFilePath Then
                _contents = If(File.Exists(_source), File.ReadAllText(_source), "")
            End If
            Parse()
        End Sub

        ''' <summary>
        ''' True when the class className has a procedure named memberName.
        ''' </summary>
        Default Friend ReadOnly Property Item(ByVal className As String, ByVal memberName As String) As Boolean
            Get
                Return FindProcedure(FindClass(className), memberName) IsNot Nothing
            End Get
        End Property

        Friend Function FindElement(ByVal name As String) As CodeElement
            For Each element As CodeElement In _elements
                If String.Equals(element.Name, name, StringComparison.OrdinalIgnoreCase) Then Return element
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The record control of a record (the class named recordName &amp; "RecordControl"), or
        ''' Nothing when the document has none.
        ''' </summary>
        Friend Function FindRecordControl(ByVal recordName As String) As RecordControlInfo
            Dim element As CodeElement = FindClass(recordName & "RecordControl")
            If element Is Nothing Then Return Nothing
            Return New RecordControlInfo(element)
        End Function

        ''' <summary>
        ''' Puts code at the start of the body of procedure methodName of class className (of
        ''' className &amp; "_Base" for a base class); a procedure named like its class is the
        ''' constructor. False when the class or the procedure is not there.
        ''' </summary>
        Friend Function InsertCode(ByVal className As String, ByVal methodName As String, ByVal code As String, ByVal isBaseClass As Boolean) As Boolean
            Dim classElement As CodeElement = FindClass(ClassNameFor(className, isBaseClass))
            Dim procedure As CodeElement = FindProcedure(classElement, methodName)
            If procedure Is Nothing AndAlso String.Equals(methodName, className, StringComparison.OrdinalIgnoreCase) Then
                procedure = FindProcedure(classElement, "New")
            End If
            If procedure Is Nothing Then Return False
            Return InsertAt(procedure.InnerStart, code)
        End Function

        ''' <summary>
        ''' Puts code at the end of the body of class className (className &amp; "_Base" for a base
        ''' class). False when the class is not there.
        ''' </summary>
        Friend Function InsertCode(ByVal className As String, ByVal code As String, ByVal isBaseClass As Boolean) As Boolean
            Dim classElement As CodeElement = FindClass(ClassNameFor(className, isBaseClass))
            If classElement Is Nothing Then Return False
            Return InsertAt(classElement.InnerEnd, code)
        End Function

        ''' <summary>
        ''' Removes from contents every procedure signature that starts with the pattern, through
        ''' the end of its (possibly continued) line, e.g. through its Handles clause, and every
        ''' closing "End kind" line, so that only the procedure bodies remain.
        ''' </summary>
        Protected Sub RemoveLinesFromBeginningThroughHandles(ByRef contents As String, ByVal pattern As String, ByVal kind As String)
            Dim options As RegexOptions = LanguageOptions()
            contents = Regex.Replace(contents, pattern & "[^\r\n]*(?:_[ \t]*\r?\n[^\r\n]*)*\r?\n?", "", options)
            If Not String.IsNullOrEmpty(kind) Then
                contents = Regex.Replace(contents, "[ \t]*End\s+" & Regex.Escape(kind) & "\b[^\r\n]*\r?\n?", "", options)
            End If
        End Sub

        Private Function LanguageOptions() As RegexOptions
            Return If(String.Equals(GetLanguageId(), "vb", StringComparison.OrdinalIgnoreCase), RegexOptions.IgnoreCase, RegexOptions.None)
        End Function

        Private Shared Function ClassNameFor(ByVal className As String, ByVal isBaseClass As Boolean) As String
            Return If(isBaseClass, className & "_Base", className)
        End Function

        Private Function FindClass(ByVal className As String) As CodeElement
            For Each element As CodeElement In _elements
                If element.Kind = "CLASS" AndAlso String.Equals(element.Name, className, StringComparison.OrdinalIgnoreCase) Then Return element
            Next
            Return Nothing
        End Function

        Private Function FindProcedure(ByVal classElement As CodeElement, ByVal name As String) As CodeElement
            If classElement Is Nothing Then Return Nothing
            For Each element As CodeElement In _elements
                If element.Kind <> "CLASS" AndAlso element.Kind <> "NAMESPACE" AndAlso element.Position > classElement.Position AndAlso element.EndPosition <= classElement.EndPosition AndAlso String.Equals(element.Name, name, StringComparison.OrdinalIgnoreCase) Then Return element
            Next
            Return Nothing
        End Function

        Private Function InsertAt(ByVal position As Integer, ByVal code As String) As Boolean
            Dim lines As String() = If(code, "").Replace(vbCrLf, vbLf).Split(ControlChars.Lf)
            Dim text As New System.Text.StringBuilder
            For Each line As String In lines
                If line.Length > 0 Then text.Append(CommentPrefix).Append(line)
                text.Append(vbCrLf)
            Next
            Dim insertion As String = text.ToString()
            If position > 0 AndAlso _contents(position - 1) <> ControlChars.Lf Then insertion = vbCrLf & insertion
            _contents = _contents.Insert(position, insertion)
            If _isFilePath AndAlso Not _isReadOnly Then File.WriteAllText(_source, _contents)
            Parse()
            Return True
        End Function

        Private Sub Parse()
            _elements.Clear()
            Dim tokens As BlockTokenSet = Nothing
            DefineBlockTokens(_contents, tokens)
            If tokens Is Nothing Then Return
            Dim options As RegexOptions = LanguageOptions()
            ' Pairs that share an end pattern (the Public, Protected and Private Sub pairs all end
            ' at End Sub) are matched together, so a nested block closes before its container.
            Dim endPatterns As New List(Of String)
            For Each pair As BlockTokenSet.TokenPair In tokens.Pairs
                If Not endPatterns.Contains(pair.EndPattern) Then endPatterns.Add(pair.EndPattern)
            Next
            For Each endPattern As String In endPatterns
                Dim begins As New List(Of Match)
                For Each pair As BlockTokenSet.TokenPair In tokens.Pairs
                    If pair.EndPattern <> endPattern Then Continue For
                    For Each m As Match In Regex.Matches(_contents, pair.BeginPattern, options)
                        If Not IsCommentedOut(m.Index) Then begins.Add(m)
                    Next
                Next
                If SupportsIteration Then
                    For Each m As Match In begins
                        Dim closing As Integer = MatchingBrace(m.Index + m.Length)
                        If closing >= 0 Then _elements.Add(New CodeElement(m.Value, m.Index, m.Index + m.Length, closing, closing + 1))
                    Next
                Else
                    Dim events As New List(Of KeyValuePair(Of Integer, Match))
                    For Each m As Match In begins
                        events.Add(New KeyValuePair(Of Integer, Match)(1, m))
                    Next
                    For Each m As Match In Regex.Matches(_contents, endPattern, options)
                        If Not IsCommentedOut(m.Index) Then events.Add(New KeyValuePair(Of Integer, Match)(-1, m))
                    Next
                    events.Sort(Function(a, b) a.Value.Index.CompareTo(b.Value.Index))
                    Dim open As New Stack(Of Match)
                    For Each ev As KeyValuePair(Of Integer, Match) In events
                        If ev.Key = 1 Then
                            open.Push(ev.Value)
                        ElseIf open.Count > 0 Then
                            Dim b As Match = open.Pop()
                            _elements.Add(New CodeElement(b.Value, b.Index, b.Index + b.Length, ev.Value.Index, ev.Value.Index + ev.Value.Length))
                        End If
                    Next
                End If
            Next
            _elements.Sort(Function(a, b) a.Position.CompareTo(b.Position))
        End Sub

        ''' <summary>
        ''' True when the first visible character of a match stands on a comment line.
        ''' </summary>
        Private Function IsCommentedOut(ByVal index As Integer) As Boolean
            While index < _contents.Length AndAlso Char.IsWhiteSpace(_contents(index))
                index += 1
            End While
            Dim lineStart As Integer = If(index = 0, 0, _contents.LastIndexOf(ControlChars.Lf, index - 1) + 1)
            Dim before As String = _contents.Substring(lineStart, index - lineStart).Trim()
            Return before.StartsWith(LineCommentPrefix, StringComparison.Ordinal) OrElse
                (before.Length = 0 AndAlso String.Compare(_contents, index, LineCommentPrefix, 0, LineCommentPrefix.Length, StringComparison.Ordinal) = 0)
        End Function

        ''' <summary>
        ''' The index of the brace that closes the block opened just before start, or -1.
        ''' </summary>
        Private Function MatchingBrace(ByVal start As Integer) As Integer
            Dim depth As Integer = 1
            For i As Integer = start To _contents.Length - 1
                If _contents(i) = "{"c Then
                    depth += 1
                ElseIf _contents(i) = "}"c Then
                    depth -= 1
                    If depth = 0 Then Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' The begin and end patterns of the blocks of a language.
        ''' </summary>
        Friend Class BlockTokenSet

            Friend Class TokenPair
                Friend ReadOnly BeginPattern As String
                Friend ReadOnly EndPattern As String
                Friend Sub New(ByVal beginPattern As String, ByVal endPattern As String)
                    Me.BeginPattern = beginPattern
                    Me.EndPattern = endPattern
                End Sub
            End Class

            Friend ReadOnly Pairs As New List(Of TokenPair)
            Private ReadOnly _owner As CodeDocument

            Friend Sub New(ByVal beginPattern As String, ByVal endPattern As String, ByVal owner As CodeDocument)
                _owner = owner
                Add(beginPattern, endPattern, owner)
            End Sub

            ''' <summary>
            ''' Adds a pair; pairs belong to the document that defines them.
            ''' </summary>
            Friend Sub Add(ByVal beginPattern As String, ByVal endPattern As String, ByVal owner As CodeDocument)
                If owner IsNot _owner Then Throw New ArgumentException("The block tokens belong to another document.", "owner")
                Pairs.Add(New TokenPair(beginPattern, endPattern))
            End Sub

        End Class

        ''' <summary>
        ''' A block of the document: its header text, kind (CLASS, SUB, FUNCTION, NAMESPACE, or for
        ''' other headers their first keyword), name, and where it and its body start and end.
        ''' </summary>
        Friend Class CodeElement

            Friend ReadOnly Header As String
            Friend ReadOnly Kind As String
            Friend ReadOnly Name As String
            Friend ReadOnly Position As Integer
            Friend ReadOnly InnerStart As Integer
            Friend ReadOnly InnerEnd As Integer
            Friend ReadOnly EndPosition As Integer

            Friend Sub New(ByVal header As String, ByVal position As Integer, ByVal innerStart As Integer, ByVal innerEnd As Integer, ByVal endPosition As Integer)
                Me.Header = header
                Me.Position = position
                Me.InnerStart = innerStart
                Me.InnerEnd = innerEnd
                Me.EndPosition = endPosition
                Dim m As Match = Regex.Match(header, "\b(class|sub|function|namespace|struct|interface|module)\s+([\w.]+)", RegexOptions.IgnoreCase)
                If m.Success Then
                    Kind = m.Groups(1).Value.ToUpperInvariant()
                    Name = m.Groups(2).Value
                Else
                    ' A C# method or constructor header: the name is the word before "(".
                    Dim method As Match = Regex.Match(header, "([\w]+)\s*\(")
                    Kind = "METHOD"
                    Name = If(method.Success, method.Groups(1).Value, "")
                End If
            End Sub

        End Class

        ''' <summary>
        ''' The record control class of a record.
        ''' </summary>
        Friend Class RecordControlInfo

            Friend ReadOnly Element As CodeElement

            Friend Sub New(ByVal element As CodeElement)
                Me.Element = element
            End Sub

        End Class

        ''' <summary>
        ''' Where a text was found: StartIndex is its first character, EndIndex the position just
        ''' after it.
        ''' </summary>
        Friend Class TextMatch

            Friend ReadOnly StartIndex As Integer
            Friend ReadOnly EndIndex As Integer

            Friend Sub New(ByVal startIndex As Integer, ByVal endIndex As Integer)
                Me.StartIndex = startIndex
                Me.EndIndex = endIndex
            End Sub

        End Class

        ''' <summary>
        ''' A delimited section: the whole of it (Outer) and the text between its delimiters
        ''' (Inner). EndIndex is where the section ends.
        ''' </summary>
        Friend Class TextSection

            Friend ReadOnly Name As String
            Friend ReadOnly Outer As TextMatch
            Friend ReadOnly Inner As TextMatch

            Friend Sub New(ByVal name As String, ByVal outer As TextMatch, ByVal inner As TextMatch)
                Me.Name = name
                Me.Outer = outer
                Me.Inner = inner
            End Sub

            Friend ReadOnly Property EndIndex() As Integer
                Get
                    Return Outer.EndIndex
                End Get
            End Property

        End Class

    End Class

    ''' <summary>
    ''' A C# code file: blocks are namespaces, classes and methods closed by their matching brace.
    ''' </summary>
    Friend Class CSharpCodeFile
        Inherits CodeDocument

        Friend Sub New(ByVal source As String, ByVal isFilePath As Boolean)
            MyBase.New(source, isFilePath, False)
        End Sub

        Protected Overrides ReadOnly Property CommentPrefix() As String
            Get
                Return vbTab
            End Get
        End Property

        Protected Overrides ReadOnly Property LineCommentPrefix() As String
            Get
                Return "//"
            End Get
        End Property

        Protected Overrides ReadOnly Property SupportsIteration() As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Function GetLanguageId() As String
            Return "cs"
        End Function

        Protected Overrides Sub DefineBlockTokens(ByVal contents As String, ByRef blockTokens As CodeDocument.BlockTokenSet)
            blockTokens = New CodeDocument.BlockTokenSet("\bnamespace\s+[\w.]+\s*\{", "\}", Me)
            blockTokens.Add("\b(public|internal|private|protected)?\s*(abstract\s+|sealed\s+|static\s+)?(partial\s+)?class\s+\w+[^{;]*\{", "\}", Me)
            blockTokens.Add("\b(public|protected|private|internal)\s+(static\s+|virtual\s+|override\s+|abstract\s+)*([\w.<>\[\]]+\s+)?\w+\s*\([^)]*\)\s*(:\s*(base|this)\s*\([^)]*\)\s*)?\{", "\}", Me)
        End Sub

        ''' <summary>
        ''' Leaves only the method bodies: each method header through its opening brace is removed.
        ''' </summary>
        Protected Overrides Sub StripProcedureSignatures(ByRef contents As String)
            RemoveLinesFromBeginningThroughHandles(contents, "[ \t]*(public|protected|private|internal)\s+(static\s+|virtual\s+|override\s+)*([\w.<>\[\]]+\s+)?\w+\s*\([^)]*\)\s*\{", "")
        End Sub

    End Class

End Namespace
