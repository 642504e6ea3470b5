Imports GalvaVik.Designer.Licensing
Imports GalvaVik.Licensing
Imports BaseClasses.Utils

Namespace DesignerUI.Main
''' <summary>
''' The activation dialog's start-up, its hint texts and default buttons, and its two requests:
''' step one asks the activation server for a free evaluation (the product key is e-mailed), step
''' two applies a product key. Refusals are shown through HandleRegistrationError; a refusal because
''' the evaluation has expired closes the dialog with Ignore, which HelpLauncher.CheckEvaluationStatus
''' reports as the end of the evaluation. Only a granted activation closes it with OK.
''' </summary>
Partial Friend Class ProductActivationForm

    ''' <summary>
    ''' Caption of every message box the dialog shows, so refusals and the granted-activation
    ''' message carry the same title.
    ''' </summary>
    Private Const DialogTitle As String = "GalvaVik Designer Activation"

    '-------------------------------------------------------------------------------------------------------------
    'Initialisation
    '-------------------------------------------------------------------------------------------------------------
    Private Sub InitControls()
        ' KeyPreview lets the form's KeyDown handler see F1 and Escape before the focused field
        ' does.
        KeyPreview = True
        ' Clicking this button, or pressing Escape (which KeyDown routes through it), ends the
        ' dialog with Cancel.
        CancelButton.DialogResult = DialogResult.Cancel
        TechnicalSupportLink.Text = TechnicalSupportName
        MyAccountLink.Text = MyAccountName
        ' Each hint set here must be the same string later passed to FieldText and RequireField
        ' for that field, because a field whose text equals its hint is read as empty.
        SetWatermark(CType(CountryCodeComboBox, Control), CountryCodeHint)
        SetWatermark(CType(AreaCodeTextBox, Control), AreaCodeHint)
        SetWatermark(CType(PhoneTextBox, Control), PhoneNumberHint)
        SetWatermark(CType(EmailAddressTextBox, Control), EmailHint)
        SetWatermark(CType(ProductKeyCodeTextBox, Control), ProductKeyHint)
        ' A product key has to be pasted before it can be applied.
        ApplyProductKeyButton.Enabled = False
    End Sub

    Private Sub ProductActivationForm_Load(ByVal sender As Object, ByVal e As EventArgs)
        VersionLabel.Text = "Version " & GalvaVik.Designer.SharedUtils.GetVersionMajorMinorBuild()
        ' A key requested from an earlier dialog is on its way: say where it was sent.
        If Not IsNothing(StatusText) AndAlso StatusText.Length > 0 Then
            ' StatusText is cleared only when the dialog closes with OK, so after a Cancel or
            ' Ignore it still holds the notice from a successful evaluation request.
            CheckMailFolderLabel.Text = StatusText
        End If
        ' Enter starts out requesting the evaluation; the field Enter handlers below move the
        ' default button as focus changes.
        AcceptButton = RequestFreeEvalButton
    End Sub

    Private Sub ProductActivationForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.F1 Then
            ' Both keys are marked handled so the focused field does not act on them too; Escape
            ' goes through the Cancel button so it closes the dialog the same way a click does.
            HelpButton.PerformClick()
            e.Handled = True
        ElseIf e.KeyCode = Keys.Escape Then
            CancelButton.PerformClick()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The dialog stays open while a request to the activation server is under way.
    ''' </summary>
    Private Sub ProductActivationForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        ' IsRequestPending is set by BeginRequest and cleared by EndRequest in a Finally block, so
        ' closing is blocked only while ActivateTrial or Activate is actually running.
        If IsRequestPending Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Once a product key is applied, the note about the e-mailed key no longer applies.
    ''' </summary>
    Private Sub ProductActivationForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        If DialogResult = DialogResult.OK Then
            StatusText = Nothing
        End If
    End Sub

    '-------------------------------------------------------------------------------------------------------------
    'Step one: request a free evaluation
    '-------------------------------------------------------------------------------------------------------------
    Private Sub RequestFreeEvalButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' A second click during a running request is ignored; the buttons are also disabled then.
        If IsRequestPending Then Return
        ValidationErrorProvider.Clear()
        ' And, not AndAlso, calls RequireField on every field even after one fails, so all empty
        ' fields are marked at once; e.g. with first name and company empty, both get a mark and
        ' valid ends False.
        Dim valid As Boolean = RequireField(FirstNameTextBox, "", "Please enter your first name.")
        valid = RequireField(LastNameTextBox, "", "Please enter your last name.") And valid
        valid = RequireField(CompanyTextBox, "", "Please enter your company.") And valid
        valid = RequireField(EmailAddressTextBox, EmailHint, "Please enter the email address the product key is sent to.") And valid
        valid = RequireField(PhoneTextBox, PhoneNumberHint, "Please enter your phone number.") And valid
        ' The @ check runs only when every required field is filled; IndexOf <= 0 rejects both a
        ' missing @ (-1) and a leading one (0): "@x" gives 0 and is refused, "a@x" gives 1 and
        ' passes.
        If valid AndAlso FieldText(EmailAddressTextBox, EmailHint).IndexOf("@") <= 0 Then
            ValidationErrorProvider.SetError(EmailAddressTextBox, "Please enter a valid email address.")
            valid = False
        End If
        If Not valid Then Return

        ' Read before the request so the notice names the address the key goes to.
        Dim email As String = FieldText(EmailAddressTextBox, EmailHint)
        ' rc and failure stay Nothing unless the call returns or throws; the test after the Try
        ' tells apart an exception, a missing result and a refusal.
        Dim rc As ActivationReturnCode2 = Nothing
        Dim failure As String = Nothing
        ' BeginRequest sits outside the Try and EndRequest in Finally, so the buttons and cursor
        ' are restored even when the call throws.
        BeginRequest()
        Try
            ' The evaluation request carries no serial number or activation key, only the contact
            ' fields.
            rc = ActivationClient.ActivateTrial(BuildLicenseInformation(Nothing, Nothing))
        Catch ex As Exception
            failure = ex.Message
        Finally
            EndRequest()
        End Try

        ' On success the key is e-mailed, so the notice is kept in StatusText, shown, and focus
        ' moves to the key field for step two.
        If IsNothing(failure) AndAlso Not IsNothing(rc) AndAlso rc.Success Then
            StatusText = EmailedNotice & email & "."
            CheckMailFolderLabel.Text = StatusText
            ProductKeyCodeTextBox.Focus()
        Else
            ' An exception's message wins; otherwise RequestMessage gives the server's message or
            ' a fixed text when there is none.
            If IsNothing(failure) Then failure = RequestMessage(rc)
            ShowRegistrationError(failure)
        End If
    End Sub

    '-------------------------------------------------------------------------------------------------------------
    'Step two: apply the product key
    '-------------------------------------------------------------------------------------------------------------
    Private Sub ApplyProductKeyButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If IsRequestPending Then Return
        ValidationErrorProvider.Clear()
        ' Only the key is required in step two; the activation code is passed trimmed even when
        ' empty.
        If Not RequireField(ProductKeyCodeTextBox, ProductKeyHint, "Please paste the product key you received.") Then Return

        Dim licInfo As LicenseInformation = BuildLicenseInformation( _
            FieldText(ProductKeyCodeTextBox, ProductKeyHint), ActivationCodeTextBox.Text.Trim())
        Dim rc As ActivationReturnCode2 = Nothing
        Dim failure As String = Nothing
        ' Counter is raised before every Activate call, including calls that then fail, so each
        ' attempt passes a new value.
        Counter += 1
        BeginRequest()
        Try
            rc = ActivationClient.Activate(licInfo, Counter)
        Catch ex As Exception
            failure = ex.Message
        Finally
            EndRequest()
        End Try

        If IsNothing(failure) AndAlso Not IsNothing(rc) AndAlso rc.Success Then
            ' This is the only place OK is set; setting DialogResult closes a form shown as a
            ' dialog, and FormClosed then clears StatusText.
            MessageBox.Show(Me, rc.Message, DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            DialogResult = DialogResult.OK
        Else
            If IsNothing(failure) Then failure = RequestMessage(rc)
            ShowRegistrationError(failure)
        End If
    End Sub

    Private Sub TechnicalSupportLink_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles TechnicalSupportLink.LinkClicked
        HelpLauncher.OpenTechnicalSupport()
    End Sub

    Private Sub MyAccountLink_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles MyAccountLink.LinkClicked
        HelpLauncher.OpenMyAccount()
    End Sub

    '-------------------------------------------------------------------------------------------------------------
    'Requests and their errors
    '-------------------------------------------------------------------------------------------------------------
    Private Function BuildLicenseInformation(ByVal serialNumber As String, ByVal activationKey As String) As LicenseInformation
        ' The third argument is always Nothing; every contact field goes through FieldText, so a
        ' field still showing its hint is sent as an empty string.
        Return New LicenseInformation(serialNumber, activationKey, Nothing, _
            FieldText(FirstNameTextBox, ""), FieldText(LastNameTextBox, ""), FieldText(CompanyTextBox, ""), _
            FieldText(CountryCodeComboBox, CountryCodeHint), FieldText(AreaCodeTextBox, AreaCodeHint), _
            FieldText(PhoneTextBox, PhoneNumberHint), FieldText(EmailAddressTextBox, EmailHint))
    End Function

    Private Sub BeginRequest()
        ' Both buttons are disabled and the form's cursor changed so no second request can start;
        ' FormClosing reads the flag to keep the dialog open.
        IsRequestPending = True
        RequestFreeEvalButton.Enabled = False
        ApplyProductKeyButton.Enabled = False
        Cursor = Cursors.WaitCursor
    End Sub

    Private Sub EndRequest()
        IsRequestPending = False
        Cursor = Cursors.Default
        RequestFreeEvalButton.Enabled = True
        ' The request button always comes back, the apply button only if a key is present, the
        ' same rule ProductKeyCodeTextBox_TextChanged keeps.
        ApplyProductKeyButton.Enabled = FieldText(ProductKeyCodeTextBox, ProductKeyHint).Length > 0
    End Sub

    Private Shared Function RequestMessage(ByVal rc As ActivationReturnCode2) As String
        ' A missing result, missing message or empty message all fall back to the fixed text, so
        ' the error box is never blank.
        If IsNothing(rc) OrElse IsNothing(rc.Message) OrElse rc.Message.Length = 0 Then
            Return "The activation server did not accept the request."
        End If
        Return rc.Message
    End Function

    ''' <summary>
    ''' Shows a refusal in friendly words. A refusal because the evaluation has expired ends the
    ''' dialog with Ignore; any other leaves it open for another try or Cancel.
    ''' </summary>
    Private Sub ShowRegistrationError(ByVal strError As String)
        ' The user sees HandleRegistrationError's wording; the expiry test below works on the raw
        ' text.
        MessageBox.Show(Me, HandleRegistrationError(strError), DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Dim lowered As String = StringUtils.InvariantLCase(strError)
        ' Matching is on lower-cased text and both phrases are searched separately, so "Your Trial
        ' Has Expired" ends the dialog with Ignore, while "Key has expired" leaves it open.
        If lowered.IndexOf("trial") >= 0 AndAlso lowered.IndexOf("has expired") >= 0 Then
            DialogResult = DialogResult.Ignore
        End If
    End Sub

    ''' <summary>
    ''' The field's text without its hint; marks the field when it is empty.
    ''' </summary>
    Private Function RequireField(ByVal ctrl As Control, ByVal watermarkString As String, ByVal message As String) As Boolean
        If FieldText(ctrl, watermarkString).Length = 0 Then
            ' The mark stays until FieldChanged clears it on the next edit, or the next click
            ' clears all marks.
            ValidationErrorProvider.SetError(ctrl, message)
            Return False
        End If
        Return True
    End Function

    Private Shared Function FieldText(ByVal ctrl As Control, ByVal watermarkString As String) As String
        ' The text is trimmed and compared without regard to case, so the hint in other case with
        ' spaces around still reads as "". An empty watermarkString turns the check off, as for
        ' the name and company fields.
        Dim text As String = ctrl.Text.Trim()
        If watermarkString.Length > 0 AndAlso StringUtils.InvariantUCase(text).Equals(StringUtils.InvariantUCase(watermarkString)) Then
            Return ""
        End If
        Return text
    End Function

    '-------------------------------------------------------------------------------------------------------------
    'Hints, default buttons and field errors
    '-------------------------------------------------------------------------------------------------------------
    ' Entering a field of step one makes Enter request the evaluation; entering a field of step two
    ' makes it apply the key; on a link Enter follows the link.
    Private Sub StepOneField_Enter(ByVal sender As Object)
        AcceptButton = RequestFreeEvalButton
        ' Only text boxes have their text selected; entering the combo box just moves the default
        ' button.
        If TypeOf sender Is TextBox Then CType(sender, TextBox).SelectAll()
    End Sub

    Private Sub StepTwoField_Enter(ByVal sender As Object)
        AcceptButton = ApplyProductKeyButton
        If TypeOf sender Is TextBox Then CType(sender, TextBox).SelectAll()
    End Sub

    Private Sub FieldChanged(ByVal sender As Object)
        ' An empty string removes the field's error mark from the ErrorProvider.
        ValidationErrorProvider.SetError(CType(sender, Control), "")
    End Sub

    Private Sub FirstNameTextBox_Enter(ByVal sender As Object, ByVal e As EventArgs)
        StepOneField_Enter(sender)
    End Sub

    Private Sub FirstNameTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        FieldChanged(sender)
    End Sub

    Private Sub LastNameTextBox_Enter(ByVal sender As Object, ByVal e As EventArgs)
        StepOneField_Enter(sender)
    End Sub

    Private Sub LastNameTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        FieldChanged(sender)
    End Sub

    Private Sub CompanyTextBox_Enter(ByVal sender As Object, ByVal e As EventArgs)
        StepOneField_Enter(sender)
    End Sub

    Private Sub CompanyTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        FieldChanged(sender)
    End Sub

    Private Sub EmailAddressTextBox_Enter(ByVal sender As Object, ByVal e As EventArgs)
        StepOneField_Enter(sender)
    End Sub

    Private Sub EmailAddressTextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        ' The hint is taken away while the field has focus and put back when it leaves; each field
        ' passes the same hint as InitControls.
        ClearWatermark(CType(sender, Control), EmailHint)
    End Sub

    Private Sub EmailAddressTextBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        SetWatermark(CType(sender, Control), EmailHint)
    End Sub

    Private Sub EmailAddressTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        FieldChanged(sender)
    End Sub

    Private Sub CountryCodeComboBox_Enter(ByVal sender As Object, ByVal e As EventArgs)
        StepOneField_Enter(sender)
    End Sub

    Private Sub CountryCodeComboBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        ClearWatermark(CType(sender, Control), CountryCodeHint)
    End Sub

    Private Sub CountryCodeComboBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        SetWatermark(CType(sender, Control), CountryCodeHint)
    End Sub

    Private Sub CountryCodeComboBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        FieldChanged(sender)
    End Sub

    Private Sub AreaCodeTextBox_Enter(ByVal sender As Object, ByVal e As EventArgs)
        StepOneField_Enter(sender)
    End Sub

    Private Sub AreaCodeTextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        ClearWatermark(CType(sender, Control), AreaCodeHint)
    End Sub

    Private Sub AreaCodeTextBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        SetWatermark(CType(sender, Control), AreaCodeHint)
    End Sub

    Private Sub AreaCodeTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        FieldChanged(sender)
    End Sub

    Private Sub PhoneTextBox_Enter(ByVal sender As Object, ByVal e As EventArgs)
        StepOneField_Enter(sender)
    End Sub

    Private Sub PhoneTextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        ClearWatermark(CType(sender, Control), PhoneNumberHint)
    End Sub

    Private Sub PhoneTextBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        SetWatermark(CType(sender, Control), PhoneNumberHint)
    End Sub

    Private Sub PhoneTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        FieldChanged(sender)
    End Sub

    Private Sub ProductKeyCodeTextBox_Enter(ByVal sender As Object, ByVal e As EventArgs)
        StepTwoField_Enter(sender)
    End Sub

    Private Sub ProductKeyCodeTextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        ClearWatermark(CType(sender, Control), ProductKeyHint)
    End Sub

    Private Sub ProductKeyCodeTextBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        SetWatermark(CType(sender, Control), ProductKeyHint)
    End Sub

    Private Sub ProductKeyCodeTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        FieldChanged(sender)
        ' During a request the button stays disabled; EndRequest sets it from the same test once
        ' the request ends.
        If Not IsRequestPending Then
            ApplyProductKeyButton.Enabled = FieldText(ProductKeyCodeTextBox, ProductKeyHint).Length > 0
        End If
    End Sub

    Private Sub ActivationCodeTextBox_Enter(ByVal sender As Object, ByVal e As EventArgs)
        ' The activation code field makes Enter apply the key, but it has no hint and is not
        ' required.
        StepTwoField_Enter(sender)
    End Sub

    Private Sub RequestEvalLink_Enter(ByVal sender As Object, ByVal e As EventArgs)
        ' With no default button while a link has focus, Enter acts on the link instead of sending
        ' a request.
        AcceptButton = Nothing
    End Sub

    Private Sub SupportLink_Enter(ByVal sender As Object, ByVal e As EventArgs)
        AcceptButton = Nothing
    End Sub

    Private Sub MyAccountFooterLink_Enter(ByVal sender As Object, ByVal e As EventArgs)
        AcceptButton = Nothing
    End Sub

End Class
End Namespace
