Namespace DesignerUI.Main
Partial Friend Class ActivationDialog

    ''' <summary>
    ''' Words the dialog for its mode and shows the error that led to it (hidden when there is none).
    ''' Online answers Yes, Offline No, Cancel Cancel.
    ''' </summary>
    Private Sub ConfigureMode(ByVal mode As ActivationDialog.DialogMode, ByVal message As String)
        CurrentMode = mode
        ErrorMessage = message

        Dim action As String
        ' Every mode other than TrialRequest and Deactivate is worded as activation.
        Select Case mode
            Case DialogMode.TrialRequest
                Text = "Request Evaluation"
                action = "request your evaluation license"
            Case DialogMode.Deactivate
                Text = "Deactivate GalvaVik Designer"
                action = "deactivate your license"
            Case Else
                Text = "Activate GalvaVik Designer"
                action = "activate your license"
        End Select

        lblErrorMessage.Text = message
        ' The label is hidden when the message is Nothing or empty. IsNothing is tested first, so
        ' Length is never read on Nothing.
        lblErrorMessage.Visible = Not IsNothing(message) AndAlso message.Length > 0
        InstructionsLabel.Text = "Choose how to " & action & ":"
        lblOption1.Text = "Option 1: Online"
        lblOption1Instructions.Text = "Send the request to the activation server over the internet."
        Option2Label.Text = "Option 2: Offline"
        Option2InstructionsLabel.Text = "Complete the request from a computer that can reach the activation server."

        ' The caller tells the three routes apart only by these results.
        btnOnline.DialogResult = DialogResult.Yes
        btnOffline.DialogResult = DialogResult.No
        btnCancel.DialogResult = DialogResult.Cancel
        ' Enter presses Online and Escape presses Cancel.
        AcceptButton = btnOnline
        CancelButton = btnCancel
    End Sub

End Class
End Namespace
