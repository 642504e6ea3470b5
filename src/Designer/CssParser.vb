Option Explicit
Option Strict

Imports System
Imports System.Collections
Imports GalvaVik.Designer

Namespace Designer

''' <summary>
''' Summary of CssParser.
''' CssParser is used to parse the Css file, or any folder to get classes.
''' </summary>
Public Class CssParser
    Protected CssStr As String ' the CSS file contents
    Protected ClassesValuePairs() As OptionValuePair ' The array of classes found in the file, in this format: {"lightvalue","lighttext"}

    ''' <summary>
    ''' Public constructor.  Parses out comments and other excess in
    ''' the string passed in.  This CssParser isolates and stores
    ''' the style classes.
    ''' </summary>
    Public Sub New([cssStrParam] As String)
        CssStr = cssStrParam

        ' Null, empty or whitespace-only input leaves CssStr as "" and yields no class names.
        ' Order matters: comments are removed first so braces inside them do not pair up, and rule
        ' bodies go before the dot scan so values like 0.5em are not read as classes.
        If Not (IsNothing(cssStr) OrElse cssStr.Trim.Length <= 0) Then
            ' Remove stuff "/*stuff*/"
            CssStr = CStr(removeBlocks(cssStr, "/*", "*/"))

            ' Remove braces and their contents "{stuff}"
            CssStr = CStr(removeBlocks(cssStr, "{", "}"))

            ' Eliminate < >'s found in comments
            CssStr = CssStr.Replace("<!--", "")
            ' The HTML comment markers are dropped before the <...> pass. Otherwise the "<" of
            ' "<!--" would pair with the ">" of "-->" and remove every rule between them.
            CssStr = CssStr.Replace("-->", "")

            ' Remove carrots and their contents "<stuff>"
            CssStr = CStr(removeBlocks(cssStr, "<", ">"))
        Else
            CssStr = ""
        End If
    End Sub

    ''' <summary>
    ''' Returns an array of classes per the style representations of jsp.
    ''' { {"lightvalue","lighttext"}, {"darkvalue","darktext"}, ... }
    ''' </summary>
    Public Function getClassesValuePairs(Optional ByVal prependOption As OptionValuePair = Nothing) As OptionValuePair()
        ClassesValuePairs = getClassesValuePairs(CssStr, prependOption)
        Return ClassesValuePairs
    End Function

    ''' <summary>
    ''' Returns an array of classes per the style representations of jsp.
    ''' { {"lightvalue","lighttext"}, {"darkvalue","darktext"}, ... }
    ''' </summary>
    Protected Function getClassesValuePairs(ByVal cssStrParam As String, Optional ByVal prependOption As OptionValuePair = Nothing) As OptionValuePair()
        Dim classArrList As New ArrayList
        Dim classArrCnt As Integer
        Dim classResult As New ArrayList
        If (IsNothing(cssStrParam) OrElse cssStrParam.Length <= 0) Then
            GoTo Done
        End If

        Dim startDot, endWord As Integer
        Dim word As String
        Dim dot As String = "."

        ' Names are letters and underscore only, so ".my-class" yields "my", and ".h1" yields
        ' nothing because "h" is one character. Single-character names and repeats are skipped.
        startDot = cssStrParam.IndexOf(dot)
        endWord = findEndOfWord(cssStrParam, startDot + dot.Length)

        While (startDot >= 0) And (endWord < cssStrParam.Length)
            If endWord >= 0 AndAlso endWord < cssStrParam.Length Then
                word = cssStrParam.Substring(startDot + dot.Length, endWord - (startDot + dot.Length)).Trim
                ' Add to class list, but don't add duplicates
                If word.Length > 1 AndAlso Not classArrList.Contains(word) Then
                    classArrList.Add(word)
                End If
                startDot = cssStrParam.IndexOf(dot, endWord + 1)
                endWord = findEndOfWord(cssStrParam, startDot + dot.Length)
            End If

            ' Sorted with the default comparer, and the prepended option is inserted ahead of the
            ' sorted names afterwards.
            classArrList.Sort()
        End While

Done:
        For classArrCnt = 0 To classArrList.Count - 1
            ' Each name serves as both the value and the display text.
            classResult.Add(New OptionValuePair(CType(classArrList(classArrCnt), String), CType(classArrList(classArrCnt), String)))
        Next

        If Not IsNothing(prependOption) Then
            classResult.Insert(0, prependOption)
        End If

        Return CType(classResult.ToArray(GetType(OptionValuePair)), OptionValuePair())
    End Function

    Protected Function isValidClassNameChar(ByVal currentchar As Char) As Boolean
        Select Case currentchar
            Case "a"c To "z"c, "A"c To "Z"c, "_"c
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Returns the index of the first non-name character at or after startIndex; for example 4 for
    ''' "x.ab c" from 2. If fewer than two characters remain, startIndex comes back unchanged.
    ''' </summary>
    Protected Function findEndOfWord(ByVal cssStrParam As String, ByVal startIndex As Integer) As Integer
        Dim charIndex As Integer
        charIndex = startIndex
        If IsNothing(cssStrParam) OrElse cssStrParam.Length <= startIndex + 1 Then
            Return charIndex
        End If

        Dim done As Boolean
        done = False
        While ((charIndex >= 0) AndAlso _
               (charIndex < cssStrParam.Length) AndAlso _
               (Not done) AndAlso _
               (charIndex < cssStrParam.Length))
            done = (Not isValidClassNameChar(cssStrParam.Chars(charIndex)))
            charIndex = charIndex + 1
        End While

        ' The loop advanced one past the stopping character, so step back to keep it out of the
        ' word.
        If done Then
            charIndex = charIndex - 1
        End If

        Return charIndex
    End Function

    ''' <summary>
    ''' Removes blocks, including opening and closing chars, out of the specified string.
    ''' </summary>
    Protected Function removeBlocks(ByVal cssStrParam As String, ByVal openingStr As String, ByVal closingStr As String) As Object
        ' Empty or whitespace-only text or delimiters return the text unchanged.
        If IsNothing(cssStrParam) OrElse cssStrParam.Trim.Length < 1 OrElse _
        IsNothing(openingStr) OrElse openingStr.Trim.Length < 1 OrElse _
        IsNothing(closingStr) OrElse closingStr.Trim.Length < 1 Then
            Return cssStrParam
        End If

        Dim OpeningIndex, ClosingIndex As Integer
        Dim Header As String
        Dim Footer As String

        OpeningIndex = cssStrParam.IndexOf(openingStr)
        ClosingIndex = cssStrParam.IndexOf(closingStr)
        ' Runs while the first closer lies after the first opener. In "a } b { c }" the closer
        ' comes first, so nothing is removed. Each block becomes one space so text on either side
        ' stays apart.
        While (OpeningIndex >= 0) AndAlso (ClosingIndex >= OpeningIndex + openingStr.Length)
            If OpeningIndex > 0 Then
                Header = cssStrParam.Substring(0, OpeningIndex)
            Else
                Header = ""
            End If

            If ClosingIndex < cssStrParam.Length - closingStr.Length Then
                Footer = cssStrParam.Substring(ClosingIndex + closingStr.Length)
            Else
                Footer = ""
            End If

            cssStrParam = Header + " " + Footer

            OpeningIndex = cssStrParam.IndexOf(openingStr)
            ClosingIndex = cssStrParam.IndexOf(closingStr)
        End While

        Return cssStrParam
    End Function

End Class

End Namespace
