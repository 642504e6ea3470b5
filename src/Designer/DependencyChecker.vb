' Decides whether a generated file must be rebuilt by comparing its last write time with the last
' write time of each template. A missing generated file counts as out of date. Templates that do
' not exist are skipped, so an empty list, or a list in which every template is missing, gives
' False.
Imports System.IO

Namespace Designer
    ''' <summary>
    ''' A utility class that can be used to find out whether a generated file is older than its templates.
    ''' </summary>
    Friend Class DependencyChecker
        Public Enum LanguageType
            VisualBasic
            CSharp
            Asp
            AnsiSql
            Xml
        End Enum

        Friend Shared Function IsOutOfDate(ByVal generatedFilePath As String, ByVal templatePaths As IList) As Boolean
            If Not File.Exists(generatedFilePath) Then
                Return True
            End If

            Dim generatedFileLastWriteTime As DateTime = File.GetLastWriteTime(generatedFilePath)
            Dim templatePath As String = ""

            ' Each item is converted with CStr, so the list must hold strings or values that
            ' convert to strings.
            For Each template As Object In templatePaths
                templatePath = CStr(template)
                If File.Exists(templatePath) Then
                    Dim templateFileLastWriteTime As DateTime = File.GetLastWriteTime(templatePath)
                    ' Only a template written strictly later triggers a rebuild; equal timestamps
                    ' count as up to date.
                    If generatedFileLastWriteTime.CompareTo(templateFileLastWriteTime) < 0 Then
                        Return True
                    End If
                End If
            Next

            Return False
        End Function
    End Class
End Namespace
