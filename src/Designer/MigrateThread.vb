Namespace Designer
Public Class MigrateThread
    Inherits BaseProcessingThread

    Private _appPath As String

    Public Sub New(ByVal appPath As String)
        _appPath = appPath
    End Sub

    ''' <summary>
    ''' Success is raised only after MigrateApplication returns. Any exception is reported as
    ''' failure through the done event.
    ''' </summary>
    Protected Overrides Sub Process()
        Try
            Dim reloader As New MigrationUtils(_appPath, MessageDelegate)
            reloader.MigrateApplication()
            MyBase.RaiseDoneEvent(New BaseProcessingThreadEventArgs(True, Nothing))
        Catch ex As Exception
            MyBase.RaiseDoneEvent(New BaseProcessingThreadEventArgs(False, ex))
        End Try
    End Sub
End Class
End Namespace
