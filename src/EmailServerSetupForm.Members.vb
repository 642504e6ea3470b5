Imports System.Xml

Partial Class EmailServerSetupForm

    ''' <summary>
    ''' Fills the fields from the application's web.config:
    ''' &lt;system.net&gt;&lt;mailSettings&gt;&lt;smtp from="…"&gt;&lt;network host port userName password
    ''' defaultCredentials enableSsl /&gt;.
    ''' </summary>
    Private Sub EmailServerSetupForm_Load(ByVal sender As Object, ByVal e As EventArgs)
        Dim smtp As XmlElement = CType(DesignerSettings.GetMailSettingsElement("smtp"), XmlElement)
        EmailAddressTextBoxField.Text = smtpServerNodeIdentifierValue("from", smtp)
        Dim network As XmlElement = smtp.Item("network")
        If network IsNot Nothing Then
            HostTextBoxField.Text = smtpServerNodeIdentifierValue("host", network)
            PortNumberTextBoxField.Text = smtpServerNodeIdentifierValue("port", network)
            UserNameTextBoxField.Text = smtpServerNodeIdentifierValue("userName", network)
            PasswordTextBoxField.Text = smtpServerNodeIdentifierValue("password", network)
            SslCheckBoxField.Checked = smtpServerNodeIdentifierValue("enableSsl", network).Equals("true", StringComparison.InvariantCultureIgnoreCase)
            DefaultCredentialsRadioField.Checked = smtpServerNodeIdentifierValue("defaultCredentials", network).Equals("true", StringComparison.InvariantCultureIgnoreCase)
        End If
        BasicAuthenticationRadioField.Checked = Not DefaultCredentialsRadioField.Checked
        DefaultCredentialsRadio_CheckedChanged(sender, e)
    End Sub

    ''' <summary>
    ''' User name and password apply only to basic authentication.
    ''' </summary>
    Private Sub DefaultCredentialsRadio_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        UserNameTextBoxField.Enabled = Not DefaultCredentialsRadioField.Checked
        PasswordTextBoxField.Enabled = Not DefaultCredentialsRadioField.Checked
    End Sub

    ''' <summary>
    ''' The smtp element the fields describe; the credentials are written only for basic
    ''' authentication, port and ssl only when given.
    ''' </summary>
    Private Function BuildSmtpElement() As XmlElement
        Dim smtp As XmlElement = DesignerSettings.CreateElement("smtp")
        If EmailAddressTextBoxField.Text.Trim() <> "" Then smtp.SetAttribute("from", EmailAddressTextBoxField.Text.Trim())
        Dim network As XmlElement = DesignerSettings.CreateElement("network")
        network.SetAttribute("host", HostTextBoxField.Text.Trim())
        If PortNumberTextBoxField.Text.Trim() <> "" Then network.SetAttribute("port", PortNumberTextBoxField.Text.Trim())
        If DefaultCredentialsRadioField.Checked Then
            network.SetAttribute("defaultCredentials", "true")
        Else
            network.SetAttribute("userName", UserNameTextBoxField.Text)
            network.SetAttribute("password", PasswordTextBoxField.Text)
        End If
        If SslCheckBoxField.Checked Then network.SetAttribute("enableSsl", "true")
        smtp.AppendChild(network)
        Return smtp
    End Function

    ''' <summary>
    ''' Stores the mail settings in web.config; the dialog closes with OK once the file is saved.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        DesignerSettings.SetMailSettingsNode("smtp", BuildSmtpElement())
        If DesignerSettings.Save() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Sends a test message from and to the e-mail address through the server as entered, and
    ''' tells whether it went.
    ''' </summary>
    Private Sub TestButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim port As Integer = 25
            If PortNumberTextBoxField.Text.Trim() <> "" Then port = Integer.Parse(PortNumberTextBoxField.Text.Trim())
            Dim client As New System.Net.Mail.SmtpClient(HostTextBoxField.Text.Trim(), port)
            client.EnableSsl = SslCheckBoxField.Checked
            If DefaultCredentialsRadioField.Checked Then
                client.UseDefaultCredentials = True
            Else
                client.Credentials = New System.Net.NetworkCredential(UserNameTextBoxField.Text, PasswordTextBoxField.Text)
            End If
            Dim address As String = EmailAddressTextBoxField.Text.Trim()
            client.Send(address, address, "Test message", "This message tests the e-mail server settings of the application.")
            MessageBox.Show(Me, "The test message was sent to " & address & ".", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(Me, "The test message could not be sent: " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub EmailServerSetupForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As HelpEventArgs)
        GalvaVik.DesignerUI.HelpLauncher.ShowHelpTopic(Me, "EmailServerSetup")
        hlpevent.Handled = True
    End Sub

    ''' <summary>
    ''' Unsaved changes to the settings document go with the dialog.
    ''' </summary>
    Private Sub EmailServerSetupForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        DesignerSettings = Nothing
    End Sub

End Class
