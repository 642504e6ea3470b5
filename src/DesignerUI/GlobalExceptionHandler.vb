' Handles exceptions from the UI thread in the ThreadExceptionEventArgs form used by
' Application.ThreadException. Two recognised stack-trace patterns are replaced by an exception
' with a clearer message that wraps the original. GlobalErrorDialog then decides whether a dialog
' is shown.
Option Strict On
Option Explicit On 


Namespace DesignerUI

Public Class GlobalExceptionHandler

    Public Sub OnThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        Dim exceptionGotcha As Exception

        ' Any error while inspecting the trace is thrown away, so the exception as found so far
        ' still reaches the dialog check.
        Try
            exceptionGotcha = e.Exception

            ' Check for graphical oddities caused by some accelerated video cards
            If TypeOf exceptionGotcha Is InvalidOperationException Then
                Dim trace As String = exceptionGotcha.StackTrace


                ' Both frames must appear: GCHandle.Free called from a tab control's tooltip code.
                If trace.IndexOf("System.Runtime.InteropServices.GCHandle.Free()") >= 0 Then
                    If trace.IndexOf("Crownwood.DotNetMagic.Controls.TabControl.TestForKillingToolTip()") >= 0 Then
                        ' Throwing and catching at once gives the replacement its own stack trace,
                        ' with the original kept as InnerException.
                        Try
                            Throw New InvalidOperationException(exceptionGotcha.Message & " This may possibly be caused by certain video cards (e.g. 3dfx voodoo 4500 pci).", exceptionGotcha)
                        Catch exceptionProblem As Exception
                            exceptionGotcha = exceptionProblem
                        End Try
                    End If
                End If

            ElseIf TypeOf exceptionGotcha Is System.ComponentModel.Win32Exception Then
                Dim trace As String = exceptionGotcha.StackTrace

                ' Check for low memory issues
                Dim lowMemoryTrace1Index As Integer = trace.IndexOf("System.Windows.Forms.DibGraphicsBufferManager.CreateCompatibleDIB(")
                ' A Win32Exception is treated as low memory only when both a DIB buffer allocation
                ' and ScrollableControl.WndProc appear in its trace.
                If lowMemoryTrace1Index >= 0 Then
                    Dim lowMemoryTrace2Index As Integer = trace.IndexOf("System.Windows.Forms.ScrollableControl.WndProc(")
                    If lowMemoryTrace2Index >= 0 Then
                        Try
                            Throw New OutOfMemoryException("Your system appears to be running out of available memory.  Please close any unneeded applications.", exceptionGotcha)
                        Catch exceptionProblem As Exception
                            exceptionGotcha = exceptionProblem
                        End Try
                    End If
                End If
            End If
        Catch ' Throw away this exception
        End Try

        ' Determine if we need the exception dialog
        If GlobalErrorDialog.ExceptionDialogNeeded(exceptionGotcha) Then
            ' Display dialog
            Dim errorDialog As New GlobalErrorDialog(exceptionGotcha)
            errorDialog.ShowDialog()
        End If
    End Sub

End Class
End Namespace
