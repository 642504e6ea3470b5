' Backs an error report dialog: it holds the reported exception and its detail text, and builds
' and trims message text. Shared flags switch error catching, debug mode and what the stack-trace
' button shows for every instance at once.
Namespace DesignerUI
Partial Friend Class ErrorReportForm

    Friend DetailText As String
    Friend ReportedException As System.Exception

    Friend Const CollapsedHeight As Integer = 284
    Friend Const ExpandedHeight As Integer = 554

    Friend Shared ReportingEnabled As Boolean = True
    Friend Shared IsDetailedMode As Boolean = False
    Friend Shared IsDebugMode As Boolean = False
    Friend Shared SettingsCache As New Hashtable(3)
    Friend Shared UseSendMode As Boolean = True


    Friend Shared ReadOnly Property ShouldCatchErrors() As Boolean
        Get
            Return ReportingEnabled
        End Get
    End Property

    ''' <summary>
    ''' Puts the message straight before the stack trace with no separator. A missing exception
    ''' gives an empty string, and a missing stack trace gives the message alone.
    ''' </summary>
    Private Shared Function GetDefaultErrorText(ByRef ex As System.Exception) As String
        Dim body As String = ""

        If Not IsNothing(ex) Then
            body = ex.Message

            If Not IsNothing(ex.StackTrace) Then
                body &= ex.StackTrace.ToString()

            End If
        End If

        Return body

    End Function

    Friend Shared Property DebugModeEnabled() As Boolean
        Get
            Return IsDebugMode
        End Get
        Set(ByVal Value As Boolean)
            IsDebugMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Text over 130 characters is cut and marked, so 200 characters become 130 plus "..." (133 in
    ''' all). Exactly 130 characters come back unchanged.
    ''' </summary>
    Private Function ShortenText(ByVal text As String) As String
        Dim maxLength As Integer = 130

        If text.Length > maxLength Then
            Return text.Substring(0, maxLength) & "..."
        End If

        Return text
    End Function

    Private Sub btnStackTrace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StackTraceButtonControl.Click
        ' UseSendMode is shared, so this choice is the same for every open report form.
        If UseSendMode Then
            ShowSendLayout()
        Else
            ShowStackTraceLayout()
        End If
    End Sub

End Class

End Namespace
