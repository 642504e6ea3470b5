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

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.StepOneLabel = New System.Windows.Forms.Label()
        Me.ValidationErrorProvider = New System.Windows.Forms.ErrorProvider(Me.Components)
        Me.VersionLabel = New System.Windows.Forms.Label()
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.CheckMailFolderLabel = New System.Windows.Forms.Label()
        Me.TechnicalSupportLink = New System.Windows.Forms.LinkLabel()
        Me.MyAccountLink = New System.Windows.Forms.LinkLabel()
        Me.FreeEvalAndVersionPanel = New System.Windows.Forms.Panel()
        Me.RequiredLabelSix = New System.Windows.Forms.Label()
        Me.RequiredLabelTwo = New System.Windows.Forms.Label()
        Me.RequiredLabelFive = New System.Windows.Forms.Label()
        Me.LabelSeven = New System.Windows.Forms.Label()
        Me.PrivacyPolicyLink = New System.Windows.Forms.LinkLabel()
        Me.RequiredLabelOne = New System.Windows.Forms.Label()
        Me.RequestFreeEvalButton = New System.Windows.Forms.Button()
        Me.EmailAddressTextBox = New System.Windows.Forms.TextBox()
        Me.LabelSix = New System.Windows.Forms.Label()
        Me.RequiredLabelThree = New System.Windows.Forms.Label()
        Me.CompanyTextBox = New System.Windows.Forms.TextBox()
        Me.LabelFive = New System.Windows.Forms.Label()
        Me.LastNameTextBox = New System.Windows.Forms.TextBox()
        Me.FirstNameTextBox = New System.Windows.Forms.TextBox()
        Me.LabelFour = New System.Windows.Forms.Label()
        Me.LabelThree = New System.Windows.Forms.Label()
        Me.StepTwoPanel = New System.Windows.Forms.Panel()
        Me.LabelNine = New System.Windows.Forms.Label()
        Me.StepTwoLabel = New System.Windows.Forms.Label()
        Me.ProductKeyCodeTextBox = New System.Windows.Forms.TextBox()
        Me.InfoPanel = New System.Windows.Forms.Panel()
        Me.ActivationCodePanel = New System.Windows.Forms.Panel()
        Me.ButtonsPanel = New System.Windows.Forms.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.HelpButton = New System.Windows.Forms.Button()
        Me.ApplyProductKeyButton = New System.Windows.Forms.Button()
        Me.BottomSpacerPanel = New System.Windows.Forms.Panel()
        Me.ActivationCodeTextBox = New System.Windows.Forms.TextBox()
        Me.ActivationCodeLabel = New System.Windows.Forms.Label()
        Me.MyAccountFooterLink = New System.Windows.Forms.LinkLabel()
        Me.LabelTwo = New System.Windows.Forms.Label()
        Me.SupportLink = New System.Windows.Forms.LinkLabel()
        Me.RequestEvalLink = New System.Windows.Forms.LinkLabel()
        Me.OutputPanel = New System.Windows.Forms.Panel()
        Me.OutputRightSpacerPanel = New System.Windows.Forms.Panel()
        Me.OutputMiddlePanel = New System.Windows.Forms.Panel()
        Me.OutputLeftSpacerPanel = New System.Windows.Forms.Panel()
        Me.AreaCodeTextBox = New System.Windows.Forms.TextBox()
        Me.PhoneTextBox = New System.Windows.Forms.TextBox()
        Me.LabelEleven = New System.Windows.Forms.Label()
        Me.LabelTwelve = New System.Windows.Forms.Label()
        Me.UnlimitedLabel = New System.Windows.Forms.Label()
        Me.LabelTen = New System.Windows.Forms.Label()
        Me.LabelEight = New System.Windows.Forms.Label()
        Me.LabelOne = New System.Windows.Forms.Label()
        Me.BulletOne = New System.Windows.Forms.Label()
        Me.CountryCodeComboBox = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'StepOneLabel
        '
        Me.StepOneLabel.Name = "StepOneLabel"
        Me.StepOneLabel.Location = New System.Drawing.Point(12, 62)
        Me.StepOneLabel.Size = New System.Drawing.Size(536, 20)
        Me.StepOneLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.StepOneLabel.TabIndex = 0
        Me.StepOneLabel.Text = "Step 1: Request a free evaluation"
        Me.Controls.Add(Me.StepOneLabel)
        '
        'VersionLabel
        '
        Me.VersionLabel.Name = "VersionLabel"
        Me.VersionLabel.Location = New System.Drawing.Point(12, 28)
        Me.VersionLabel.Size = New System.Drawing.Size(330, 18)
        Me.VersionLabel.TabIndex = 1
        Me.VersionLabel.Text = "Version"
        Me.TopPanel.Controls.Add(Me.VersionLabel)
        '
        'TopPanel
        '
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Size = New System.Drawing.Size(560, 52)
        Me.TopPanel.BackColor = System.Drawing.SystemColors.Window
        Me.TopPanel.TabIndex = 2
        Me.Controls.Add(Me.TopPanel)
        '
        'CheckMailFolderLabel
        '
        Me.CheckMailFolderLabel.Name = "CheckMailFolderLabel"
        Me.CheckMailFolderLabel.Location = New System.Drawing.Point(12, 290)
        Me.CheckMailFolderLabel.Size = New System.Drawing.Size(536, 18)
        Me.CheckMailFolderLabel.TabIndex = 3
        Me.CheckMailFolderLabel.Text = "The product key is sent by e-mail: check your mail folder for it."
        Me.Controls.Add(Me.CheckMailFolderLabel)
        '
        'TechnicalSupportLink
        '
        Me.TechnicalSupportLink.Name = "TechnicalSupportLink"
        Me.TechnicalSupportLink.Location = New System.Drawing.Point(376, 8)
        Me.TechnicalSupportLink.Size = New System.Drawing.Size(172, 18)
        Me.TechnicalSupportLink.TabIndex = 4
        Me.TechnicalSupportLink.Text = "GalvaVik Technical Support"
        Me.TopPanel.Controls.Add(Me.TechnicalSupportLink)
        '
        'MyAccountLink
        '
        Me.MyAccountLink.Name = "MyAccountLink"
        Me.MyAccountLink.Location = New System.Drawing.Point(376, 28)
        Me.MyAccountLink.Size = New System.Drawing.Size(172, 18)
        Me.MyAccountLink.TabIndex = 5
        Me.MyAccountLink.Text = "My Account"
        Me.TopPanel.Controls.Add(Me.MyAccountLink)
        '
        'FreeEvalAndVersionPanel
        '
        Me.FreeEvalAndVersionPanel.Name = "FreeEvalAndVersionPanel"
        Me.FreeEvalAndVersionPanel.Location = New System.Drawing.Point(0, 0)
        Me.FreeEvalAndVersionPanel.Size = New System.Drawing.Size(0, 0)
        Me.FreeEvalAndVersionPanel.Visible = False
        Me.FreeEvalAndVersionPanel.TabIndex = 6
        Me.Controls.Add(Me.FreeEvalAndVersionPanel)
        '
        'RequiredLabelSix
        '
        Me.RequiredLabelSix.Name = "RequiredLabelSix"
        Me.RequiredLabelSix.Location = New System.Drawing.Point(110, 236)
        Me.RequiredLabelSix.Size = New System.Drawing.Size(14, 18)
        Me.RequiredLabelSix.TabIndex = 7
        Me.RequiredLabelSix.Text = "*"
        Me.Controls.Add(Me.RequiredLabelSix)
        '
        'RequiredLabelTwo
        '
        Me.RequiredLabelTwo.Name = "RequiredLabelTwo"
        Me.RequiredLabelTwo.Location = New System.Drawing.Point(110, 152)
        Me.RequiredLabelTwo.Size = New System.Drawing.Size(14, 18)
        Me.RequiredLabelTwo.TabIndex = 8
        Me.RequiredLabelTwo.Text = "*"
        Me.Controls.Add(Me.RequiredLabelTwo)
        '
        'RequiredLabelFive
        '
        Me.RequiredLabelFive.Name = "RequiredLabelFive"
        Me.RequiredLabelFive.Location = New System.Drawing.Point(110, 208)
        Me.RequiredLabelFive.Size = New System.Drawing.Size(14, 18)
        Me.RequiredLabelFive.TabIndex = 9
        Me.RequiredLabelFive.Text = "*"
        Me.Controls.Add(Me.RequiredLabelFive)
        '
        'LabelSeven
        '
        Me.LabelSeven.Name = "LabelSeven"
        Me.LabelSeven.Location = New System.Drawing.Point(12, 236)
        Me.LabelSeven.Size = New System.Drawing.Size(98, 18)
        Me.LabelSeven.TabIndex = 10
        Me.LabelSeven.Text = "Phone:"
        Me.Controls.Add(Me.LabelSeven)
        '
        'PrivacyPolicyLink
        '
        Me.PrivacyPolicyLink.Name = "PrivacyPolicyLink"
        Me.PrivacyPolicyLink.Location = New System.Drawing.Point(262, 264)
        Me.PrivacyPolicyLink.Size = New System.Drawing.Size(130, 18)
        Me.PrivacyPolicyLink.TabIndex = 11
        Me.PrivacyPolicyLink.Text = "Privacy Policy"
        Me.Controls.Add(Me.PrivacyPolicyLink)
        '
        'RequiredLabelOne
        '
        Me.RequiredLabelOne.Name = "RequiredLabelOne"
        Me.RequiredLabelOne.Location = New System.Drawing.Point(110, 124)
        Me.RequiredLabelOne.Size = New System.Drawing.Size(14, 18)
        Me.RequiredLabelOne.TabIndex = 12
        Me.RequiredLabelOne.Text = "*"
        Me.Controls.Add(Me.RequiredLabelOne)
        '
        'RequestFreeEvalButton
        '
        Me.RequestFreeEvalButton.Name = "RequestFreeEvalButton"
        Me.RequestFreeEvalButton.Location = New System.Drawing.Point(400, 260)
        Me.RequestFreeEvalButton.Size = New System.Drawing.Size(148, 24)
        Me.RequestFreeEvalButton.TabIndex = 13
        Me.RequestFreeEvalButton.Text = "Request Free Evaluation"
        Me.Controls.Add(Me.RequestFreeEvalButton)
        '
        'EmailAddressTextBox
        '
        Me.EmailAddressTextBox.Name = "EmailAddressTextBox"
        Me.EmailAddressTextBox.Location = New System.Drawing.Point(126, 206)
        Me.EmailAddressTextBox.Size = New System.Drawing.Size(400, 20)
        Me.EmailAddressTextBox.TabIndex = 14
        Me.Controls.Add(Me.EmailAddressTextBox)
        '
        'LabelSix
        '
        Me.LabelSix.Name = "LabelSix"
        Me.LabelSix.Location = New System.Drawing.Point(12, 208)
        Me.LabelSix.Size = New System.Drawing.Size(98, 18)
        Me.LabelSix.TabIndex = 15
        Me.LabelSix.Text = "E-mail address:"
        Me.Controls.Add(Me.LabelSix)
        '
        'RequiredLabelThree
        '
        Me.RequiredLabelThree.Name = "RequiredLabelThree"
        Me.RequiredLabelThree.Location = New System.Drawing.Point(110, 180)
        Me.RequiredLabelThree.Size = New System.Drawing.Size(14, 18)
        Me.RequiredLabelThree.TabIndex = 16
        Me.RequiredLabelThree.Text = "*"
        Me.Controls.Add(Me.RequiredLabelThree)
        '
        'CompanyTextBox
        '
        Me.CompanyTextBox.Name = "CompanyTextBox"
        Me.CompanyTextBox.Location = New System.Drawing.Point(126, 178)
        Me.CompanyTextBox.Size = New System.Drawing.Size(300, 20)
        Me.CompanyTextBox.TabIndex = 17
        Me.Controls.Add(Me.CompanyTextBox)
        '
        'LabelFive
        '
        Me.LabelFive.Name = "LabelFive"
        Me.LabelFive.Location = New System.Drawing.Point(12, 180)
        Me.LabelFive.Size = New System.Drawing.Size(98, 18)
        Me.LabelFive.TabIndex = 18
        Me.LabelFive.Text = "Company:"
        Me.Controls.Add(Me.LabelFive)
        '
        'LastNameTextBox
        '
        Me.LastNameTextBox.Name = "LastNameTextBox"
        Me.LastNameTextBox.Location = New System.Drawing.Point(126, 150)
        Me.LastNameTextBox.Size = New System.Drawing.Size(200, 20)
        Me.LastNameTextBox.TabIndex = 19
        Me.Controls.Add(Me.LastNameTextBox)
        '
        'FirstNameTextBox
        '
        Me.FirstNameTextBox.Name = "FirstNameTextBox"
        Me.FirstNameTextBox.Location = New System.Drawing.Point(126, 122)
        Me.FirstNameTextBox.Size = New System.Drawing.Size(200, 20)
        Me.FirstNameTextBox.TabIndex = 20
        Me.Controls.Add(Me.FirstNameTextBox)
        '
        'LabelFour
        '
        Me.LabelFour.Name = "LabelFour"
        Me.LabelFour.Location = New System.Drawing.Point(12, 152)
        Me.LabelFour.Size = New System.Drawing.Size(98, 18)
        Me.LabelFour.TabIndex = 21
        Me.LabelFour.Text = "Last name:"
        Me.Controls.Add(Me.LabelFour)
        '
        'LabelThree
        '
        Me.LabelThree.Name = "LabelThree"
        Me.LabelThree.Location = New System.Drawing.Point(12, 124)
        Me.LabelThree.Size = New System.Drawing.Size(98, 18)
        Me.LabelThree.TabIndex = 22
        Me.LabelThree.Text = "First name:"
        Me.Controls.Add(Me.LabelThree)
        '
        'StepTwoPanel
        '
        Me.StepTwoPanel.Name = "StepTwoPanel"
        Me.StepTwoPanel.Location = New System.Drawing.Point(0, 0)
        Me.StepTwoPanel.Size = New System.Drawing.Size(0, 0)
        Me.StepTwoPanel.Visible = False
        Me.StepTwoPanel.TabIndex = 23
        Me.Controls.Add(Me.StepTwoPanel)
        '
        'LabelNine
        '
        Me.LabelNine.Name = "LabelNine"
        Me.LabelNine.Location = New System.Drawing.Point(12, 360)
        Me.LabelNine.Size = New System.Drawing.Size(536, 18)
        Me.LabelNine.TabIndex = 24
        Me.LabelNine.Text = "Paste the product key you received and click Apply Product Key."
        Me.Controls.Add(Me.LabelNine)
        '
        'StepTwoLabel
        '
        Me.StepTwoLabel.Name = "StepTwoLabel"
        Me.StepTwoLabel.Location = New System.Drawing.Point(12, 338)
        Me.StepTwoLabel.Size = New System.Drawing.Size(536, 20)
        Me.StepTwoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.StepTwoLabel.TabIndex = 25
        Me.StepTwoLabel.Text = "Step 2: Apply your product key"
        Me.Controls.Add(Me.StepTwoLabel)
        '
        'ProductKeyCodeTextBox
        '
        Me.ProductKeyCodeTextBox.Name = "ProductKeyCodeTextBox"
        Me.ProductKeyCodeTextBox.Location = New System.Drawing.Point(12, 382)
        Me.ProductKeyCodeTextBox.Size = New System.Drawing.Size(360, 20)
        Me.ProductKeyCodeTextBox.TabIndex = 26
        Me.Controls.Add(Me.ProductKeyCodeTextBox)
        '
        'InfoPanel
        '
        Me.InfoPanel.Name = "InfoPanel"
        Me.InfoPanel.Location = New System.Drawing.Point(0, 0)
        Me.InfoPanel.Size = New System.Drawing.Size(0, 0)
        Me.InfoPanel.Visible = False
        Me.InfoPanel.TabIndex = 27
        Me.Controls.Add(Me.InfoPanel)
        '
        'ActivationCodePanel
        '
        Me.ActivationCodePanel.Name = "ActivationCodePanel"
        Me.ActivationCodePanel.Location = New System.Drawing.Point(0, 0)
        Me.ActivationCodePanel.Size = New System.Drawing.Size(0, 0)
        Me.ActivationCodePanel.Visible = False
        Me.ActivationCodePanel.TabIndex = 28
        Me.Controls.Add(Me.ActivationCodePanel)
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Name = "ButtonsPanel"
        Me.ButtonsPanel.Location = New System.Drawing.Point(0, 0)
        Me.ButtonsPanel.Size = New System.Drawing.Size(0, 0)
        Me.ButtonsPanel.Visible = False
        Me.ButtonsPanel.TabIndex = 29
        Me.Controls.Add(Me.ButtonsPanel)
        '
        'CancelButton
        '
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Location = New System.Drawing.Point(473, 486)
        Me.CancelButton.Size = New System.Drawing.Size(75, 24)
        Me.CancelButton.TabIndex = 30
        Me.CancelButton.Text = "Cancel"
        Me.Controls.Add(Me.CancelButton)
        '
        'HelpButton
        '
        Me.HelpButton.Name = "HelpButton"
        Me.HelpButton.Location = New System.Drawing.Point(392, 486)
        Me.HelpButton.Size = New System.Drawing.Size(75, 24)
        Me.HelpButton.TabIndex = 31
        Me.HelpButton.Text = "Help"
        Me.Controls.Add(Me.HelpButton)
        '
        'ApplyProductKeyButton
        '
        Me.ApplyProductKeyButton.Name = "ApplyProductKeyButton"
        Me.ApplyProductKeyButton.Location = New System.Drawing.Point(400, 380)
        Me.ApplyProductKeyButton.Size = New System.Drawing.Size(148, 24)
        Me.ApplyProductKeyButton.TabIndex = 32
        Me.ApplyProductKeyButton.Text = "Apply Product Key"
        Me.Controls.Add(Me.ApplyProductKeyButton)
        '
        'BottomSpacerPanel
        '
        Me.BottomSpacerPanel.Name = "BottomSpacerPanel"
        Me.BottomSpacerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BottomSpacerPanel.Size = New System.Drawing.Size(0, 0)
        Me.BottomSpacerPanel.Visible = False
        Me.BottomSpacerPanel.TabIndex = 33
        Me.Controls.Add(Me.BottomSpacerPanel)
        '
        'ActivationCodeTextBox
        '
        Me.ActivationCodeTextBox.Name = "ActivationCodeTextBox"
        Me.ActivationCodeTextBox.Location = New System.Drawing.Point(212, 410)
        Me.ActivationCodeTextBox.Size = New System.Drawing.Size(180, 20)
        Me.ActivationCodeTextBox.TabIndex = 34
        Me.Controls.Add(Me.ActivationCodeTextBox)
        '
        'ActivationCodeLabel
        '
        Me.ActivationCodeLabel.Name = "ActivationCodeLabel"
        Me.ActivationCodeLabel.Location = New System.Drawing.Point(12, 412)
        Me.ActivationCodeLabel.Size = New System.Drawing.Size(196, 18)
        Me.ActivationCodeLabel.TabIndex = 35
        Me.ActivationCodeLabel.Text = "Activation code (offline activation):"
        Me.Controls.Add(Me.ActivationCodeLabel)
        '
        'MyAccountFooterLink
        '
        Me.MyAccountFooterLink.Name = "MyAccountFooterLink"
        Me.MyAccountFooterLink.Location = New System.Drawing.Point(150, 490)
        Me.MyAccountFooterLink.Size = New System.Drawing.Size(90, 18)
        Me.MyAccountFooterLink.TabIndex = 36
        Me.MyAccountFooterLink.Text = "My Account"
        Me.Controls.Add(Me.MyAccountFooterLink)
        '
        'LabelTwo
        '
        Me.LabelTwo.Name = "LabelTwo"
        Me.LabelTwo.Location = New System.Drawing.Point(12, 8)
        Me.LabelTwo.Size = New System.Drawing.Size(330, 20)
        Me.LabelTwo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelTwo.TabIndex = 37
        Me.LabelTwo.Text = "GalvaVik Designer Activation"
        Me.TopPanel.Controls.Add(Me.LabelTwo)
        '
        'SupportLink
        '
        Me.SupportLink.Name = "SupportLink"
        Me.SupportLink.Location = New System.Drawing.Point(84, 490)
        Me.SupportLink.Size = New System.Drawing.Size(60, 18)
        Me.SupportLink.TabIndex = 38
        Me.SupportLink.Text = "Support"
        Me.Controls.Add(Me.SupportLink)
        '
        'RequestEvalLink
        '
        Me.RequestEvalLink.Name = "RequestEvalLink"
        Me.RequestEvalLink.Location = New System.Drawing.Point(276, 466)
        Me.RequestEvalLink.Size = New System.Drawing.Size(160, 18)
        Me.RequestEvalLink.TabIndex = 39
        Me.RequestEvalLink.Text = "Buy GalvaVik Designer"
        Me.Controls.Add(Me.RequestEvalLink)
        '
        'OutputPanel
        '
        Me.OutputPanel.Name = "OutputPanel"
        Me.OutputPanel.Location = New System.Drawing.Point(0, 0)
        Me.OutputPanel.Size = New System.Drawing.Size(0, 0)
        Me.OutputPanel.Visible = False
        Me.OutputPanel.TabIndex = 40
        Me.Controls.Add(Me.OutputPanel)
        '
        'OutputRightSpacerPanel
        '
        Me.OutputRightSpacerPanel.Name = "OutputRightSpacerPanel"
        Me.OutputRightSpacerPanel.Location = New System.Drawing.Point(0, 0)
        Me.OutputRightSpacerPanel.Size = New System.Drawing.Size(0, 0)
        Me.OutputRightSpacerPanel.Visible = False
        Me.OutputRightSpacerPanel.TabIndex = 41
        Me.Controls.Add(Me.OutputRightSpacerPanel)
        '
        'OutputMiddlePanel
        '
        Me.OutputMiddlePanel.Name = "OutputMiddlePanel"
        Me.OutputMiddlePanel.Location = New System.Drawing.Point(0, 0)
        Me.OutputMiddlePanel.Size = New System.Drawing.Size(0, 0)
        Me.OutputMiddlePanel.Visible = False
        Me.OutputMiddlePanel.TabIndex = 42
        Me.Controls.Add(Me.OutputMiddlePanel)
        '
        'OutputLeftSpacerPanel
        '
        Me.OutputLeftSpacerPanel.Name = "OutputLeftSpacerPanel"
        Me.OutputLeftSpacerPanel.Location = New System.Drawing.Point(0, 0)
        Me.OutputLeftSpacerPanel.Size = New System.Drawing.Size(0, 0)
        Me.OutputLeftSpacerPanel.Visible = False
        Me.OutputLeftSpacerPanel.TabIndex = 43
        Me.Controls.Add(Me.OutputLeftSpacerPanel)
        '
        'AreaCodeTextBox
        '
        Me.AreaCodeTextBox.Name = "AreaCodeTextBox"
        Me.AreaCodeTextBox.Location = New System.Drawing.Point(242, 234)
        Me.AreaCodeTextBox.Size = New System.Drawing.Size(110, 20)
        Me.AreaCodeTextBox.TabIndex = 44
        Me.Controls.Add(Me.AreaCodeTextBox)
        '
        'PhoneTextBox
        '
        Me.PhoneTextBox.Name = "PhoneTextBox"
        Me.PhoneTextBox.Location = New System.Drawing.Point(358, 234)
        Me.PhoneTextBox.Size = New System.Drawing.Size(168, 20)
        Me.PhoneTextBox.TabIndex = 45
        Me.Controls.Add(Me.PhoneTextBox)
        '
        'LabelEleven
        '
        Me.LabelEleven.Name = "LabelEleven"
        Me.LabelEleven.Location = New System.Drawing.Point(12, 310)
        Me.LabelEleven.Size = New System.Drawing.Size(536, 18)
        Me.LabelEleven.TabIndex = 46
        Me.LabelEleven.Text = "Already have a product key? Go on with Step 2."
        Me.Controls.Add(Me.LabelEleven)
        '
        'LabelTwelve
        '
        Me.LabelTwelve.Name = "LabelTwelve"
        Me.LabelTwelve.Location = New System.Drawing.Point(12, 438)
        Me.LabelTwelve.Size = New System.Drawing.Size(536, 18)
        Me.LabelTwelve.TabIndex = 47
        Me.LabelTwelve.Text = "Requesting and applying a product key need a connection to the internet."
        Me.Controls.Add(Me.LabelTwelve)
        '
        'UnlimitedLabel
        '
        Me.UnlimitedLabel.Name = "UnlimitedLabel"
        Me.UnlimitedLabel.Location = New System.Drawing.Point(24, 466)
        Me.UnlimitedLabel.Size = New System.Drawing.Size(250, 18)
        Me.UnlimitedLabel.TabIndex = 48
        Me.UnlimitedLabel.Text = "For unlimited use after the evaluation:"
        Me.Controls.Add(Me.UnlimitedLabel)
        '
        'LabelTen
        '
        Me.LabelTen.Name = "LabelTen"
        Me.LabelTen.Location = New System.Drawing.Point(12, 490)
        Me.LabelTen.Size = New System.Drawing.Size(70, 18)
        Me.LabelTen.TabIndex = 49
        Me.LabelTen.Text = "Questions?"
        Me.Controls.Add(Me.LabelTen)
        '
        'LabelEight
        '
        Me.LabelEight.Name = "LabelEight"
        Me.LabelEight.Location = New System.Drawing.Point(110, 264)
        Me.LabelEight.Size = New System.Drawing.Size(150, 18)
        Me.LabelEight.TabIndex = 50
        Me.LabelEight.Text = "* required"
        Me.Controls.Add(Me.LabelEight)
        '
        'LabelOne
        '
        Me.LabelOne.Name = "LabelOne"
        Me.LabelOne.Location = New System.Drawing.Point(12, 84)
        Me.LabelOne.Size = New System.Drawing.Size(536, 32)
        Me.LabelOne.TabIndex = 51
        Me.LabelOne.Text = "Fill in the form and click Request Free Evaluation. A product key for the evaluation is sent to your e-mail address."
        Me.Controls.Add(Me.LabelOne)
        '
        'BulletOne
        '
        Me.BulletOne.Name = "BulletOne"
        Me.BulletOne.Location = New System.Drawing.Point(12, 466)
        Me.BulletOne.Size = New System.Drawing.Size(12, 18)
        Me.BulletOne.TabIndex = 52
        Me.BulletOne.Text = "•"
        Me.Controls.Add(Me.BulletOne)
        '
        'CountryCodeComboBox
        '
        Me.CountryCodeComboBox.Name = "CountryCodeComboBox"
        Me.CountryCodeComboBox.Location = New System.Drawing.Point(126, 234)
        Me.CountryCodeComboBox.Size = New System.Drawing.Size(110, 21)
        Me.CountryCodeComboBox.TabIndex = 53
        Me.Controls.Add(Me.CountryCodeComboBox)
        '
        'ProductActivationForm
        '
        Me.ClientSize = New System.Drawing.Size(560, 520)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "GalvaVik Designer Activation"
        Me.Name = "ProductActivationForm"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
