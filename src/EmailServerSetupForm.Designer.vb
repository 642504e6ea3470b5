<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailServerSetupForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents OkButtonField As System.Windows.Forms.Button
    Friend WithEvents HostLabelField As System.Windows.Forms.Label
    Friend WithEvents HostTextBoxField As System.Windows.Forms.TextBox
    Friend WithEvents PortNumberLabelField As System.Windows.Forms.Label
    Friend WithEvents PortNumberTextBoxField As System.Windows.Forms.TextBox
    Friend WithEvents SslCheckBoxField As System.Windows.Forms.CheckBox
    Friend WithEvents UserNameLabelField As System.Windows.Forms.Label
    Friend WithEvents UserNameTextBoxField As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabelField As System.Windows.Forms.Label
    Friend WithEvents PasswordTextBoxField As System.Windows.Forms.TextBox
    Friend WithEvents TestButtonField As System.Windows.Forms.Button
    Friend WithEvents EmailAddressLabelField As System.Windows.Forms.Label
    Friend WithEvents EmailAddressTextBoxField As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserField As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents DefaultCredentialsRadioField As System.Windows.Forms.RadioButton
    Friend WithEvents BasicAuthenticationRadioField As System.Windows.Forms.RadioButton

    Friend WithEvents ServerGroupField As System.Windows.Forms.GroupBox
    Friend WithEvents LoginGroupField As System.Windows.Forms.GroupBox
    Friend WithEvents CancelButtonField As System.Windows.Forms.Button
    Friend WithEvents HelpButtonField As System.Windows.Forms.Button


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.OkButtonField = New System.Windows.Forms.Button()
        Me.HostLabelField = New System.Windows.Forms.Label()
        Me.HostTextBoxField = New System.Windows.Forms.TextBox()
        Me.PortNumberLabelField = New System.Windows.Forms.Label()
        Me.PortNumberTextBoxField = New System.Windows.Forms.TextBox()
        Me.SslCheckBoxField = New System.Windows.Forms.CheckBox()
        Me.UserNameLabelField = New System.Windows.Forms.Label()
        Me.UserNameTextBoxField = New System.Windows.Forms.TextBox()
        Me.PasswordLabelField = New System.Windows.Forms.Label()
        Me.PasswordTextBoxField = New System.Windows.Forms.TextBox()
        Me.TestButtonField = New System.Windows.Forms.Button()
        Me.EmailAddressLabelField = New System.Windows.Forms.Label()
        Me.EmailAddressTextBoxField = New System.Windows.Forms.TextBox()
        Me.FolderBrowserField = New System.Windows.Forms.FolderBrowserDialog()
        Me.DefaultCredentialsRadioField = New System.Windows.Forms.RadioButton()
        Me.BasicAuthenticationRadioField = New System.Windows.Forms.RadioButton()
        Me.ServerGroupField = New System.Windows.Forms.GroupBox()
        Me.LoginGroupField = New System.Windows.Forms.GroupBox()
        Me.CancelButtonField = New System.Windows.Forms.Button()
        Me.HelpButtonField = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'OkButtonField
        '
        Me.OkButtonField.Name = "OkButtonField"
        Me.OkButtonField.Location = New System.Drawing.Point(171, 282)
        Me.OkButtonField.Size = New System.Drawing.Size(75, 24)
        Me.OkButtonField.TabIndex = 0
        Me.OkButtonField.Text = "OK"
        Me.Controls.Add(Me.OkButtonField)
        '
        'HostLabelField
        '
        Me.HostLabelField.Name = "HostLabelField"
        Me.HostLabelField.Location = New System.Drawing.Point(12, 25)
        Me.HostLabelField.Size = New System.Drawing.Size(96, 20)
        Me.HostLabelField.TabIndex = 1
        Me.HostLabelField.Text = "Host:"
        Me.ServerGroupField.Controls.Add(Me.HostLabelField)
        '
        'HostTextBoxField
        '
        Me.HostTextBoxField.Name = "HostTextBoxField"
        Me.HostTextBoxField.Location = New System.Drawing.Point(110, 22)
        Me.HostTextBoxField.Size = New System.Drawing.Size(274, 20)
        Me.HostTextBoxField.TabIndex = 2
        Me.ServerGroupField.Controls.Add(Me.HostTextBoxField)
        '
        'PortNumberLabelField
        '
        Me.PortNumberLabelField.Name = "PortNumberLabelField"
        Me.PortNumberLabelField.Location = New System.Drawing.Point(12, 53)
        Me.PortNumberLabelField.Size = New System.Drawing.Size(96, 20)
        Me.PortNumberLabelField.TabIndex = 3
        Me.PortNumberLabelField.Text = "Port:"
        Me.ServerGroupField.Controls.Add(Me.PortNumberLabelField)
        '
        'PortNumberTextBoxField
        '
        Me.PortNumberTextBoxField.Name = "PortNumberTextBoxField"
        Me.PortNumberTextBoxField.Location = New System.Drawing.Point(110, 50)
        Me.PortNumberTextBoxField.Size = New System.Drawing.Size(60, 20)
        Me.PortNumberTextBoxField.TabIndex = 4
        Me.ServerGroupField.Controls.Add(Me.PortNumberTextBoxField)
        '
        'SslCheckBoxField
        '
        Me.SslCheckBoxField.Name = "SslCheckBoxField"
        Me.SslCheckBoxField.Location = New System.Drawing.Point(190, 50)
        Me.SslCheckBoxField.Size = New System.Drawing.Size(190, 22)
        Me.SslCheckBoxField.TabIndex = 5
        Me.SslCheckBoxField.Text = "Use SSL"
        Me.ServerGroupField.Controls.Add(Me.SslCheckBoxField)
        '
        'UserNameLabelField
        '
        Me.UserNameLabelField.Name = "UserNameLabelField"
        Me.UserNameLabelField.Location = New System.Drawing.Point(28, 75)
        Me.UserNameLabelField.Size = New System.Drawing.Size(90, 20)
        Me.UserNameLabelField.TabIndex = 6
        Me.UserNameLabelField.Text = "User name:"
        Me.LoginGroupField.Controls.Add(Me.UserNameLabelField)
        '
        'UserNameTextBoxField
        '
        Me.UserNameTextBoxField.Name = "UserNameTextBoxField"
        Me.UserNameTextBoxField.Location = New System.Drawing.Point(120, 72)
        Me.UserNameTextBoxField.Size = New System.Drawing.Size(200, 20)
        Me.UserNameTextBoxField.TabIndex = 7
        Me.LoginGroupField.Controls.Add(Me.UserNameTextBoxField)
        '
        'PasswordLabelField
        '
        Me.PasswordLabelField.Name = "PasswordLabelField"
        Me.PasswordLabelField.Location = New System.Drawing.Point(28, 101)
        Me.PasswordLabelField.Size = New System.Drawing.Size(90, 20)
        Me.PasswordLabelField.TabIndex = 8
        Me.PasswordLabelField.Text = "Password:"
        Me.LoginGroupField.Controls.Add(Me.PasswordLabelField)
        '
        'PasswordTextBoxField
        '
        Me.PasswordTextBoxField.Name = "PasswordTextBoxField"
        Me.PasswordTextBoxField.Location = New System.Drawing.Point(120, 98)
        Me.PasswordTextBoxField.Size = New System.Drawing.Size(200, 20)
        Me.PasswordTextBoxField.TabIndex = 9
        Me.LoginGroupField.Controls.Add(Me.PasswordTextBoxField)
        '
        'TestButtonField
        '
        Me.TestButtonField.Name = "TestButtonField"
        Me.TestButtonField.Location = New System.Drawing.Point(12, 282)
        Me.TestButtonField.Size = New System.Drawing.Size(120, 24)
        Me.TestButtonField.TabIndex = 10
        Me.TestButtonField.Text = "Send Test E-mail"
        Me.Controls.Add(Me.TestButtonField)
        '
        'EmailAddressLabelField
        '
        Me.EmailAddressLabelField.Name = "EmailAddressLabelField"
        Me.EmailAddressLabelField.Location = New System.Drawing.Point(12, 15)
        Me.EmailAddressLabelField.Size = New System.Drawing.Size(126, 20)
        Me.EmailAddressLabelField.TabIndex = 11
        Me.EmailAddressLabelField.Text = "Sender address:"
        Me.Controls.Add(Me.EmailAddressLabelField)
        '
        'EmailAddressTextBoxField
        '
        Me.EmailAddressTextBoxField.Name = "EmailAddressTextBoxField"
        Me.EmailAddressTextBoxField.Location = New System.Drawing.Point(140, 12)
        Me.EmailAddressTextBoxField.Size = New System.Drawing.Size(268, 20)
        Me.EmailAddressTextBoxField.TabIndex = 12
        Me.Controls.Add(Me.EmailAddressTextBoxField)
        '
        'DefaultCredentialsRadioField
        '
        Me.DefaultCredentialsRadioField.Name = "DefaultCredentialsRadioField"
        Me.DefaultCredentialsRadioField.Location = New System.Drawing.Point(12, 20)
        Me.DefaultCredentialsRadioField.Size = New System.Drawing.Size(370, 22)
        Me.DefaultCredentialsRadioField.TabIndex = 13
        Me.DefaultCredentialsRadioField.Text = "Use the default network credentials"
        Me.LoginGroupField.Controls.Add(Me.DefaultCredentialsRadioField)
        '
        'BasicAuthenticationRadioField
        '
        Me.BasicAuthenticationRadioField.Name = "BasicAuthenticationRadioField"
        Me.BasicAuthenticationRadioField.Location = New System.Drawing.Point(12, 44)
        Me.BasicAuthenticationRadioField.Size = New System.Drawing.Size(370, 22)
        Me.BasicAuthenticationRadioField.TabIndex = 14
        Me.BasicAuthenticationRadioField.Text = "Basic authentication (user name and password):"
        Me.LoginGroupField.Controls.Add(Me.BasicAuthenticationRadioField)
        '
        'ServerGroupField
        '
        Me.ServerGroupField.Name = "ServerGroupField"
        Me.ServerGroupField.Location = New System.Drawing.Point(12, 44)
        Me.ServerGroupField.Size = New System.Drawing.Size(396, 84)
        Me.ServerGroupField.TabIndex = 15
        Me.ServerGroupField.Text = "SMTP Server"
        Me.Controls.Add(Me.ServerGroupField)
        '
        'LoginGroupField
        '
        Me.LoginGroupField.Name = "LoginGroupField"
        Me.LoginGroupField.Location = New System.Drawing.Point(12, 136)
        Me.LoginGroupField.Size = New System.Drawing.Size(396, 132)
        Me.LoginGroupField.TabIndex = 16
        Me.LoginGroupField.Text = "Login"
        Me.Controls.Add(Me.LoginGroupField)
        '
        'CancelButtonField
        '
        Me.CancelButtonField.Name = "CancelButtonField"
        Me.CancelButtonField.Location = New System.Drawing.Point(252, 282)
        Me.CancelButtonField.Size = New System.Drawing.Size(75, 24)
        Me.CancelButtonField.TabIndex = 17
        Me.CancelButtonField.Text = "Cancel"
        Me.Controls.Add(Me.CancelButtonField)
        '
        'HelpButtonField
        '
        Me.HelpButtonField.Name = "HelpButtonField"
        Me.HelpButtonField.Location = New System.Drawing.Point(333, 282)
        Me.HelpButtonField.Size = New System.Drawing.Size(75, 24)
        Me.HelpButtonField.TabIndex = 18
        Me.HelpButtonField.Text = "Help"
        Me.Controls.Add(Me.HelpButtonField)
        '
        'EmailServerSetupForm
        '
        Me.ClientSize = New System.Drawing.Size(420, 318)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "EmailServerSetupForm"
        Me.Text = "E-mail Server Setup"
        Me.ResumeLayout(False)
    End Sub
End Class
