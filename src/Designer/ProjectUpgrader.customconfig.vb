Imports System.IO

Namespace Designer

    Partial Friend Class ProjectUpgrader

        ''' <summary>
        ''' Carries the user's code customizations over from the backups the upgrade left (*.back):
        ''' each backup's code, rewritten for the current base classes, goes into the code file it
        ''' was taken from. Backups with only comments and regions, and backups that map to no code
        ''' file, are left alone. Without doMigrate this is a scan: nothing is written, and files
        ''' that could not be overwritten are gathered in PendingFiles.
        ''' </summary>
        Friend Sub MigrateCodeCustomizations(ByVal fileList As ArrayList, ByVal doMigrate As Boolean)
            Dim wasDeferring As Boolean = DeferWrites
            DeferWrites = Not doMigrate
            Try
                For Each backupPath As String In fileList
                    Dim targetPath As String = GetBackupTargetPath(backupPath)
                    If targetPath Is Nothing OrElse Not File.Exists(backupPath) Then Continue For
                    Dim source As String = File.ReadAllText(backupPath)
                    If IsCommentOnlySource(source) Then Continue For
                    WriteFileText(targetPath, RewriteLegacySource(source))
                    LogFileChanged(targetPath)
                Next
            Finally
                DeferWrites = wasDeferring
            End Try
        End Sub

    End Class

End Namespace
