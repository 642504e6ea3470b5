Option Strict On

Namespace DesignerUI

Partial Friend Class CustomCodeStep

    ''' <summary>
    ''' The step is left only while its code is valid; otherwise the errors in ErrorList are shown
    ''' on the completed label and the step stays.
    ''' </summary>
    Private Sub CustomCodeStep_ValidateStep(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim message As String = ""
        If Not IsCodeValid Then
            e.Cancel = True
            If ErrorList IsNot Nothing Then
                For Each item As Object In ErrorList
                    message &= Convert.ToString(item) & vbCrLf
                Next
            End If
        End If
        ErrorProviderControl.SetError(CompletedLabelControl, message.TrimEnd())
    End Sub

End Class

End Namespace
