Option Explicit On
Option Strict On

Namespace DesignerUI

Partial Friend Class BackupStep

    ''' <summary>
    ''' Leaving the step makes the backup, once: the chosen folder must pass
    ''' ValidateBackupDirectory and is created when missing; an existing copy of the application
    ''' under it is replaced only when the user agrees (while WarnOverwriteBackupDirectory is set).
    ''' Any refusal or failure keeps the wizard on this step.
    ''' </summary>
    Private Sub BackupStep_ValidateStep(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        SetDefaultAppInfo()
        If BackupDone Then Return

        AllowNext2 = CreateBackupCheck.Checked
        If AllowNext2 Then
            Dim folder As String = BackupDirectoryBox.Text
            If Not ValidateBackupDirectory(folder) Then
                e.Cancel = True
                Return
            End If
            Try
                If Not IO.Directory.Exists(folder) Then IO.Directory.CreateDirectory(folder)
            Catch ex As Exception
                MessageBox.Show("Unable to create folder " & folder & ". " & ex.Message & vbCrLf & vbCrLf & "Please select another backup folder.", "Folder Creation Failed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                e.Cancel = True
                Return
            End Try

            Dim destination As String = IO.Path.Combine(folder, AppShortName)
            If IO.Directory.Exists(destination) Then
                If WarnOverwriteBackupDirectory AndAlso MessageBox.Show("A subfolder named " & AppShortName & " already exists under " & folder & ". Do you want to overwrite it?", "Folder Exists", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> DialogResult.Yes Then
                    e.Cancel = True
                    Return
                End If
                Try
                    IO.Directory.Delete(destination, True)
                Catch ex As Exception
                    MessageBox.Show("Unable to delete folder " & destination & ". " & ex.Message & vbCrLf & vbCrLf & "Please select another backup folder.", "Folder Deletion Failed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    e.Cancel = True
                    Return
                End Try
            End If

            BackupDirectory = destination
            PerformBackup()
        End If

        BackupDone = True
        pCompletedCheck.Visible = True
        CompletedLabel.Visible = True
        NextMessageLabel.Text = "Press Next to continue."
    End Sub

End Class

End Namespace
