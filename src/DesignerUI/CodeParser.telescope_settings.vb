Imports System.Text.RegularExpressions

Namespace DesignerUI

    Partial Public Class CodeParser

        Partial Public Class ClassInfo

            ''' <summary>The type the class's header inherits (Inherits in Visual Basic, ": Base" in C#); "" when none.</summary>
            Friend BaseTypeName As String = ""

        End Class

        ''' <summary>Reads the inherited type of each class from its header.</summary>
        Private Sub ReadBaseTypes(ByVal masked As String)
            Dim inheritsPattern As Regex
            If _isCSharp Then
                inheritsPattern = New Regex("\b(?:class|struct)\s+\w+\s*(?:<[^<>]*>)?\s*:\s*([\w\.]+)")
            Else
                inheritsPattern = New Regex("^\s*Inherits\s+([\w\.]+)", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
            End If
            For Each info As ClassInfo In _classes
                Dim headerEnd As Integer = If(info.innerBlock Is Nothing, info.OuterStart, info.innerBlock.StartPosition)
                Dim m As Match = inheritsPattern.Match(masked.Substring(info.OuterStart, Math.Max(headerEnd - info.OuterStart, 0)))
                If m.Success Then info.BaseTypeName = m.Groups(1).Value
            Next
        End Sub

    End Class

End Namespace
