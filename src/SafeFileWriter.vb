''' <summary>
''' Wraps StreamWriter together with the path it was opened on, and adds two helpers that save text
''' through designer utilities. Constructing an instance opens the file through StreamWriter,
''' replacing its contents unless append is True. WriteTextFileOutsideProject and WriteTextFileName
''' both ask MigrationHelpers.CheckIfSaveSuccess first. They write with SharedUtils.WriteTextFile
''' only when that check returns True, and neither writes through this object's own stream.
''' </summary>
Friend Class SafeFileWriter
    Inherits System.IO.StreamWriter
    Friend FilePath As String

    Friend Sub New(ByVal targetPath As String)
        MyBase.New(targetPath, False)
        Me.FilePath = targetPath
    End Sub

    Friend Sub New(ByVal targetPath As String, ByVal append As Boolean)
        MyBase.New(targetPath, append)
        Me.FilePath = targetPath
    End Sub

    Friend Shared Function WriteTextFileOutsideProject(ByVal targetPath As String, _
                                        ByVal filecontent As String, Optional ByVal forceWrite As Boolean = False) As Boolean
        Dim fileExists As Boolean = IO.File.Exists(targetPath)

        ' Only replace the file if forceWrite is set to true, or if file content changes.
        If (Not forceWrite) AndAlso fileExists Then
            Dim existingContent As String = GalvaVik.Designer.DesignerUtilities.ToDisplayPath(targetPath)
            If (String.CompareOrdinal(existingContent, filecontent) <> 0) Then
                If (GalvaVik.DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(targetPath, False, False, "saved")) Then
                    GalvaVik.Designer.SharedUtils.WriteTextFile(targetPath, filecontent, False, True)
                    Return True
                Else
                    ' A refused save records the path in AutoSaveFilesList, and the method returns
                    ' False.
                    GalvaVik.Designer.FileRegistry.AutoSaveFilesList.Add(targetPath)
                End If
            End If
        Else
            If (GalvaVik.DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(targetPath, False, False, "saved")) Then
                GalvaVik.Designer.SharedUtils.WriteTextFile(targetPath, filecontent, False, True)
                Return True
            Else
                GalvaVik.Designer.FileRegistry.AutoSaveFilesList.Add(targetPath)
            End If
        End If

        Return False
    End Function

    Friend Function WriteTextFileName(ByVal str As String, ByVal targetPath As String, Optional ByVal err As String = "") As Boolean
        Try
            If (GalvaVik.DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(targetPath, False, True, "saved")) Then
                GalvaVik.Designer.SharedUtils.WriteTextFile(targetPath, str, False, True)
                Return True
            End If
        Catch e As System.Exception
            err = e.Message
        End Try

        Return False

    End Function

End Class
