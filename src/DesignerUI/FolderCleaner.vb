' Deletes a folder tree for the designer, depth first. HTML pages go through PageFileOperations,
' every remaining file goes through a delete that prompts, then each subfolder is handled, and the
' folder itself goes last if nothing is left in it. A failed page delete, a cancelled prompt or an
' exception returns False and stops the walk. Whatever was not yet reached stays in place.
Imports System.IO

Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI.Editing

Namespace DesignerUI
    Friend Class FolderCleaner

        Private Shared Function DeleteFolder(ByVal path As String) As Boolean


            If Not Directory.Exists(path) Then
                Return True
            End If

            Try
                Dim filenames() As String = Directory.GetFiles(path, "*.html")
                Dim filename As String

                For Each filename In filenames
                    ' Skips a listed file that no longer exists by the time the loop reaches it.
                    If File.Exists(filename) Then
                        If Not PageFileOperations.DeletePage(filename, False) Then
                            Return False
                        End If
                    End If
                Next

                ' The folder is listed again after the page deletions, so only the files still
                ' present get a prompt.
                filenames = Directory.GetFiles(path)
                For Each filename In filenames
                    ' Only Cancel stops the walk. On OK the file's cached copy is dropped from
                    ' DesignerCache, and any other result leaves the file and moves on. VB cases
                    ' do not fall through, so the empty cases do nothing.
                    Select Case MigrationHelpers.DeleteFileWithPrompt(filename, False, True)
                        Case DialogResult.Abort
                        Case DialogResult.Retry
                        Case DialogResult.Ignore
                        Case DialogResult.Yes
                        Case DialogResult.No
                        Case DialogResult.Cancel
                            Return False
                        Case DialogResult.OK
                            DesignerCache.RemoveCachedFile(filename)
                        Case Else
                    End Select
                Next filename

                ' Subfolders are cleaned only after this folder's own files. The first one that
                ' fails stops the rest.
                Dim directoryNames() As String = Directory.GetDirectories(path)
                Dim directoryName As String
                For Each directoryName In directoryNames
                    If Not DeleteFolder(directoryName) Then
                        Return False
                    End If
                Next

                ' Delete the folder only if empty
                If Directory.GetFileSystemEntries(path).Length = 0 Then
                    ' This runs only when nothing was left. A file kept at the prompt keeps this
                    ' folder, yet True is still returned.
                    Directory.Delete(path)
                End If

                Return True

            Catch ex As Exception
                ' After the message the function ends without a Return, so it yields False, the
                ' Boolean default.
                MessageBox.Show("Error while deleting folder " & path & ". " & ex.Message, "Error Deleting Folder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End Function


    End Class
End Namespace
