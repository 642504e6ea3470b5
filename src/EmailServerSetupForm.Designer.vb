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

End Class
