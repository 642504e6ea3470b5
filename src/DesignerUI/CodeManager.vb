Imports System.IO

Namespace DesignerUI

    ''' <summary>
    ''' Hands out parsed code: the files the wizards and lenses read are parsed once and kept
    ''' (by full path) until flushed or changed on disk.
    ''' </summary>
    Friend Class CodeManager

        Private Shared ReadOnly _parsedFiles As New Hashtable(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly _readTimes As New Hashtable(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' The parsed file, Nothing when it does not exist. With reloadIfChanged a file written
        ''' since it was parsed is parsed again. A .cs file is read as C#, any other as Visual Basic.
        ''' </summary>
        Friend Shared Function GetParsedFile(ByVal filePath As String, ByVal reloadIfChanged As Boolean) As CodeParser
            If filePath = "" OrElse Not File.Exists(filePath) Then Return Nothing
            Dim key As String = Path.GetFullPath(filePath)
            Dim written As DateTime = File.GetLastWriteTimeUtc(key)
            SyncLock _parsedFiles
                Dim parsed As CodeParser = CType(_parsedFiles(key), CodeParser)
                If parsed Is Nothing OrElse (reloadIfChanged AndAlso CDate(_readTimes(key)) <> written) Then
                    parsed = New CodeParser(File.ReadAllText(key), filePath, String.Equals(Path.GetExtension(key), ".cs", StringComparison.OrdinalIgnoreCase))
                    _parsedFiles(key) = parsed
                    _readTimes(key) = written
                End If
                Return parsed
            End SyncLock
        End Function

        ''' <summary>
        ''' A piece of code that stands in no file, read as C# when it has braces and no Visual
        ''' Basic block ends (End Sub, End Function, End Class, End If ...), else as Visual Basic.
        ''' </summary>
        Friend Shared Function GetParsedString(ByVal code As String) As CodeParser
            Dim text As String = If(code, "")
            Dim isCSharp As Boolean = text.Contains("{") AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(text, "^\s*End\s+(Sub|Function|Class|Module|If|Property|Region)\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Multiline)
            Return New CodeParser(text, "", isCSharp)
        End Function

        ''' <summary>Forgets a parsed file, so the next GetParsedFile reads it again.</summary>
        Friend Shared Sub FlushOne(ByVal filePath As String)
            If filePath = "" Then Return
            Dim key As String = Path.GetFullPath(filePath)
            SyncLock _parsedFiles
                _parsedFiles.Remove(key)
                _readTimes.Remove(key)
            End SyncLock
        End Sub

    End Class

End Namespace
