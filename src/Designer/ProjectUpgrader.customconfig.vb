Imports System.IO

Namespace Designer

    Partial Friend Class ProjectUpgrader

        ''' <summary>
        ''' Carries the user's code customizations over from the backups the upgrade left (*.back):
        ''' each backup's code, rewritten for the current base classes, goes into the code file it
        ''' was taken from. Backups with only comments and regions, and backups that map to no code
        ''' file, are left alone; a backup whose code cannot be carried over is left to be moved by
        ''' hand. Without doMigrate this is a scan: nothing is written but its report
        ''' (MigrationCustomCode.txt, what is left to move by hand), and files that could not be
        ''' overwritten are gathered in PendingFiles.
        ''' </summary>
        Friend Sub MigrateCodeCustomizations(ByVal fileList As ArrayList, ByVal doMigrate As Boolean)
            Dim wasDeferring As Boolean = DeferWrites
            DeferWrites = Not doMigrate
            Dim report As New System.Text.StringBuilder()
            Try
                For Each backupPath As String In fileList
                    Dim targetPath As String = GetBackupTargetPath(backupPath)
                    If targetPath Is Nothing OrElse Not File.Exists(backupPath) Then Continue For
                    Dim source As String = File.ReadAllText(backupPath)
                    If IsCommentOnlySource(source) Then Continue For
                    ' A backup whose code cannot be carried over is left to be moved by hand, and
                    ' the report says so.
                    Try
                        WriteFileText(targetPath, RewriteLegacySource(source))
                        LogFileChanged(targetPath)
                    Catch ex As Exception
                        report.AppendLine("The code customizations of " & backupPath & " could not be moved into " & targetPath & " (" & ex.Message & "); move them by hand.")
                    End Try
                Next
                ' The scan's report of what is left to move by hand, which the migration wizard's
                ' Custom Code step shows.
                If Not doMigrate Then
                    File.WriteAllText(ProjectPath & MigrationCustomCodeFileName, report.ToString(), System.Text.Encoding.UTF8)
                End If
            Finally
                DeferWrites = wasDeferring
            End Try
        End Sub

    End Class

End Namespace
