' Stand-in for Xheo.Licensing (ExtendedLicenseProvider, ExtendedLicense, FailureReportForm), written
' from the program's callers. It holds and grants NO licence: every validation fails, reported in the
' failure form (unless turned off) and, as LicenseManager.Validate asks, by a LicenseException.
Imports System.ComponentModel

Namespace Xheo.Licensing

    ''' <summary>The licence the program would hold. None is ever created by this stand-in.</summary>
    Public MustInherit Class ExtendedLicense
        Inherits License
    End Class

    Public Class ExtendedLicenseProvider
        Inherits LicenseProvider

        Public Overrides Function GetLicense(ByVal context As LicenseContext, ByVal type As Type, ByVal instance As Object, ByVal allowExceptions As Boolean) As License
            Dim reason As String = "No valid licence was found for " & type.FullName & "."
            FailureReportForm.Report(reason)
            If allowExceptions Then
                Throw New LicenseException(type, instance, reason)
            End If
            Return Nothing
        End Function
    End Class

    ''' <summary>Shows why a licence validation failed.</summary>
    Public Class FailureReportForm
        Inherits Form

        ''' <summary>True turns the form off: failures are then only returned or thrown.</summary>
        Public Shared Property DontShowAgain As Boolean

        Friend Sub New(ByVal reason As String)
            Text = "Licence validation failed"
            ClientSize = New Size(420, 120)
            StartPosition = FormStartPosition.CenterScreen
            Dim message As New Label()
            message.Text = reason
            message.SetBounds(12, 12, 396, 60)
            Dim ok As New Button()
            ok.Text = "OK"
            ok.DialogResult = DialogResult.OK
            ok.SetBounds(332, 84, 76, 26)
            Controls.AddRange(New Control() {message, ok})
            AcceptButton = ok
        End Sub

        Friend Shared Sub Report(ByVal reason As String)
            If DontShowAgain Then Return
            Using form As New FailureReportForm(reason)
                form.ShowDialog()
            End Using
        End Sub
    End Class

End Namespace
