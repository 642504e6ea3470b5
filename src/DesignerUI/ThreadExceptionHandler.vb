' Handles unhandled UI-thread exceptions. It recognizes two known stack-trace patterns and
' replaces the exception with one carrying a clearer message, keeping the original as its inner
' exception. The outer Try with an empty Catch means a failure during this inspection leaves ex as
' last assigned. Only when ErrorReportForm.ShowThreadExceptionDialog returns True is a report form
' built and shown modally.
Imports System.Threading

Namespace DesignerUI
Friend Class ThreadExceptionHandler
    Public Sub New()
    End Sub

    Friend Sub OnThreadException(ByVal sender As System.Object, _
         ByVal t As ThreadExceptionEventArgs)

        Dim ex As System.Exception
        Try

            ex = t.Exception
            ' Both substrings must appear: a GCHandle.Free failure raised from the tab control's
            ' tooltip check.
            If TypeOf ex Is System.InvalidOperationException Then
                Dim s As String = ex.StackTrace
                If s.IndexOf("System.Runtime.InteropServices.GCHandle.Free()") >= 0 Then
                    If s.IndexOf("Crownwood.DotNetMagic.Controls.TabControl.TestForKillingToolTip()") >= 0 Then
                        Try
                            ' Throwing and catching gives the new exception its own stack trace
                            ' before it replaces ex.
                            Throw New System.InvalidOperationException(ex.Message & " This may possibly be caused by certain video cards (e.g. 3dfx voodoo 4500 pci).", ex)
                        Catch e As Exception
                            ex = e
                        End Try
                    End If
                End If
            ElseIf TypeOf ex Is System.ComponentModel.Win32Exception Then
                Dim s As String = ex.StackTrace

                ' A DIB creation failure during ScrollableControl.WndProc is recast as
                ' OutOfMemoryException with advice to close other applications.
                If s.IndexOf("System.Windows.Forms.DibGraphicsBufferManager.CreateCompatibleDIB(") >= 0 Then
                    If s.IndexOf("System.Windows.Forms.ScrollableControl.WndProc(") >= 0 Then
                        Try
                            Throw New System.OutOfMemoryException("Your system appears to be running out of available memory.  Please close any unneeded applications.", ex)
                        Catch e As Exception
                            ex = e
                        End Try
                    End If

                End If
            End If
        Catch
        End Try

        If ErrorReportForm.ShowThreadExceptionDialog(ex) Then
            Dim errDlg As New ErrorReportForm(ex)
            errDlg.ShowDialog()
        End If

    End Sub


End Class
End Namespace
