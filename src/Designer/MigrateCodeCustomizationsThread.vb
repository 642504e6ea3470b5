' Runs code-customization migration for an application path on a processing thread. Process builds
' a ProjectUpgrader with the base Context, migrates the given file list, and reports an AppCreator
' carrying success, or failure with the caught exception.
Namespace Designer
Public Class MigrateCodeCustomizationsThread
    Inherits ProcessingThreadBase

    Private _appPath As String, _doMigrate As Boolean, _fileList As ArrayList

    Public Sub New(ByVal appPath As String, ByVal fileList As ArrayList, ByVal doMigrate As Boolean)
        _appPath = appPath
        _doMigrate = doMigrate
        _fileList = fileList
    End Sub

    Protected Overrides Sub Process()
        Try
            Dim reloader As New ProjectUpgrader(_appPath, Context)
            reloader.MigrateCodeCustomizations(_fileList, _doMigrate)
            MyBase.RaiseItemProcessed(New AppCreator(True, Nothing))
        Catch ex As Exception
            MyBase.RaiseItemProcessed(New AppCreator(False, ex))
        End Try
    End Sub
End Class
End Namespace
