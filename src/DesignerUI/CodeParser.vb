Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace DesignerUI

    ''' <summary>
    ''' A Visual Basic or C# code file, or a piece of code, read into its regions, classes and
    ''' methods, and the insertions the customization wizards make into it. Positions are character
    ''' offsets into Contents. Comments and strings are never taken for code. Methods outside any
    ''' class (a code snippet holding only a Sub) belong to the class named "".
    ''' </summary>
    Public Class CodeParser

        ''' <summary>The inside of a block: from the start of its first inner line to the start of its closing line.</summary>
        Public Class BlockInfo
            ''' <summary>
            ''' Both offsets index into Contents and the end is exclusive, so the inside is
            ''' Contents.Substring(StartPosition, EndPosition - StartPosition), which is how
            ''' GetMethodCode reads it.
            ''' </summary>
            Private ReadOnly _start As Integer
            Private ReadOnly _end As Integer

            Friend Sub New(ByVal startPosition As Integer, ByVal endPosition As Integer)
                _start = startPosition
                _end = endPosition
            End Sub

            Public ReadOnly Property StartPosition() As Integer
                Get
                    Return _start
                End Get
            End Property

            Public ReadOnly Property EndPosition() As Integer
                Get
                    Return _end
                End Get
            End Property
        End Class

        ''' <summary>A named block: its outer span runs from the start of its opening line (#Region, or a
        ''' method's header) to the end of its closing line; innerBlock is what it holds.</summary>
        Public MustInherit Class NamedBlockInfo
            Private ReadOnly _name As String
            Private ReadOnly _inner As BlockInfo
            ''' <summary>
            ''' OuterEnd is the start of the line after the closing line, so removing OuterStart to
            ''' OuterEnd takes the closing line's line break with it, as ReplaceRegion does when it
            ''' deletes a whole region.
            ''' </summary>
            Friend ReadOnly OuterStart, OuterEnd As Integer

            Friend Sub New(ByVal name As String, ByVal inner As BlockInfo, ByVal outerStart As Integer, ByVal outerEnd As Integer)
                _name = name
                _inner = inner
                Me.OuterStart = outerStart
                Me.OuterEnd = outerEnd
            End Sub

            Public ReadOnly Property Name() As String
                Get
                    Return _name
                End Get
            End Property

            Public ReadOnly Property innerBlock() As BlockInfo
                Get
                    Return _inner
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Built by ReadRegions; the name is the #Region line's text without the keyword and
        ''' without its quotes.
        ''' </summary>
        Public Class RegionInfo
            Inherits NamedBlockInfo
            Friend Sub New(ByVal name As String, ByVal inner As BlockInfo, ByVal outerStart As Integer, ByVal outerEnd As Integer)
                MyBase.New(name, inner, outerStart, outerEnd)
            End Sub
        End Class

        ''' <summary>
        ''' Built by the two language parsers; OuterStart is the start of the line holding the
        ''' header, indentation included.
        ''' </summary>
        Public Class MethodInfo
            Inherits NamedBlockInfo
            Friend Sub New(ByVal name As String, ByVal inner As BlockInfo, ByVal outerStart As Integer, ByVal outerEnd As Integer)
                MyBase.New(name, inner, outerStart, outerEnd)
            End Sub
        End Class

        ''' <summary>
        ''' Unlike the named blocks it keeps no outer end; OuterStart, the start of its header line,
        ''' orders the class list and decides which region a class sits in.
        ''' </summary>
        Public Class ClassInfo
            Private ReadOnly _name As String
            Private ReadOnly _inner As BlockInfo
            ''' <summary>
            ''' Left empty by the constructor: the parsers fill it through Methods.AddRange once the
            ''' class's closing line or brace is reached.
            ''' </summary>
            Private ReadOnly _methods As New ArrayList
            ''' <summary>
            ''' The enclosing namespaces joined with dots when the header was read, so Namespace B
            ''' inside Namespace A gives "A.B"; "" outside any namespace.
            ''' </summary>
            Friend ReadOnly NamespaceName As String
            Friend ReadOnly OuterStart As Integer

            Friend Sub New(ByVal name As String, ByVal inner As BlockInfo, ByVal namespaceName As String, ByVal outerStart As Integer)
                _name = name
                _inner = inner
                Me.NamespaceName = namespaceName
                Me.OuterStart = outerStart
            End Sub

            Public ReadOnly Property Name() As String
                Get
                    Return _name
                End Get
            End Property

            ''' <summary>In Visual Basic it starts after the Inherits and Implements lines.</summary>
            Public ReadOnly Property innerBlock() As BlockInfo
                Get
                    Return _inner
                End Get
            End Property

            ''' <summary>The MethodInfo of each Sub and Function with a body, in file order.</summary>
            Public ReadOnly Property Methods() As ArrayList
                Get
                    Return _methods
                End Get
            End Property
        End Class

        Private ReadOnly _filePath As String
        Private ReadOnly _isCSharp As Boolean
        ''' <summary>
        ''' Changed by every insertion and by Refresh; all the offsets held in _regions and _classes
        ''' describe it only as it was at the last Parse.
        ''' </summary>
        Private _contents As String
        Private _regions As New ArrayList
        Private _classes As New ArrayList
        ''' <summary>
        ''' A pseudo-class named "" spanning the whole text; it owns methods found outside every
        ''' class and is what FindClass("") returns.
        ''' </summary>
        Private _topLevel As ClassInfo

        ''' <summary>filePath is "" for code that stands in no file.</summary>
        Friend Sub New(ByVal contents As String, ByVal filePath As String, ByVal isCSharp As Boolean)
            ' Nothing becomes "", so an empty parser has no regions and no classes, only the empty
            ' top-level class.
            _contents = If(contents, "")
            _filePath = If(filePath, "")
            _isCSharp = isCSharp
            ' Parsing at once means every query works on filled lists from the start.
            Parse()
        End Sub

        Public ReadOnly Property FilePath() As String
            Get
                Return _filePath
            End Get
        End Property

        Public ReadOnly Property Contents() As String
            Get
                Return _contents
            End Get
        End Property

        ''' <summary>
        ''' Reads the code again: from Contents with fromContents, else from the file (code that
        ''' stands in no file is always read from Contents).
        ''' </summary>
        Public Sub Refresh(ByVal fromContents As Boolean)
            ' When the file is gone the current Contents are kept and only parsed again.
            If Not fromContents AndAlso _filePath <> "" AndAlso File.Exists(_filePath) Then _contents = File.ReadAllText(_filePath)
            Parse()
        End Sub

        Public Function Regions() As ArrayList
            ' The list held by the parser itself, in OuterStart order after Parse; the next Parse
            ' swaps in a new list, so a caller holding this one keeps the old regions.
            Return _regions
        End Function

        ''' <summary>The classes declared in a namespace (its full name), or all of them for "".</summary>
        Public Function Classes(ByVal namespaceName As String) As ArrayList
            ' Both branches hand back a new list; the namespace must match in full, so "A" does
            ' not pick up the classes in "A.B".
            If namespaceName = "" Then Return New ArrayList(_classes)
            Dim result As New ArrayList
            For Each info As ClassInfo In _classes
                If String.Equals(info.NamespaceName, namespaceName, StringComparison.OrdinalIgnoreCase) Then result.Add(info)
            Next
            Return result
        End Function

        ''' <summary>The class of that name (case ignored), Nothing when none; "" gives the methods outside every class.</summary>
        Public Function FindClass(ByVal className As String) As ClassInfo
            ' Among classes sharing a name (partial or nested ones) the first in OuterStart order
            ' is returned.
            If className = "" Then Return _topLevel
            For Each info As ClassInfo In _classes
                If String.Equals(info.Name, className, StringComparison.OrdinalIgnoreCase) Then Return info
            Next
            Return Nothing
        End Function

        Public Function IsMethodDefined(ByVal className As String, ByVal methodName As String) As Boolean
            Return FindMethod(className, methodName) IsNot Nothing
        End Function

        ''' <summary>The statements of a method with innerOnly, else the whole method; "" when there is no such method.</summary>
        Public Function GetMethodCode(ByVal className As String, ByVal methodName As String, ByVal innerOnly As Boolean) As String
            Dim method As MethodInfo = FindMethod(className, methodName)
            If method Is Nothing Then Return ""
            ' From the line after the header (after any continued header lines in Visual Basic) up
            ' to the start of the End Sub line or the closing brace's line.
            If innerOnly Then Return _contents.Substring(method.innerBlock.StartPosition, method.innerBlock.EndPosition - method.innerBlock.StartPosition)
            ' From the start of the header line to just past the closing line's line break.
            Return _contents.Substring(method.OuterStart, method.OuterEnd - method.OuterStart)
        End Function

        ''' <summary>
        ''' The methods (keyed by name; the first of overloads) declared inside the regions named
        ''' sectionName, or whose names start with it unless exactName.
        ''' </summary>
        Public Function GetSectionMethods(ByVal sectionName As String, ByVal exactName As Boolean, ByVal ignoreCase As Boolean) As SortedList
            ' Regions are visited in file order and the top-level class comes after all real
            ' classes, so of overloads or same-named methods in several classes the first met
            ' keeps the key. With exactName False and sectionName "Custom", regions "Custom Code"
            ' and "CustomEvents" both count; a method inside nested matching regions is added
            ' once.
            Dim result As SortedList = NewKeyedList(ignoreCase)
            For Each region As RegionInfo In SectionRegions(sectionName, exactName, ignoreCase)
                For Each info As ClassInfo In AllClasses()
                    For Each method As MethodInfo In info.Methods
                        If Inside(method.OuterStart, region) AndAlso Not result.ContainsKey(method.Name) Then result.Add(method.Name, method)
                    Next
                Next
            Next
            Return result
        End Function

        ''' <summary>The classes (keyed by name) declared inside the regions named sectionName, as GetSectionMethods.</summary>
        Public Function GetSectionClasses(ByVal sectionName As String, ByVal exactName As Boolean, ByVal ignoreCase As Boolean) As SortedList
            ' Only real classes are searched, so the top-level pseudo-class never appears here.
            Dim result As SortedList = NewKeyedList(ignoreCase)
            For Each region As RegionInfo In SectionRegions(sectionName, exactName, ignoreCase)
                For Each info As ClassInfo In _classes
                    If Inside(info.OuterStart, region) AndAlso Not result.ContainsKey(info.Name) Then result.Add(info.Name, info)
                Next
            Next
            Return result
        End Function

#Region "Insertions"

        ' Every insertion takes the same four flags: indent lines the code up with the block it
        ' goes into, blankLineBefore puts an empty line before it, reparse reads the code again
        ' afterwards, and save writes the file (code that stands in no file is never written).

        Public Function InsertCodeAtCursor(ByVal position As Integer, ByVal code As String, ByVal indent As Boolean, ByVal blankLineBefore As Boolean, ByVal reparse As Boolean, ByVal save As Boolean) As Boolean
            ' An out-of-range position changes nothing and reports False.
            If position < 0 OrElse position > _contents.Length Then Return False
            ' The file's own line break style is kept: CRLF when the text already has one or is
            ' empty, else LF.
            Dim newLine As String = If(_contents.Contains(vbCrLf) OrElse _contents = "", vbCrLf, vbLf)
            ' Line breaks are unified and trailing ones dropped, so "a" & vbCrLf & "b" & vbCrLf
            ' gives the two lines a and b; Nothing gives one empty line.
            Dim lines As String() = If(code, "").Replace(vbCrLf, vbLf).TrimEnd(ControlChars.Lf).Split(ControlChars.Lf)
            Dim prefix As String = If(indent, IndentationAt(position), Nothing)
            ' The smallest leading whitespace of the non-blank lines, counting a tab as one
            ' character, is cut from each line before the block's prefix is put on. Lines indented
            ' 4 and 8 under a prefix of 8 spaces come out at 8 and 12.
            Dim common As Integer = If(indent, CommonIndentation(lines), 0)
            Dim text As New StringBuilder
            ' When position falls inside a line, a line break is put first so the code starts on a
            ' line of its own.
            If position > 0 AndAlso _contents(position - 1) <> ControlChars.Lf Then text.Append(newLine)
            If blankLineBefore Then text.Append(newLine)
            For Each line As String In lines
                ' Blank lines are left as they are; every other line has at least common leading
                ' characters, so Substring(common) cuts only whitespace.
                If indent AndAlso line.Trim() <> "" Then line = prefix & line.Substring(common)
                ' The last line ends with a line break too, so the text that stood at position
                ' starts the line after the inserted code.
                text.Append(line).Append(newLine)
            Next
            ' From here the stored offsets are stale; a later insertion on the same parser needs
            ' reparse, or its offsets point at the wrong places.
            _contents = _contents.Insert(position, text.ToString())
            Finish(reparse, save)
            Return True
        End Function

        Public Function InsertCodeAtFileBeginning(ByVal code As String, ByVal indent As Boolean, ByVal blankLineBefore As Boolean, ByVal reparse As Boolean, ByVal save As Boolean) As Boolean
            ' Indentation comes from the file's first line, as IndentationAt reads the line at
            ' position 0.
            Return InsertCodeAtCursor(0, code, indent, blankLineBefore, reparse, save)
        End Function

        Public Function InsertCodeAtClassBeginning(ByVal className As String, ByVal code As String, ByVal indent As Boolean, ByVal blankLineBefore As Boolean, ByVal reparse As Boolean, ByVal save As Boolean) As Boolean
            Dim info As ClassInfo = FindClass(className)
            If info Is Nothing OrElse info.innerBlock Is Nothing Then Return False
            ' In Visual Basic the class's inside starts after its Inherits and Implements lines,
            ' so code never lands before them; for className "" this is the start of the text.
            Return InsertCodeAtCursor(info.innerBlock.StartPosition, code, indent, blankLineBefore, reparse, save)
        End Function

        Public Function InsertCodeAtClassEnd(ByVal className As String, ByVal code As String, ByVal indent As Boolean, ByVal blankLineBefore As Boolean, ByVal reparse As Boolean, ByVal save As Boolean) As Boolean
            Dim info As ClassInfo = FindClass(className)
            If info Is Nothing OrElse info.innerBlock Is Nothing Then Return False
            ' The end is the start of the End Class line or of the closing brace's line;
            ' IndentationAt sees that closing line and indents the code one level deeper.
            Return InsertCodeAtCursor(info.innerBlock.EndPosition, code, indent, blankLineBefore, reparse, save)
        End Function

        Public Function InsertCodeAtMethodBeginning(ByVal className As String, ByVal methodName As String, ByVal code As String, ByVal indent As Boolean, ByVal blankLineBefore As Boolean, ByVal reparse As Boolean, ByVal save As Boolean) As Boolean
            ' FindMethod returns the first method of that name, so among overloads the first in
            ' file order gets the code.
            Dim method As MethodInfo = FindMethod(className, methodName)
            If method Is Nothing Then Return False
            ' Code goes in just after the header's last line; when the body is empty that spot is
            ' the End line, which IndentationAt turns into one level deeper than the End line.
            Return InsertCodeAtCursor(method.innerBlock.StartPosition, code, indent, blankLineBefore, reparse, save)
        End Function

        Public Function InsertCodeAtMethodEnd(ByVal className As String, ByVal methodName As String, ByVal code As String, ByVal indent As Boolean, ByVal blankLineBefore As Boolean, ByVal reparse As Boolean, ByVal save As Boolean) As Boolean
            Dim method As MethodInfo = FindMethod(className, methodName)
            If method Is Nothing Then Return False
            Return InsertCodeAtCursor(method.innerBlock.EndPosition, code, indent, blankLineBefore, reparse, save)
        End Function

        ''' <summary>
        ''' Replaces the first region named regionName (case ignored): with newCode and newRegionName
        ''' both "" the region goes with its #Region lines; else its inside becomes newCode and,
        ''' given newRegionName, the region takes that name. False when there is no such region.
        ''' </summary>
        Public Function ReplaceRegion(ByVal regionName As String, ByVal newCode As String, ByVal newRegionName As String, ByVal indent As Boolean, ByVal blankLineBefore As Boolean, ByVal reparse As Boolean, ByVal save As Boolean) As Boolean
            ' _regions is in OuterStart order, so the earliest matching region wins, an outer one
            ' before the regions nested in it.
            Dim found As RegionInfo = Nothing
            For Each region As RegionInfo In _regions
                If String.Equals(region.Name, regionName, StringComparison.OrdinalIgnoreCase) Then
                    found = region
                    Exit For
                End If
            Next
            If found Is Nothing Then Return False
            If newCode = "" AndAlso newRegionName = "" Then
                ' The outer span includes the #End Region line and its line break, so no empty
                ' line is left behind.
                _contents = _contents.Remove(found.OuterStart, found.OuterEnd - found.OuterStart)
                Finish(reparse, save)
                Return True
            End If
            Dim inner As BlockInfo = found.innerBlock
            ' Removing the inside first leaves everything before inner.StartPosition, the header
            ' among it, at its old offsets.
            _contents = _contents.Remove(inner.StartPosition, inner.EndPosition - inner.StartPosition)
            If newRegionName <> "" Then
                ' The header is the #Region line with its line break.
                Dim headerLength As Integer = inner.StartPosition - found.OuterStart
                Dim header As String = _contents.Substring(found.OuterStart, headerLength)
                ' In C# everything after #region up to the line's end becomes the new name; in
                ' Visual Basic only the quoted name changes, so #Region "Old" becomes #Region
                ' "New".
                Dim renamed As String = If(_isCSharp, Regex.Replace(header, "(#region)[^\r\n]*", "$1 " & newRegionName), Regex.Replace(header, "(#Region\s+)""[^""]*""", "$1""" & newRegionName & """", RegexOptions.IgnoreCase))
                _contents = _contents.Remove(found.OuterStart, headerLength).Insert(found.OuterStart, renamed)
                ' The inside now starts later or earlier by the header's change in length, e.g. 3
                ' characters later when "Old" becomes "Longer"; the end is not needed here, since
                ' only StartPosition is read below.
                inner = New BlockInfo(inner.StartPosition + renamed.Length - headerLength, 0)
            End If
            ' With newCode "" the region stays, emptied and renamed.
            If newCode = "" Then
                Finish(reparse, save)
                Return True
            End If
            ' The line at the new inside start is the #End Region line, so with indent the code is
            ' set one level deeper than it.
            Return InsertCodeAtCursor(inner.StartPosition, newCode, indent, blankLineBefore, reparse, save)
        End Function

        Private Sub Finish(ByVal reparse As Boolean, ByVal save As Boolean)
            ' Saving happens before reparsing and whether or not reparse is asked for; code with
            ' no file path is never written.
            If save AndAlso _filePath <> "" Then File.WriteAllText(_filePath, _contents)
            If reparse Then Parse()
        End Sub

        ''' <summary>The indentation of the line at position, one level deeper when that line closes a block.</summary>
        Private Function IndentationAt(ByVal position As Integer) As String
            Dim lineEnd As Integer = _contents.IndexOf(ControlChars.Lf, position)
            ' position is normally a line start, so this is the whole line; at the very end of the
            ' text the line is "" and the indentation is "".
            Dim line As String = If(lineEnd < 0, _contents.Substring(position), _contents.Substring(position, lineEnd - position))
            Dim lead As String = line.Substring(0, line.Length - line.TrimStart(" "c, ControlChars.Tab).Length)
            Dim trimmed As String = line.Trim()
            If trimmed.StartsWith("}") OrElse Regex.IsMatch(trimmed, "^(End\s+\w+|#End\s+Region|#endregion)\b", RegexOptions.IgnoreCase) Then
                ' A closing line (a brace, End ..., #End Region or #endregion) gets one more level
                ' in the style of its own indentation: a tab after a leading tab, else four
                ' spaces, so "    End Sub" gives eight spaces.
                lead &= If(lead.StartsWith(ControlChars.Tab), ControlChars.Tab, "    ")
            End If
            Return lead
        End Function

        Private Shared Function CommonIndentation(ByVal lines As String()) As Integer
            Dim least As Integer = Integer.MaxValue
            For Each line As String In lines
                If line.Trim() = "" Then Continue For
                least = Math.Min(least, line.Length - line.TrimStart(" "c, ControlChars.Tab).Length)
            Next
            ' With no non-blank line nothing is cut.
            Return If(least = Integer.MaxValue, 0, least)
        End Function

#End Region

#Region "Parsing"

        Private Function FindMethod(ByVal className As String, ByVal methodName As String) As MethodInfo
            ' Goes through FindClass, so className "" searches the methods outside every class;
            ' method names are compared ignoring case.
            Dim info As ClassInfo = FindClass(className)
            If info Is Nothing Then Return Nothing
            For Each method As MethodInfo In info.Methods
                If String.Equals(method.Name, methodName, StringComparison.OrdinalIgnoreCase) Then Return method
            Next
            Return Nothing
        End Function

        Private Function AllClasses() As ArrayList
            ' A copy of the classes with the top-level pseudo-class added last, so it is searched
            ' after every real class.
            Dim result As New ArrayList(_classes)
            result.Add(_topLevel)
            Return result
        End Function

        Private Shared Function NewKeyedList(ByVal ignoreCase As Boolean) As SortedList
            If ignoreCase Then Return New SortedList(StringComparer.OrdinalIgnoreCase)
            Return New SortedList(StringComparer.Ordinal)
        End Function

        Private Function SectionRegions(ByVal sectionName As String, ByVal exactName As Boolean, ByVal ignoreCase As Boolean) As ArrayList
            Dim comparison As StringComparison = If(ignoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
            Dim result As New ArrayList
            For Each region As RegionInfo In _regions
                ' With exactName False an empty sectionName matches every region, since every name
                ' starts with "".
                If If(exactName, String.Equals(region.Name, sectionName, comparison), region.Name.StartsWith(sectionName, comparison)) Then result.Add(region)
            Next
            Return result
        End Function

        Private Shared Function Inside(ByVal position As Integer, ByVal region As RegionInfo) As Boolean
            ' Half-open on the region's inside: a declaration whose header line starts right at
            ' the inside's start counts, while one starting at the #End Region line does not.
            Return position >= region.innerBlock.StartPosition AndAlso position < region.innerBlock.EndPosition
        End Function

        Private Sub Parse()
            ' Each Parse builds fresh lists, so lists handed out earlier keep describing the old
            ' text.
            _regions = New ArrayList
            _classes = New ArrayList
            _topLevel = New ClassInfo("", New BlockInfo(0, _contents.Length), "", 0)
            ' Masking keeps every offset, so positions found in the masked text index Contents
            ' directly; headers and region marks in comments or strings are not matched.
            Dim masked As String = MaskCommentsAndStrings(_contents, _isCSharp)
            ReadRegions(masked)
            If _isCSharp Then
                ParseCSharp(masked)
            Else
                ParseVisualBasic(masked)
            End If
            ' Needs _classes filled by the language parser, since it reads each class's OuterStart
            ' and inside.
            ReadBaseTypes(masked)
            ' ReadRegions adds a region when it closes, inner regions before the outer one;
            ' sorting puts them back in order of their #Region lines, which ReplaceRegion and
            ' GetSectionMethods depend on.
            _regions.Sort(New PositionComparer)
        End Sub

        Private Class PositionComparer
            Implements IComparer
            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
                Return CType(x, RegionInfo).OuterStart.CompareTo(CType(y, RegionInfo).OuterStart)
            End Function
        End Class

        ''' <summary>The start of the line holding position.</summary>
        Private Function LineStart(ByVal position As Integer) As Integer
            If position <= 0 Then Return 0
            ' Searching from position - 1 means a position just after a line feed, already a line
            ' start, is returned unchanged; on the first line LastIndexOf gives -1 and the result
            ' is 0.
            Return _contents.LastIndexOf(ControlChars.Lf, position - 1) + 1
        End Function

        ''' <summary>The start of the line after the one holding position (the text's end on the last line).</summary>
        Private Function NextLineStart(ByVal position As Integer) As Integer
            Dim lineEnd As Integer = _contents.IndexOf(ControlChars.Lf, position)
            ' A position on the line feed itself gives the next character; on the last line the
            ' result is the text's length.
            Return If(lineEnd < 0, _contents.Length, lineEnd + 1)
        End Function

        Private Sub ReadRegions(ByVal masked As String)
            Dim open As New Stack
            Dim begin As New Regex("^[ \t]*#region\b", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
            Dim finish As New Regex("^[ \t]*#end\s*region\b", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
            ' Opening and closing marks sorted by offset; a begin and an end can never share an
            ' offset, so Add does not meet a duplicate key.
            Dim marks As New SortedList
            For Each m As Match In begin.Matches(masked)
                marks.Add(m.Index, True)
            Next
            For Each m As Match In finish.Matches(masked)
                marks.Add(m.Index, False)
            Next
            For Each mark As DictionaryEntry In marks
                Dim position As Integer = CInt(mark.Key)
                If CBool(mark.Value) Then
                    ' A stack pairs each #End Region with the latest open #Region, which lets
                    ' regions nest; an end with nothing open is passed over and an unclosed
                    ' #Region never becomes a region.
                    open.Push(position)
                ElseIf open.Count > 0 Then
                    Dim start As Integer = CInt(open.Pop())
                    Dim headerEnd As Integer = NextLineStart(start)
                    ' The name is read from Contents, not from masked text, where the quoted name
                    ' has been blanked.
                    Dim header As String = _contents.Substring(start, headerEnd - start).Trim()
                    ' Both #Region "Data Access" and #region Data Access give the name Data
                    ' Access.
                    Dim name As String = Regex.Replace(header, "^#region\s*", "", RegexOptions.IgnoreCase).Trim().Trim(""""c)
                    ' The inside runs from the line after #Region to the start of the #End Region
                    ' line; the outer end is past the #End Region line's line break.
                    _regions.Add(New RegionInfo(name, New BlockInfo(headerEnd, position), start, NextLineStart(position)))
                End If
            Next
        End Sub

        Private Sub AddMethod(ByVal owner As ClassInfo, ByVal method As MethodInfo)
            If owner Is Nothing Then owner = _topLevel
            owner.Methods.Add(method)
        End Sub

        ''' <summary>
        ''' Works line by line: closing lines are checked first, and while a method is open only
        ''' closing lines count, so Sub and Function text inside a body is never taken for a new
        ''' header. Classes stack for nesting and keep their methods in the pending array until
        ''' their End line.
        ''' </summary>
        Private Sub ParseVisualBasic(ByVal masked As String)
            Dim classHeader As New Regex("^\s*(?:(?:Public|Private|Protected|Friend|Partial|MustInherit|NotInheritable|Shadows|Shared)\s+)*(?:Class|Module|Structure)\s+(\w+)", RegexOptions.IgnoreCase)
            ' MustOverride, Declare and Delegate declarations have no body and are not matched.
            Dim methodHeader As New Regex("^\s*(?:(?:Public|Private|Protected|Friend|Overrides|Overridable|Overloads|Shared|Shadows|NotOverridable|Partial|Static|Async|Iterator)\s+)*(?:Sub|Function)\s+(\w+)", RegexOptions.IgnoreCase)
            Dim namespaceHeader As New Regex("^\s*Namespace\s+([\w\.]+)", RegexOptions.IgnoreCase)
            ' End Property, End Get, End If and the like are not matched, so property bodies and
            ' statements close nothing.
            Dim closing As New Regex("^\s*End\s+(Class|Module|Structure|Sub|Function|Namespace)\b", RegexOptions.IgnoreCase)
            Dim continuedInherits As New Regex("^\s*(Inherits|Implements)\b", RegexOptions.IgnoreCase)
            Dim namespaces As New List(Of String)
            ' An open class: name, header start, inside start, namespace, its methods.
            Dim classes As New Stack(Of Object())
            Dim methodName As String = Nothing
            ' Meaningful only while methodName is set.
            Dim methodStart, methodInner As Integer
            Dim position As Integer = 0
            While position < masked.Length
                Dim nextLine As Integer = NextLineStart(position)
                Dim line As String = masked.Substring(position, nextLine - position)
                Dim m As Match = closing.Match(line)
                If m.Success Then
                    Select Case m.Groups(1).Value.ToUpperInvariant()
                        Case "SUB", "FUNCTION"
                            ' An End Sub or End Function with no method open changes nothing.
                            If methodName IsNot Nothing Then
                                Dim method As New MethodInfo(methodName, New BlockInfo(methodInner, position), methodStart, nextLine)
                                If classes.Count > 0 Then
                                    ' The method goes to the innermost open class (slot 4 of its
                                    ' pending array); outside every class it goes to the top-level
                                    ' class.
                                    CType(classes.Peek()(4), ArrayList).Add(method)
                                Else
                                    _topLevel.Methods.Add(method)
                                End If
                                methodName = Nothing
                            End If
                        Case "NAMESPACE"
                            If namespaces.Count > 0 Then namespaces.RemoveAt(namespaces.Count - 1)
                        Case Else
                            ' Any End Class, End Module or End Structure closes the innermost open
                            ' class; the inside ends at the start of that End line. Classes reach
                            ' _classes in closing order, inner ones first, which the sort at the
                            ' end puts right.
                            If classes.Count > 0 Then
                                Dim pending As Object() = classes.Pop()
                                Dim info As New ClassInfo(CStr(pending(0)), New BlockInfo(CInt(pending(2)), position), CStr(pending(3)), CInt(pending(1)))
                                info.Methods.AddRange(CType(pending(4), ArrayList))
                                _classes.Add(info)
                            End If
                    End Select
                ElseIf methodName Is Nothing Then
                    Dim namespaceMatch As Match = namespaceHeader.Match(line)
                    Dim classMatch As Match = classHeader.Match(line)
                    Dim methodMatch As Match = methodHeader.Match(line)
                    If namespaceMatch.Success Then
                        namespaces.Add(namespaceMatch.Groups(1).Value)
                    ElseIf classMatch.Success Then
                        ' The inside starts after the Inherits and Implements lines.
                        Dim innerStart As Integer = nextLine
                        ' Only consecutive Inherits or Implements lines are skipped: a blank or
                        ' comment line (already spaces) ends the skip. For Class A, Inherits B,
                        ' Implements IC the inside starts on the line after Implements.
                        While innerStart < masked.Length AndAlso continuedInherits.IsMatch(masked.Substring(innerStart, NextLineStart(innerStart) - innerStart))
                            innerStart = NextLineStart(innerStart)
                        End While
                        ' Slots: name, header line start, inside start, namespace, methods.
                        classes.Push(New Object() {classMatch.Groups(1).Value, position, innerStart, String.Join(".", namespaces.ToArray()), New ArrayList})
                    ElseIf methodMatch.Success Then
                        ' A header continued with " _" ends on its last continued line.
                        Dim headerLine As String = line
                        Dim innerStart As Integer = nextLine
                        ' Comments are masked already, so a trailing comment cannot hide the " _".
                        ' For a header ending "ByVal a As Integer, _" followed by "ByVal b As
                        ' Integer)", the body starts after the second line.
                        While headerLine.TrimEnd().EndsWith(" _") AndAlso innerStart < masked.Length
                            headerLine = masked.Substring(innerStart, NextLineStart(innerStart) - innerStart)
                            innerStart = NextLineStart(innerStart)
                        End While
                        methodName = methodMatch.Groups(1).Value
                        methodStart = position
                        methodInner = innerStart
                    End If
                End If
                position = nextLine
            End While
            ' Sorted by header start so Classes and FindClass see file order.
            _classes.Sort(New ClassPositionComparer)
        End Sub

        Private Class ClassPositionComparer
            Implements IComparer
            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
                Return CType(x, ClassInfo).OuterStart.CompareTo(CType(y, ClassInfo).OuterStart)
            End Function
        End Class

        ''' <summary>
        ''' C#: each brace block is told apart by the text before its opening brace (back to the
        ''' previous semicolon or brace): a class, struct or interface; a namespace; a method (a
        ''' name and its parameters, maybe ": base(...)"); anything else (properties, statements)
        ''' is passed over.
        ''' </summary>
        Private Sub ParseCSharp(ByVal masked As String)
            Dim typeHeader As New Regex("\b(?:class|struct|interface)\s+(\w+)")
            ' Anchored, so a header counts as a namespace only when it starts with that word.
            Dim namespaceHeader As New Regex("^namespace\s+([\w\.]+)")
            ' A name, optional type arguments, a parameter list allowing one level of nested
            ' parentheses, and a constructor's optional ": base(...)" or ": this(...)", all at the
            ' end of the header: "public void Load(int id)" gives Load. Statements like "if (x)"
            ' also match, which the keyword list filters out.
            Dim methodHeader As New Regex("(\w+)\s*(?:<[^<>()]*>)?\s*\([^()]*(?:\([^()]*\)[^()]*)*\)\s*(?::\s*(?:base|this)\s*\([^()]*\))?\s*$", RegexOptions.Singleline)
            Dim keywords As String() = {"if", "for", "foreach", "while", "switch", "catch", "using", "lock", "fixed", "return", "new", "typeof", "sizeof", "checked", "unchecked", "delegate", "do", "else", "try", "finally"}
            ' An open block: kind (C class, N namespace, M method, O other), name, header start, brace, namespace.
            Dim open As New Stack(Of Object())
            Dim namespaces As New List(Of String)
            ' Keyed by the offset of the class's opening brace, which is also slot 3 of its stack
            ' entry, so a method can find its class's list while the class is still open.
            Dim methodsOf As New Dictionary(Of Integer, ArrayList)
            ' Preprocessor lines (#region ...) are no part of any header.
            masked = Regex.Replace(masked, "^[ \t]*#[^\r\n]*", Function(found As Match) New String(" "c, found.Length), RegexOptions.Multiline)
            For i As Integer = 0 To masked.Length - 1
                Dim c As Char = masked(i)
                If c = "{"c Then
                    ' The header starts after the last semicolon or brace before this brace; with
                    ' none it starts at offset 0.
                    Dim boundary As Integer = If(i = 0, 0, masked.LastIndexOfAny(New Char() {";"c, "{"c, "}"c}, i - 1) + 1)
                    Dim headerText As String = masked.Substring(boundary, i - boundary)
                    ' Attribute lists in brackets are dropped, so "[Serializable] public class A"
                    ' reads as "public class A".
                    Dim header As String = Regex.Replace(headerText, "\[[^\[\]]*\]", " ").Trim()
                    ' OuterStart is the start of the line where the header's first non-space
                    ' character stands.
                    Dim headerStart As Integer = LineStart(boundary + (headerText.Length - headerText.TrimStart().Length))
                    Dim kind As String = "O"
                    Dim name As String = ""
                    ' At file level there is no enclosing block, so it is treated as a namespace;
                    ' methods of a snippet outside any class are then recognized.
                    Dim outerKind As String = If(open.Count = 0, "N", CStr(open.Peek()(0)))
                    Dim m As Match = typeHeader.Match(header)
                    If m.Success Then
                        kind = "C"
                        name = m.Groups(1).Value
                    ElseIf namespaceHeader.IsMatch(header) Then
                        kind = "N"
                        name = namespaceHeader.Match(header).Groups(1).Value
                        namespaces.Add(name)
                    ElseIf outerKind = "C" OrElse outerKind = "N" Then
                        ' Methods stand directly in a class (or, in a code snippet, outside any).
                        m = methodHeader.Match(header)
                        ' Headers with "=" are field or variable initializers such as "var list =
                        ' new List<int>() {", not methods; properties have no parameter list and
                        ' stay "O".
                        If m.Success AndAlso Array.IndexOf(keywords, m.Groups(1).Value) < 0 AndAlso Not header.Contains("=") Then
                            kind = "M"
                            name = m.Groups(1).Value
                        End If
                    End If
                    ' Slots: kind, name, header line start, brace offset, namespace.
                    open.Push(New Object() {kind, name, headerStart, i, String.Join(".", namespaces.ToArray())})
                    If kind = "C" Then methodsOf(i) = New ArrayList
                ElseIf c = "}"c AndAlso open.Count > 0 Then
                    ' A closing brace with nothing open is passed over.
                    Dim block As Object() = open.Pop()
                    Dim brace As Integer = CInt(block(3))
                    Dim innerStart As Integer = NextLineStart(brace)
                    ' When only whitespace follows the opening brace on its line the inside starts
                    ' on the next line, else right after the brace: "void F() { x(); }" starts
                    ' just after "{".
                    If masked.Substring(brace + 1, Math.Max(innerStart - brace - 1, 0)).Trim() <> "" Then innerStart = brace + 1
                    ' Likewise the inside ends at the start of the closing brace's line when only
                    ' whitespace precedes the brace, else at the brace itself.
                    Dim innerEnd As Integer = If(masked.Substring(LineStart(i), i - LineStart(i)).Trim() = "", LineStart(i), i)
                    ' Keeps EndPosition from falling before StartPosition.
                    If innerEnd < innerStart Then innerEnd = innerStart
                    Select Case CStr(block(0))
                        Case "C"
                            Dim info As New ClassInfo(CStr(block(1)), New BlockInfo(innerStart, innerEnd), CStr(block(4)), CInt(block(2)))
                            info.Methods.AddRange(methodsOf(brace))
                            _classes.Add(info)
                        Case "N"
                            If namespaces.Count > 0 Then namespaces.RemoveAt(namespaces.Count - 1)
                        Case "M"
                            ' The outer end is past the closing brace's line break.
                            Dim method As New MethodInfo(CStr(block(1)), New BlockInfo(innerStart, innerEnd), CInt(block(2)), NextLineStart(i))
                            Dim owner As ArrayList = _topLevel.Methods
                            ' Only a method standing directly in a class is given to that class;
                            ' one directly in a namespace, or at file level, goes to the top-level
                            ' class.
                            If open.Count > 0 AndAlso CStr(open.Peek()(0)) = "C" Then owner = methodsOf(CInt(open.Peek()(3)))
                            owner.Add(method)
                    End Select
                End If
            Next
            _classes.Sort(New ClassPositionComparer)
        End Sub

#End Region

        ''' <summary>
        ''' The text with every comment, string and character literal (and, in C#, preprocessor
        ''' line) turned to spaces, line breaks kept, so positions stay the same.
        ''' </summary>
        Friend Shared Function MaskCommentsAndStrings(ByVal text As String, ByVal isCSharp As Boolean) As String
            Dim chars As Char() = text.ToCharArray()
            Dim i As Integer = 0
            While i < chars.Length
                Dim c As Char = chars(i)
                If c = """"c Then
                    ' Visual Basic strings, and C# strings after @, escape a quote by doubling it;
                    ' other C# strings use backslashes, so @"C:\dir" has no escapes.
                    Dim verbatim As Boolean = Not isCSharp OrElse (i > 0 AndAlso chars(i - 1) = "@"c)
                    Dim j As Integer = i + 1
                    While j < chars.Length
                        ' Masking stops at a line break, so a string is never masked past the line
                        ' it starts on.
                        If chars(j) = ControlChars.Lf Then Exit While
                        If Not verbatim AndAlso chars(j) = "\"c Then
                            ' A backslash skips the character after it, so \" does not end the
                            ' string.
                            j += 2
                            Continue While
                        End If
                        If chars(j) = """"c Then
                            ' A doubled quote is part of the string: "say ""hi""" is masked as one
                            ' literal.
                            If verbatim AndAlso j + 1 < chars.Length AndAlso chars(j + 1) = """"c Then
                                j += 2
                                Continue While
                            End If
                            Exit While
                        End If
                        j += 1
                    End While
                    ' Only the characters between the quotes become spaces; the quotes and any CR
                    ' or LF stay, so "abc" becomes three spaces between quotes.
                    For k As Integer = i + 1 To Math.Min(j, chars.Length) - 1
                        If chars(k) <> ControlChars.Lf AndAlso chars(k) <> ControlChars.Cr Then chars(k) = " "c
                    Next
                    ' Scanning resumes after the closing quote.
                    i = j + 1
                ElseIf (Not isCSharp AndAlso c = "'"c) OrElse (isCSharp AndAlso c = "/"c AndAlso i + 1 < chars.Length AndAlso chars(i + 1) = "/"c) Then
                    ' A Visual Basic apostrophe or a C# // blanks up to the line break, which is
                    ' kept.
                    While i < chars.Length AndAlso chars(i) <> ControlChars.Lf AndAlso chars(i) <> ControlChars.Cr
                        chars(i) = " "c
                        i += 1
                    End While
                ElseIf isCSharp AndAlso c = "/"c AndAlso i + 1 < chars.Length AndAlso chars(i + 1) = "*"c Then
                    While i < chars.Length AndAlso Not (chars(i) = "*"c AndAlso i + 1 < chars.Length AndAlso chars(i + 1) = "/"c)
                        If chars(i) <> ControlChars.Lf AndAlso chars(i) <> ControlChars.Cr Then chars(i) = " "c
                        i += 1
                    End While
                    If i < chars.Length Then chars(i) = " "c
                    If i + 1 < chars.Length Then chars(i + 1) = " "c
                    i += 2
                ElseIf isCSharp AndAlso c = "'"c Then
                    Dim j As Integer = i + 1
                    While j < chars.Length AndAlso chars(j) <> "'"c AndAlso chars(j) <> ControlChars.Lf
                        ' A backslash skips the next character, so '\'' ends at its third quote,
                        ' not its second.
                        If chars(j) = "\"c Then j += 1
                        j += 1
                    End While
                    For k As Integer = i + 1 To Math.Min(j, chars.Length) - 1
                        ' As with strings, the quote marks stay and only what lies between them is
                        ' blanked.
                        chars(k) = " "c
                    Next
                    i = j + 1
                Else
                    i += 1
                End If
            End While
            Return New String(chars)
        End Function

    End Class

End Namespace
