' Runs full application migration on a processing thread. Any exception from ProjectUpgrader is
' caught and reported through RaiseItemProcessed as a failed AppCreator, so it does not escape the
' thread.
Namespace Designer
Public Class MigrateThread
    Inherits ProcessingThreadBase

    Private _appPath As String

    Public Sub New(ByVal appPath As String)
        _appPath = appPath
    End Sub

    Protected Overrides Sub Process()
        Try
            Dim reloader As New ProjectUpgrader(_appPath, Context)
            reloader.MigrateApplication()
            MyBase.RaiseItemProcessed(New AppCreator(True, Nothing))
        Catch ex As Exception
            MyBase.RaiseItemProcessed(New AppCreator(False, ex))
        End Try
    End Sub
End Class
End Namespace
