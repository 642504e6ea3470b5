Imports System.IO

Namespace Designer

    Partial Friend Class ComponentTreeScanner

        ''' <summary>
        ''' A file found in a scanned folder: a layout (.html) whose definition (the .xml of the same name)
        ''' lies beside it is generated with that definition; other files (the definition itself, the
        ''' generated .aspx) are no components.
        ''' </summary>
        Private Shared Sub TraverseDirectories(ByVal FileEntry As FileInfo, ByVal parentDirName As String, _
                                         ByRef TopLevelTemplateCDF As CodeGenerator.XslCodeGenerator, _
                                        ByRef Timestamp As DateTime, ByRef ReportStatus As SectionHandler, _
                                        ByRef MessageOnly As BuildProgressForm.IncrementHandler)
            Dim definitionFile As New FileInfo(Path.ChangeExtension(FileEntry.FullName, ".xml"))
            If definitionFile.Exists AndAlso FileEntry.Extension.StartsWith(".htm", StringComparison.OrdinalIgnoreCase) Then
                TraverseDirectories(FileEntry, definitionFile, TopLevelTemplateCDF, Timestamp, ReportStatus, MessageOnly)
            End If
        End Sub

    End Class

End Namespace
