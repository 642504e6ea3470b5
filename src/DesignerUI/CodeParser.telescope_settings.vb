Imports System.Text.RegularExpressions

Namespace DesignerUI

    Partial Public Class CodeParser

        Partial Public Class ClassInfo

            ''' <summary>The type the class inherits (Inherits in Visual Basic, ": Base" in C#); "" when none.</summary>
            Friend BaseTypeName As String = ""

        End Class

        ''' <summary>
        ''' Reads the inherited type of each class: in C# from its header, in Visual Basic from the
        ''' first statement after the header when that is an Inherits statement (blank and comment
        ''' lines before it are passed over).
        ''' </summary>
        Private Sub ReadBaseTypes(ByVal masked As String)
            Dim csharpBase As New Regex("\b(?:class|struct)\s+\w+\s*(?:<[^<>]*>)?\s*:\s*([\w\.]+)")
            Dim vbInherits As New Regex("^\s*Inherits\s+([\w\.]+)", RegexOptions.IgnoreCase)
            For Each info As ClassInfo In _classes
                If info.innerBlock Is Nothing Then Continue For
                If _isCSharp Then
                    Dim m As Match = csharpBase.Match(masked.Substring(info.OuterStart, Math.Max(info.innerBlock.StartPosition - info.OuterStart, 0)))
                    If m.Success Then info.BaseTypeName = m.Groups(1).Value
                    Continue For
                End If
                Dim position As Integer = NextLineStart(info.OuterStart)
                While position < info.innerBlock.EndPosition
                    Dim nextLine As Integer = NextLineStart(position)
                    Dim line As String = masked.Substring(position, nextLine - position)
                    If line.Trim() <> "" Then
                        Dim m As Match = vbInherits.Match(line)
                        If m.Success Then info.BaseTypeName = m.Groups(1).Value
                        Exit While
                    End If
                    position = nextLine
                End While
            Next
        End Sub

    End Class

End Namespace
