' Shared string helpers for generated code: indentation with trailing newlines, zero padding,
' character replacement, comma splitting, trailing-slash removal and chunking of long strings.
Imports System.Text
Namespace Designer.CodeGenerator
Class TextUtils

    ''' <summary>
    ''' Gives four spaces per level, then the prefix, then multipleLines CRLF pairs. For example,
    ''' (2, "x", 1) gives eight spaces, "x" and one CRLF. indentLevel must not be negative.
    ''' </summary>
    Friend Shared Function IndentWithNewLines(ByVal indentLevel As Integer, ByVal prefix As String, ByVal multipleLines As Integer) As String
        Dim strBuf As StringBuilder = New StringBuilder((4 * indentLevel) + Len(prefix) + (2 * multipleLines))
        strBuf.Append(" "c, 4 * indentLevel)
        strBuf.Append(prefix)
        For i As Integer = 0 To multipleLines - 1
            strBuf.Append(vbCrLf)
        Next
        Return strBuf.ToString
    End Function

    ''' <summary>
    ''' Prepends zeros up to length: ("42", 5) gives "00042". A string already at or beyond length
    ''' is returned unchanged.
    ''' </summary>
    Friend Shared Function PadLeftZeros(ByVal s As String, ByVal length As Integer) As String
        Dim i As Integer
        Dim str As String = s
        For i = s.Length To length - 1
            str = "0" & str
        Next
        Return str
    End Function

    ''' <summary>
    ''' Replaces every subCharacter with newString and returns Nothing for Nothing or empty input.
    ''' Any "?" already in strValue is replaced too, because "?" serves as the placeholder. Example:
    ''' ("a/b", "/"c, "--") gives "a--b".
    ''' </summary>
    Friend Shared Function ReplaceCharWith(ByVal strValue As String, ByVal subCharacter As Char, ByVal newString As String) As String
        If IsNothing(strValue) OrElse strValue.Length < 1 Then Return Nothing
        Dim str As String = strValue.Replace(subCharacter, "?")
        Dim index As Integer = str.IndexOf("?")
        While (index >= 0)
            If index = str.Length - 1 Then
                str = str.Substring(0, str.Length - 1) & newString
            ElseIf index = 0 Then
                str = newString & str.Substring(1)
            Else
                str = str.Substring(0, index) & newString & str.Substring(index + 1)
            End If
            ' The search resumes after the inserted text, so in that example it starts at 1 + 2 =
            ' 3 and finds no further "?".
            index = str.IndexOf("?", index + Len(newString))
        End While
        Return str
    End Function

    ''' <summary>
    ''' Splits on commas with no trimming, keeping empty entries: "a,,b" gives "a", "", "b".
    ''' </summary>
    Friend Shared Function SplitCommaList(ByVal strValue As String) As String()
        Dim str As String = strValue
        Dim arr(0) As Char
        arr(0) = ","c
        Dim strArr() As String = str.Split(arr)
        Return strArr
    End Function

    ''' <summary>
    ''' Removes at most one trailing "/" or "\".
    ''' </summary>
    Friend Shared Function TrimTrailingSlash(ByVal str As String) As String
        If IsNothing(str) Then
            Return Nothing
        End If
        Dim s As String = str
        If str.EndsWith("/") Or str.EndsWith("\") Then
            s = str.Substring(0, str.Length - 1)
        End If
        Return s
    End Function

    ''' <summary>
    ''' Cuts strToParse into pieces of at most maxLength, preferring to end a piece just after the
    ''' last breakString when more text follows. For each piece, preString plus a 1-based counter is
    ''' added to styleCtr, or preString alone when the whole string fits in maxLength. maxLength
    ''' must be positive, or startPos never advances.
    ''' </summary>
    Friend Shared Function SplitIntoChunks(ByVal strToParse As String, _
            ByVal maxLength As Integer, ByVal breakString As String, _
            ByVal removeString As String, ByVal preString As String, _
            ByRef styleCtr As ArrayList) As ArrayList
        Dim strPart As String
        Dim strList As New ArrayList()
        Dim startPos, stopPos, textLength As Integer

        startPos = 0
        textLength = 1

        While startPos < strToParse.Length
            Dim breakStringIndex As Integer

            stopPos = Math.Min(maxLength, strToParse.Length - startPos)
            strPart = strToParse.Substring(startPos, stopPos)

            'Make sure we will not trim a style element in the middle.
            If startPos + stopPos < strToParse.Length AndAlso Not IsNothing(breakString) Then
                ' Example with maxLength 5 and breakString ";": "aaa;bbb;cc" gives "aaa;", "bbb;",
                ' "cc", and styleCtr gets the counters 1, 2, 3.
                breakStringIndex = strPart.LastIndexOf(breakString)
                If breakStringIndex > 0 Then
                    strPart = strPart.Substring(0, breakStringIndex + breakString.Length)
                    stopPos = strPart.Length
                End If
            End If

            ' TrimEnd removes every trailing character found in removeString, not just one copy of
            ' it. startPos still advances by the untrimmed length, so the removed characters are
            ' dropped from the output.
            If (Not IsNothing(removeString) AndAlso strPart.EndsWith(removeString)) Then
                strPart = strPart.TrimEnd(removeString.ToCharArray)
            End If

            strList.Add(strPart)
            startPos += stopPos
            styleCtr.Add(CStr(preString & IIf((strToParse.Length > maxLength), CStr(textLength), "")))
            textLength += 1
        End While

        Return strList

    End Function

End Class
End Namespace
