' Dialog for setting up an outgoing mail server. The constructor builds the designer controls and
' creates the configuration editor. It then wires the help, close, load, OK, Test and
' credentials-radio handlers in code, while Cancel and Help use Handles clauses. Cancel ends the
' dialog with a Cancel result. A helper reads a named attribute from a server XML element,
' ignoring case.
Partial Class EmailServerSetupForm
    Inherits System.Windows.Forms.Form

#Region " Member Variables "
    Friend DesignerSettings As GalvaVik.Designer.WebConfigEditor
#End Region

    Friend Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        DesignerSettings = New GalvaVik.Designer.WebConfigEditor()

        AddHandler Me.HelpRequested, AddressOf EmailServerSetupForm_HelpRequested
        AddHandler Me.FormClosed, AddressOf EmailServerSetupForm_FormClosed
        AddHandler Me.Load, AddressOf EmailServerSetupForm_Load
        ' These AddHandler calls must come after InitializeComponent, because the button and radio
        ' fields are created there and are Nothing before it.
        AddHandler OkButtonField.Click, AddressOf OkButton_Click
        AddHandler TestButtonField.Click, AddressOf TestButton_Click
        AddHandler DefaultCredentialsRadioField.CheckedChanged, AddressOf DefaultCredentialsRadio_CheckedChanged
    End Sub

    Private Sub SMTP_button_Click( _
          ByVal sender As System.Object, _
          ByVal e As System.EventArgs) Handles CancelButtonField.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Function smtpServerNodeIdentifierValue( _
                            ByVal identifierName As String, _
                            ByVal smtpServerNode As System.Xml.XmlElement _
                                               ) As String
        Dim smtpServerNodeIdentifierAttribute As System.Xml.XmlAttribute
        For Each smtpServerNodeIdentifierAttribute In smtpServerNode.Attributes
            ' The first attribute whose name matches, ignoring case, wins. For example, "Host"
            ' matches an attribute named host.
            If smtpServerNodeIdentifierAttribute.Name.Equals(identifierName, StringComparison.InvariantCultureIgnoreCase) Then
                Return smtpServerNodeIdentifierAttribute.Value
            End If
        Next
        ' An element with no matching attribute, or with no attributes at all, gives an empty
        ' string rather than Nothing.
        Return ""
    End Function

    Private Sub btnHelp_Click( _
         ByVal sender As System.Object, _
         ByVal e As System.EventArgs) Handles HelpButtonField.Click
        GalvaVik.DesignerUI.HelpLauncher.ShowHelpTopic(Me, "EmailServerSetup")
    End Sub

End Class
