Imports System.IO

Namespace Designer

    ''' <summary>
    ''' The files of a page or control: its layout (.html), the component definition with its
    ''' bindings beside it (.xml), and the generated page (.aspx) or control (.ascx) with its
    ''' code-behind.
    ''' </summary>
    Friend NotInheritable Class FileManager

        Private Sub New()
        End Sub

        ''' <summary>The bindings (component definition) file of a layout.</summary>
        Friend Shared Function GetCBFFilePath(ByVal layoutPath As String) As String
            Return Path.ChangeExtension(layoutPath, ".xml")
        End Function

        ''' <summary>The generated page or control of a layout; Nothing when neither exists.</summary>
        Friend Shared Function GetGenFilePath(ByVal layoutPath As String) As String
            For Each extension As String In New String() {".aspx", ".ascx"}
                Dim candidate As String = Path.ChangeExtension(layoutPath, extension)
                If File.Exists(candidate) Then Return candidate
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Deletes the layout, its bindings file, and the generated page or control with its
        ''' code-behind (either language). Missing files are skipped.
        ''' </summary>
        Friend Shared Sub DeletePage(ByVal layoutPath As String)
            Dim files As New List(Of String)
            files.Add(layoutPath)
            files.Add(GetCBFFilePath(layoutPath))
            Dim generated As String = GetGenFilePath(layoutPath)
            If generated IsNot Nothing Then
                files.Add(generated)
                files.Add(generated & ".vb")
                files.Add(generated & ".cs")
            End If
            For Each file As String In files
                If IO.File.Exists(file) Then
                    IO.File.SetAttributes(file, FileAttributes.Normal)
                    IO.File.Delete(file)
                End If
            Next
        End Sub

    End Class

    ''' <summary>The files written during this session that the next save must include.</summary>
    Partial Friend Class FileRegistry

        Private Sub New()
        End Sub

        Private Shared ReadOnly _autoSaveFiles As New ArrayList()

        Friend Shared ReadOnly Property AutoSaveFilesList() As ArrayList
            Get
                Return _autoSaveFiles
            End Get
        End Property

    End Class

    ''' <summary>Yes / No choices shown in a property grid.</summary>
    Friend Enum BoolEnum
        [True]
        [False]
    End Enum

End Namespace
