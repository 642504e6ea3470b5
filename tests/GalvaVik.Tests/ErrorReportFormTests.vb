Imports GalvaVik.DesignerUI

Public Class ErrorReportFormTests

    ' The report of the thread exception handler: "Do Not Show This Errors" ticked on a report stops
    ' further reports of that error, and of that error only.
    <Fact>
    Public Sub DoNotShowThisErrorSilencesOnlyThatError()
        Dim shown As New InvalidOperationException("reported once")
        Dim other As New InvalidOperationException("another error")
        Assert.True(ErrorReportForm.ShowThreadExceptionDialog(shown))
        Using report As New ErrorReportForm(shown)
            report.DoNotShowThisErrorsCheckBox.Checked = True
            report.Show()
            report.Close()
        End Using
        Assert.False(ErrorReportForm.ShowThreadExceptionDialog(shown))
        Assert.True(ErrorReportForm.ShouldReport(other))
    End Sub

End Class
