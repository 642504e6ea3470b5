' Runs an activation form that gathers contact details and a product key, and maps registration
' errors to readable messages. The constructor builds the controls and then attaches focus,
' text-change and click handlers to each input. SetWatermark and ClearWatermark show and remove
' italic hint text in empty controls. Link and button handlers open web pages or help through
' HelpLauncher. The shared properties wrap shared fields, so their values are common to every
' instance of the form.
Imports GalvaVik.Tools
Imports BaseClasses.Utils
Imports System.ServiceProcess

Namespace DesignerUI.Main
Partial Friend Class ProductActivationForm

    '-------------------------------------------------------------------------------------------------------------
    'Shared Properties
    '-------------------------------------------------------------------------------------------------------------
    Friend Shared Property StatusText() As String
        Get
            Return SharedStatusText
        End Get
        Set(ByVal value As String)
            SharedStatusText = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes SharedResources, so a request stored by one form instance is seen by every
    ''' other instance for the life of the process.
    ''' </summary>
    Friend Shared Property CurrentLicenseRequest() As LicenseRequest
        Get
            Return SharedResources
        End Get
        Set(ByVal value As LicenseRequest)
            SharedResources = value
        End Set
    End Property

    ''' <summary>
    ''' Wraps SharedCounter, which starts at 0 and is never reset by any code here.
    ''' </summary>
    Friend Shared Property Counter() As Integer
        Get
            Return SharedCounter
        End Get
        Set(ByVal value As Integer)
            SharedCounter = value
        End Set
    End Property

    '-------------------------------------------------------------------------------------------------------------
    'Data Members
    '-------------------------------------------------------------------------------------------------------------
    Friend CountryCodeHint As String = "country code"
    ''' <summary>
    ''' A hint passed to SetWatermark becomes the control's text. Matching ignores case, so if a
    ''' user types text equal to a hint in any case (for example "PHONE NUMBER"), ClearWatermark
    ''' erases it as if it were the hint.
    ''' </summary>
    Friend AreaCodeHint As String = "area/city code"
    Friend PhoneNumberHint As String = "phone number"
    Friend EmailHint As String = "product key will be sent to this email address"
    Friend EmailedNotice As String = "Product key will be emailed to "
    Friend ProductKeyHint As String = "copy and paste your product key here"
    Friend BuyUrl As String = "http://www.galvavik.example/buy"
    Friend SupportUrl As String = "http://www.galvavik.example/support1"
    Friend StoreName As String = "GalvaVik Store"
    Friend TechnicalSupportName As String = "GalvaVik Technical Support"
    Friend MyAccountName As String = "My Account"

    ''' <summary>
    ''' These backing fields are Friend as well as Shared, so other code in the assembly can change
    ''' them without going through the properties.
    ''' </summary>
    Friend Shared SharedStatusText As String
    Friend Shared SharedResources As LicenseRequest

    ''' <summary>
    ''' Per-instance flag, unlike the shared fields above; each new form starts with False.
    ''' </summary>
    Friend IsRequestPending As Boolean = False

    Friend Shared SharedCounter As Integer = 0

    '-------------------------------------------------------------------------------------------------------------
    'Initialize Form
    '-------------------------------------------------------------------------------------------------------------
    Sub New()
        InitializeComponent()
        ' Must come after InitializeComponent, because the controls it works on are created there.
        InitControls()
        ' The constructor runs once per form, so each handler is attached once. Some other events
        ' use Handles clauses on their methods instead of these AddHandler calls.
        AddHandler KeyDown, AddressOf ProductActivationForm_KeyDown
        AddHandler FormClosed, AddressOf ProductActivationForm_FormClosed
        AddHandler FormClosing, AddressOf ProductActivationForm_FormClosing
        AddHandler Load, AddressOf ProductActivationForm_Load
        AddHandler RequestFreeEvalButton.Click, AddressOf RequestFreeEvalButton_Click
        ' In WinForms, Enter is raised before GotFocus when focus arrives, so the Enter handler
        ' runs before the GotFocus handler on the same control.
        AddHandler EmailAddressTextBox.LostFocus, AddressOf EmailAddressTextBox_LostFocus
        AddHandler EmailAddressTextBox.GotFocus, AddressOf EmailAddressTextBox_GotFocus
        AddHandler EmailAddressTextBox.Enter, AddressOf EmailAddressTextBox_Enter
        AddHandler EmailAddressTextBox.TextChanged, AddressOf EmailAddressTextBox_TextChanged
        AddHandler CompanyTextBox.Enter, AddressOf CompanyTextBox_Enter
        AddHandler CompanyTextBox.TextChanged, AddressOf CompanyTextBox_TextChanged
        AddHandler LastNameTextBox.Enter, AddressOf LastNameTextBox_Enter
        AddHandler LastNameTextBox.TextChanged, AddressOf LastNameTextBox_TextChanged
        AddHandler FirstNameTextBox.Enter, AddressOf FirstNameTextBox_Enter
        AddHandler FirstNameTextBox.TextChanged, AddressOf FirstNameTextBox_TextChanged
        AddHandler ProductKeyCodeTextBox.LostFocus, AddressOf ProductKeyCodeTextBox_LostFocus
        AddHandler ProductKeyCodeTextBox.GotFocus, AddressOf ProductKeyCodeTextBox_GotFocus
        AddHandler ProductKeyCodeTextBox.Enter, AddressOf ProductKeyCodeTextBox_Enter
        AddHandler ProductKeyCodeTextBox.TextChanged, AddressOf ProductKeyCodeTextBox_TextChanged
        AddHandler ApplyProductKeyButton.Click, AddressOf ApplyProductKeyButton_Click
        AddHandler ActivationCodeTextBox.Enter, AddressOf ActivationCodeTextBox_Enter
        AddHandler MyAccountFooterLink.Enter, AddressOf MyAccountFooterLink_Enter
        AddHandler SupportLink.Enter, AddressOf SupportLink_Enter
        AddHandler RequestEvalLink.Enter, AddressOf RequestEvalLink_Enter
        AddHandler AreaCodeTextBox.LostFocus, AddressOf AreaCodeTextBox_LostFocus
        AddHandler AreaCodeTextBox.GotFocus, AddressOf AreaCodeTextBox_GotFocus
        AddHandler AreaCodeTextBox.Enter, AddressOf AreaCodeTextBox_Enter
        AddHandler AreaCodeTextBox.TextChanged, AddressOf AreaCodeTextBox_TextChanged
        AddHandler PhoneTextBox.LostFocus, AddressOf PhoneTextBox_LostFocus
        AddHandler PhoneTextBox.GotFocus, AddressOf PhoneTextBox_GotFocus
        AddHandler PhoneTextBox.Enter, AddressOf PhoneTextBox_Enter
        AddHandler PhoneTextBox.TextChanged, AddressOf PhoneTextBox_TextChanged
        AddHandler CountryCodeComboBox.LostFocus, AddressOf CountryCodeComboBox_LostFocus
        AddHandler CountryCodeComboBox.GotFocus, AddressOf CountryCodeComboBox_GotFocus
        AddHandler CountryCodeComboBox.Enter, AddressOf CountryCodeComboBox_Enter
        AddHandler CountryCodeComboBox.TextChanged, AddressOf CountryCodeComboBox_TextChanged
    End Sub

    ''' <summary>
    ''' Checks run in order and the first match wins. For example, "Trial period HAS EXPIRED"
    ''' lowercases to text containing both "trial" and "has expired", so it gets the expiry message,
    ''' unless it also contains " soap ".
    ''' </summary>
    Private Function HandleRegistrationError(ByVal strError As String) As String
        Dim message As String
        ' The spaces around "soap" mean the word must appear between other words. An error that
        ' starts with "SOAP:" does not match and falls through to the later checks.
        If StringUtils.InvariantLCase(strError).IndexOf(" soap ") >= 0 Then
            ' Only this branch keeps the raw error text. The expiry and clock branches replace it
            ' entirely.
            message = "The error received was: " & strError & vbCrLf & vbCrLf & " This error may happen if your firewall or proxy server is not properly configured for HTTP/SOAP protocols.  Some firewalls have been known to remove SOAP headers.  Please check with your system administrator to see if this may be the case."
        ElseIf StringUtils.InvariantLCase(strError).IndexOf("trial") >= 0 AndAlso StringUtils.InvariantLCase(strError).IndexOf("has expired") >= 0 Then
            message = "The evaluation product key you previously entered has expired.  Once expired, you may not enter another evaluation product key.  Please go to the " & StoreName & " to purchase GalvaVik Designer."
        ElseIf StringUtils.InvariantLCase(strError).IndexOf("clock") >= 0 AndAlso StringUtils.InvariantLCase(strError).IndexOf("rolled back") >= 0 Then
            message = "Your system clock appears to have been modified since the last time GalvaVik Designer checked the validity of your license.  Please update your system clock to the correct current time."
        Else
            ' Any error that matches no pattern is returned unchanged.
            message = strError
        End If
        Return message
    End Function

    Private Sub btnPurchaseLicense_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Writes a trace tag before the buy page opens, so the trace records the click even if
        ' opening the page fails.
        GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Activate:Buy", False)
        HelpLauncher.OpenBuyPage()
    End Sub

    Private Sub SupportLink_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles SupportLink.LinkClicked
        HelpLauncher.OpenTechnicalSupport()
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click
        ' Only writes a trace message; nothing here closes the form.
        GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Activate:Cancel", False)
    End Sub

    Private Sub HelpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpButton.Click
        ' Passes the form itself so HelpLauncher can show the "Activate" topic relative to this
        ' window.
        HelpLauncher.ShowHelpTopic(Me, "Activate")
    End Sub

    Private Sub PrivacyPolicyLink_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles PrivacyPolicyLink.LinkClicked
        HelpLauncher.OpenPrivacyPolicy()
    End Sub

    Private Sub ClearWatermark(ByRef ctrl As Control, ByVal watermarkString As String)
        ' The text is cleared only when it equals the hint, ignoring case, so text the user typed
        ' is kept.
        If StringUtils.InvariantUCase(ctrl.Text).Equals(StringUtils.InvariantUCase(watermarkString)) Then
            ctrl.Text = ""
        End If
        ' The font is reset whether or not the text was cleared, so italic user text also becomes
        ' regular. FontStyle.Regular drops bold and underline too, not just italic.
        Dim currentFont As Font = ctrl.Font
        If currentFont.Italic Then
            Dim newFont As Font = New Font(currentFont, FontStyle.Regular)
            ctrl.Font = newFont
        End If
    End Sub

    ''' <summary>
    ''' Adds the hint only to a control whose text is exactly empty. A single space counts as
    ''' content and gets no hint, and a control already showing the hint is left alone.
    ''' </summary>
    Private Sub SetWatermark(ByRef ctrl As Control, ByVal watermarkString As String)
        If Not StringUtils.InvariantUCase(ctrl.Text).Equals(StringUtils.InvariantUCase(watermarkString)) Then
            If ctrl.Text.Equals("") Then
                Dim currentFont As Font = ctrl.Font
                If Not currentFont.Italic Then
                    ' Builds the italic font before setting the text, so the hint appears italic
                    ' from the start. As in ClearWatermark, any other style bits on the font are
                    ' replaced.
                    Dim newFont As Font = New Font(currentFont, FontStyle.Italic)
                    ctrl.Font = newFont
                End If
                ctrl.Text = watermarkString
            End If
        End If
    End Sub


    Private Sub MyAccountFooterLink_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles MyAccountFooterLink.LinkClicked
        HelpLauncher.OpenMyAccount()
    End Sub

    Private Sub RequestEvalLink_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles RequestEvalLink.LinkClicked
        ' Opens the same buy page as btnPurchaseLicense_Click, but writes no trace message.
        HelpLauncher.OpenBuyPage()
    End Sub


End Class
End Namespace
