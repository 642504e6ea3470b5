' Stand-in for the SHDocVw interop library (the Internet Explorer browser object and its OLECMDID /
' OLECMDEXECOPT command enums), over the WinForms WebBrowser: ExecWB runs the print commands the
' program sends through the WebBrowser's own print methods.
Namespace SHDocVw

    Public Enum OLECMDID
        OLECMDID_PRINT = 6
        OLECMDID_PRINTPREVIEW = 7
    End Enum

    Public Enum OLECMDEXECOPT
        OLECMDEXECOPT_DODEFAULT = 0
        OLECMDEXECOPT_PROMPTUSER = 1
        OLECMDEXECOPT_DONTPROMPTUSER = 2
    End Enum

    Public Class WebBrowser
        Inherits System.Windows.Forms.WebBrowser

        ''' <summary>Runs a browser command. Printing prompts with the print dialog unless told not to.</summary>
        Public Sub ExecWB(ByVal cmdID As OLECMDID, ByVal cmdexecopt As OLECMDEXECOPT)
            Select Case cmdID
                Case OLECMDID.OLECMDID_PRINT
                    If cmdexecopt = OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER Then
                        Print()
                    Else
                        ShowPrintDialog()
                    End If
                Case OLECMDID.OLECMDID_PRINTPREVIEW
                    ShowPrintPreviewDialog()
                Case Else
                    Throw New NotSupportedException("Browser command " & cmdID.ToString() & " is not supported.")
            End Select
        End Sub

    End Class

End Namespace
