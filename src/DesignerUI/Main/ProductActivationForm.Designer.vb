Namespace DesignerUI.Main
Partial Friend Class ProductActivationForm
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (Components Is Nothing) Then
				Components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Friend Components As System.ComponentModel.IContainer

	Friend WithEvents StepOneLabel As System.Windows.Forms.Label
	Friend WithEvents ValidationErrorProvider As System.Windows.Forms.ErrorProvider
	Friend WithEvents VersionLabel As System.Windows.Forms.Label
	Friend WithEvents TopPanel As System.Windows.Forms.Panel
	Friend WithEvents CheckMailFolderLabel As System.Windows.Forms.Label
	Friend WithEvents TechnicalSupportLink As System.Windows.Forms.LinkLabel
	Friend WithEvents MyAccountLink As System.Windows.Forms.LinkLabel
	Friend WithEvents FreeEvalAndVersionPanel As System.Windows.Forms.Panel
	Friend WithEvents RequiredLabelSix As System.Windows.Forms.Label
	Friend WithEvents RequiredLabelTwo As System.Windows.Forms.Label
	Friend WithEvents RequiredLabelFive As System.Windows.Forms.Label
	Friend WithEvents LabelSeven As System.Windows.Forms.Label
	Friend WithEvents PrivacyPolicyLink As System.Windows.Forms.LinkLabel
	Friend WithEvents RequiredLabelOne As System.Windows.Forms.Label
	Friend WithEvents RequestFreeEvalButton As System.Windows.Forms.Button
	Friend WithEvents EmailAddressTextBox As System.Windows.Forms.TextBox
	Friend WithEvents LabelSix As System.Windows.Forms.Label
	Friend WithEvents RequiredLabelThree As System.Windows.Forms.Label
	Friend WithEvents CompanyTextBox As System.Windows.Forms.TextBox
	Friend WithEvents LabelFive As System.Windows.Forms.Label
	Friend WithEvents LastNameTextBox As System.Windows.Forms.TextBox
	Friend WithEvents FirstNameTextBox As System.Windows.Forms.TextBox
	Friend WithEvents LabelFour As System.Windows.Forms.Label
	Friend WithEvents LabelThree As System.Windows.Forms.Label
	Friend WithEvents StepTwoPanel As System.Windows.Forms.Panel
	Friend WithEvents LabelNine As System.Windows.Forms.Label
	Friend WithEvents StepTwoLabel As System.Windows.Forms.Label
	Friend WithEvents ProductKeyCodeTextBox As System.Windows.Forms.TextBox
	Friend WithEvents InfoPanel As System.Windows.Forms.Panel
	Friend WithEvents ActivationCodePanel As System.Windows.Forms.Panel
	Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
	Friend WithEvents CancelButton As System.Windows.Forms.Button
	Friend WithEvents HelpButton As System.Windows.Forms.Button
	Friend WithEvents ApplyProductKeyButton As System.Windows.Forms.Button
	Friend WithEvents BottomSpacerPanel As System.Windows.Forms.Panel
	Friend WithEvents ActivationCodeTextBox As System.Windows.Forms.TextBox
	Friend WithEvents ActivationCodeLabel As System.Windows.Forms.Label
	Friend WithEvents MyAccountFooterLink As System.Windows.Forms.LinkLabel
	Friend WithEvents LabelTwo As System.Windows.Forms.Label
	Friend WithEvents SupportLink As System.Windows.Forms.LinkLabel
	Friend WithEvents RequestEvalLink As System.Windows.Forms.LinkLabel
	Friend WithEvents OutputPanel As System.Windows.Forms.Panel
	Friend WithEvents OutputRightSpacerPanel As System.Windows.Forms.Panel
	Friend WithEvents OutputMiddlePanel As System.Windows.Forms.Panel
	Friend WithEvents OutputLeftSpacerPanel As System.Windows.Forms.Panel
	Friend WithEvents AreaCodeTextBox As System.Windows.Forms.TextBox
	Friend WithEvents PhoneTextBox As System.Windows.Forms.TextBox
	Friend WithEvents LabelEleven As System.Windows.Forms.Label
	Friend WithEvents LabelTwelve As System.Windows.Forms.Label
	Friend WithEvents UnlimitedLabel As System.Windows.Forms.Label
    Friend WithEvents LabelTen As System.Windows.Forms.Label
    Friend WithEvents LabelEight As System.Windows.Forms.Label
    Friend WithEvents LabelOne As System.Windows.Forms.Label
    Friend WithEvents BulletOne As System.Windows.Forms.Label
    Friend WithEvents CountryCodeComboBox As System.Windows.Forms.ComboBox
End Class
End Namespace
