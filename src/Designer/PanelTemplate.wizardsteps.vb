Imports System.IO
Imports System.Text.RegularExpressions

Namespace Designer

    Partial Public Class PanelTemplate

        Private Shared ReadOnly OrientationPattern As New Regex("ORIENTATION\s*=\s*""([^""]*)""", RegexOptions.IgnoreCase)

        ''' <summary>
        ''' True for a menu template (PanelType Menu or MultiLevelMenu) whose file sets
        ''' ORIENTATION="Horizontal"; a template without that attribute is not horizontal.
        ''' </summary>
        Public ReadOnly Property IsHorizontalMenu() As Boolean
            Get
                Dim orientation As String = ""
                If FilePath <> "" AndAlso File.Exists(FilePath) Then
                    Dim found As Match = OrientationPattern.Match(File.ReadAllText(FilePath))
                    If found.Success Then orientation = found.Groups(1).Value
                End If
                Return DesignTemplateHelper.IsHorizontalMenu(PanelType, orientation)
            End Get
        End Property

    End Class

End Namespace
