Namespace DesignerUI
Partial Friend Class ErrorReportForm

    ''' <summary>The report of one exception: its message, and its stack trace behind the stack trace button.</summary>
    Friend Sub New(ByVal ex As System.Exception)
        Me.New()
        ReportedException = ex
        DetailText = GetDefaultErrorText(ex)
        Me.Text = "GalvaVik Designer"
        HeaderLabelControl.Text = "GalvaVik Designer has encountered an error."
        If Not IsNothing(ex) Then
            ErrorMessageLabelControl.Text = ShortenText(ex.Message)
            StackTraceTextBoxControl.Text = ex.ToString()
        End If
        StackTraceTextBoxControl.Multiline = True
        StackTraceTextBoxControl.ReadOnly = True
        StackTraceTextBoxControl.ScrollBars = ScrollBars.Both
        ShowSendLayout()
    End Sub

    ''' <summary>
    ''' False once the user ticked "Do Not Show Any Errors", or "Do Not Show This Error" on a
    ''' report of the same error.
    ''' </summary>
    Friend Shared Function ShouldReport(ByVal ex As System.Exception) As Boolean
        Return ShouldCatchErrors AndAlso Not SettingsCache.ContainsKey(GetDefaultErrorText(ex))
    End Function

    Friend Shared Function ShowThreadExceptionDialog(ByVal ex As System.Exception) As Boolean
        Return ShouldReport(ex)
    End Function

    ''' <summary>The short form: message and send controls, the stack trace hidden.</summary>
    Private Sub ShowSendLayout()
        UseSendMode = False
        StackTraceTextBoxControl.Visible = False
        StackTraceButtonControl.Text = "Show Details"
        Me.Height = CollapsedHeight
    End Sub

    Private Sub ShowStackTraceLayout()
        UseSendMode = True
        StackTraceTextBoxControl.Visible = True
        StackTraceButtonControl.Text = "Hide Details"
        Me.Height = ExpandedHeight
    End Sub

    Private Sub ErrorReportForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If DoNotShowAnyErrorsCheckBox.Checked Then
            ReportingEnabled = False
        End If
        If DoNotShowThisErrorsCheckBox.Checked Then
            SettingsCache(DetailText) = True
        End If
    End Sub

End Class
End Namespace
