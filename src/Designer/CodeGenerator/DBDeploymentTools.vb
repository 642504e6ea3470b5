Imports System.Text

Namespace Designer.CodeGenerator

Public Class DBDeploymentTools

    '-------------------------------------------------------------------------------------
    '  Date Added:  2/25/05 
    '-------------------------------------------------------------------------------------
    Public Shared Function pFormat(ByVal tabs As Integer, ByVal line As String, ByVal newLines As Integer) As String
        ' Capacity is sized for the exact result: four spaces per tab, the line, and two
        ' characters per vbCrLf. For example, tabs 2, line "GO" and newLines 1 give 8 + 2 + 2 =
        ' 12. A Nothing line counts as length 0.
        Dim builder As New StringBuilder(4 * tabs + Len(line) + 2 * newLines)
        builder.Append(" "c, 4 * tabs)  ' tabs

        'Adds a newLine to make the file more readable
        builder.Append(line)            ' data
        ' Zero or negative newLines adds no line breaks.
        For i As Integer = 0 To newLines - 1
            builder.Append(vbCrLf)          ' new lines
        Next
        Return builder.ToString
    End Function


    '-------------------------------------------------------------------------------------
    '  Date Added:  11/11/05 
    '-------------------------------------------------------------------------------------
    Public Shared Function lpadZeros(ByVal appendTo As String, ByVal totalSize As Integer) As String
        Dim result = appendTo
        ' One zero for each character appendTo is short of totalSize, so "7" with totalSize 3
        ' becomes "007". Input already as long as totalSize or longer is returned unchanged.
        For i As Integer = appendTo.Length To totalSize - 1
            result = "0" & result
        Next
        Return result
    End Function

    '-------------------------------------------------------------------------------------
    '  Date Added:  4/7/05 
    '-------------------------------------------------------------------------------------
    Public Shared Function replaceCharByString(ByVal original As String, ByVal charToBeReplacedString As Char, ByVal newString As String) As String
        ' Null or empty input returns Nothing, not an empty string.
        If IsNothing(original) OrElse original.Length < 1 Then
            Return Nothing
        End If

        'Replaces the "charToBeReplacedString" by a "?"
        'Then parses the string from the beginning and replaces all "?" by the "newString"

        'replaces "charToBeReplacedString" by "?" - since ? cannot be used in the attribute name
        Dim result As String = original.Replace(charToBeReplacedString, "?")

        'replaces all "?" by "newString"
        Dim index As Integer = result.IndexOf("?")
        ' Any "?" that was already in original is replaced by newString too, because after the
        ' first step it cannot be told apart. The search goes on after the text just put in, so a
        ' newString that holds a "?" is not replaced again.
        While index >= 0
            If index = result.Length - 1 Then           'last character is a "?"
                result = result.Substring(0, result.Length - 1) & newString
            ElseIf index = 0 Then                       'first character is a "?"
                result = newString & result.Substring(1)
            Else
                result = result.Substring(0, index) & newString & result.Substring(index + 1)
            End If
            index = result.IndexOf("?", index + Len(newString))
        End While

        Return result
    End Function

    '-------------------------------------------------------------------------------------
    '  Date Added:  3/2/05 
    '-------------------------------------------------------------------------------------
    Public Shared Function parseCommaSeperated(ByVal commaSeperated As String) As String()
        ' Empty fields are kept and items are not trimmed, so "a, b" gives "a" and " b".
        Return commaSeperated.Split(",")
    End Function

    '-------------------------------------------------------------------------------------
    '  Date Added:  3/3/05 
    '-------------------------------------------------------------------------------------
    Public Shared Function getLogDir(ByVal inputDir As String) As String
        ' Nothing passes straight through. An empty string is returned as "".
        If IsNothing(inputDir) Then
            Return Nothing
        End If
        Dim outputDir As String = inputDir
        ' Only one trailing separator is removed, so "C:\logs\\" becomes "C:\logs\".
        If inputDir.EndsWith("/") Or inputDir.EndsWith("\") Then   'strip off last / or \
            outputDir = inputDir.Substring(0, inputDir.Length - 1)
        End If
        Return outputDir
    End Function

    '-------------------------------------------------------------------------------------
    '  Name:	      SplitString
    '  Date Added:  5/27/05 
    '-------------------------------------------------------------------------------------
    Public Shared Function SplitString(ByVal inputStr As String, ByVal limit As Integer, _
                          ByVal breakOnString As String, _
                          ByVal stripTrailingString As String, _
                          ByVal variablePrefix As String, ByRef variableArray As ArrayList) As ArrayList
        ' Cuts inputStr into chunks of at most limit characters, ending each one just after the
        ' last breakOnString it contains. For example, "ab,cdefgh,ij" with limit 8 and "," gives
        ' "ab,", "cdefgh," and "ij". Each chunk also adds one name to variableArray, which is
        ' appended to and never cleared.
        Dim lines As New ArrayList
        Dim segmentLength, nextIndex As Integer, newLine As String
        Dim index As Integer = 0
        Dim counter As Integer = 1
        ' Empty input returns an empty list and adds no names.
        While index < inputStr.Length
            segmentLength = Math.Min(limit, inputStr.Length - index)        'default segment length 
            newLine = inputStr.Substring(index, segmentLength)              'default length

            ' The final chunk is never cut at breakOnString, since it already reaches the end of
            ' the input.
            If (index + segmentLength < inputStr.Length) And Not IsNothing(breakOnString) Then
                nextIndex = newLine.LastIndexOf(breakOnString)
                ' A match at position 0 is ignored and the full limit-length chunk is kept.
                If nextIndex > 0 Then
                    newLine = newLine.Substring(0, nextIndex + breakOnString.Length)
                    segmentLength = newLine.Length
                End If
            End If

            ' TrimEnd removes any trailing run of those characters, so "x;;" with ";" becomes "x".
            ' segmentLength was set before the trim, so the removed characters are dropped, not
            ' carried into the next chunk.
            If Not IsNothing(stripTrailingString) AndAlso newLine.EndsWith(stripTrailingString) Then
                newLine = newLine.TrimEnd(stripTrailingString.ToCharArray)
            End If
            lines.Add(newLine)
            index = index + segmentLength

            ' Names get a counter only when the input is longer than limit: "v1", "v2", and so on.
            ' Otherwise every name is just the prefix.
            variableArray.Add(CStr(variablePrefix & IIf(inputStr.Length > limit, CStr(counter), "")))
            counter = counter + 1
        End While
        Return lines
    End Function

End Class

End Namespace
