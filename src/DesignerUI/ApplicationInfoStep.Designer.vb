Namespace DesignerUI
Partial Class ApplicationInfoStep
    Inherits BaseAppWizardStep

#Region "Code Smith Generated Methods And Variables---DO NOT MODIFY THESE"

    Friend WithEvents lblMessages As System.Windows.Forms.Label
    Friend WithEvents cbFormatting As System.Windows.Forms.ComboBox
    Friend WithEvents cbMessages As System.Windows.Forms.ComboBox
    Friend WithEvents UserFormattingTip As InfoTip
    Friend WithEvents userMessagesTip As InfoTip
    Friend WithEvents iconBulb As System.Windows.Forms.PictureBox
    Friend WithEvents chkDummyForEnter As System.Windows.Forms.CheckBox
    Friend WithEvents rbtnVisualBasic As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnCSharp As System.Windows.Forms.RadioButton
    Friend WithEvents rbRightToLeft As System.Windows.Forms.RadioButton
    Friend WithEvents rbLeftToRight As System.Windows.Forms.RadioButton
    Friend WithEvents lblTextDirection As System.Windows.Forms.Label
    Friend WithEvents lblAuthorInfo As System.Windows.Forms.Label
    Friend WithEvents rbtnVbc As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnCsc As System.Windows.Forms.RadioButton
    Friend WithEvents gbxLanguageLocalization As System.Windows.Forms.GroupBox
    Friend WithEvents gbxAdvancedSettings As System.Windows.Forms.GroupBox
    Friend WithEvents txtAppVirtualDirectory As System.Windows.Forms.TextBox
    Friend WithEvents txtAppNamespace As System.Windows.Forms.TextBox
    Friend WithEvents userApplicationNameSpaceTip As GalvaVik.DesignerUI.InfoTip
    Friend WithEvents virtualDirectoryNameTip As GalvaVik.DesignerUI.InfoTip
    Friend WithEvents gbxApplication As System.Windows.Forms.GroupBox
    Friend WithEvents tbxAppDirectoryVal As System.Windows.Forms.TextBox
    Friend WithEvents tbxAppNameVal As System.Windows.Forms.TextBox
    Friend WithEvents userApplicationDirectoryTip As GalvaVik.DesignerUI.InfoTip
    Friend WithEvents userApplicationNameTip As GalvaVik.DesignerUI.InfoTip
    Friend WithEvents btnBrowseFolder As System.Windows.Forms.Button
    Friend WithEvents lblAppName As System.Windows.Forms.Label
    Friend WithEvents lblAppDirectory As System.Windows.Forms.Label
    Friend WithEvents txtAppName As System.Windows.Forms.TextBox
    Friend WithEvents txtAppDirectory As System.Windows.Forms.TextBox
    Friend WithEvents lblVirtualDir As System.Windows.Forms.Label
    Friend WithEvents lblNamespace As System.Windows.Forms.Label
    Friend WithEvents lblAppNameSpaceVal As System.Windows.Forms.Label
    Friend WithEvents rbtn20 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn11 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn2003 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnStoredProcedures As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnInline As System.Windows.Forms.RadioButton
    Friend WithEvents gbxCodeLanguage As System.Windows.Forms.GroupBox
    Friend WithEvents gbxFramework As System.Windows.Forms.GroupBox
    Friend WithEvents gbxCompiler As System.Windows.Forms.GroupBox
    Friend WithEvents gbxSQLGeneration As System.Windows.Forms.GroupBox
    Friend WithEvents pnlFramework20Compiler As System.Windows.Forms.Panel
    Friend WithEvents btnVideo As System.Windows.Forms.Button
    Friend WithEvents lblDefaultNetCompiler As System.Windows.Forms.Label
    Friend WithEvents lblVS2005Project As System.Windows.Forms.Label
    Friend WithEvents btnLangSelect As System.Windows.Forms.Button
    Friend WithEvents lblSelectLanguage As System.Windows.Forms.Label
    Friend WithEvents FormattingLbl As System.Windows.Forms.Label
#End Region

    'Overrides dispose so it cleans up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Steps Wizard
    Private components As System.ComponentModel.IContainer

    'NOTE: The Steps Wizard requires the following procedure
    'It can be modified using the Steps Wizard's Property Builder
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ApplicationInfoStep))
        Me.lblAuthorInfo = New System.Windows.Forms.Label
        Me.lblTextDirection = New System.Windows.Forms.Label
        Me.userMessagesTip = New GalvaVik.DesignerUI.InfoTip
        Me.UserFormattingTip = New GalvaVik.DesignerUI.InfoTip
        Me.lblMessages = New System.Windows.Forms.Label
        Me.cbMessages = New System.Windows.Forms.ComboBox
        Me.cbFormatting = New System.Windows.Forms.ComboBox
        Me.rbRightToLeft = New System.Windows.Forms.RadioButton
        Me.rbLeftToRight = New System.Windows.Forms.RadioButton
        Me.iconBulb = New System.Windows.Forms.PictureBox
        Me.chkDummyForEnter = New System.Windows.Forms.CheckBox
        Me.rbtnVisualBasic = New System.Windows.Forms.RadioButton
        Me.rbtnCSharp = New System.Windows.Forms.RadioButton
        Me.rbtnVbc = New System.Windows.Forms.RadioButton
        Me.rbtn2003 = New System.Windows.Forms.RadioButton
        Me.rbtnCsc = New System.Windows.Forms.RadioButton
        Me.gbxLanguageLocalization = New System.Windows.Forms.GroupBox
        Me.btnVideo = New System.Windows.Forms.Button
        Me.lblSelectLanguage = New System.Windows.Forms.Label
        Me.btnLangSelect = New System.Windows.Forms.Button
        Me.FormattingLbl = New System.Windows.Forms.Label
        Me.rbtnInline = New System.Windows.Forms.RadioButton
        Me.rbtnStoredProcedures = New System.Windows.Forms.RadioButton
        Me.rbtn11 = New System.Windows.Forms.RadioButton
        Me.rbtn20 = New System.Windows.Forms.RadioButton
        Me.gbxAdvancedSettings = New System.Windows.Forms.GroupBox
        Me.lblAppNameSpaceVal = New System.Windows.Forms.Label
        Me.lblVirtualDir = New System.Windows.Forms.Label
        Me.lblNamespace = New System.Windows.Forms.Label
        Me.txtAppVirtualDirectory = New System.Windows.Forms.TextBox
        Me.txtAppNamespace = New System.Windows.Forms.TextBox
        Me.userApplicationNameSpaceTip = New GalvaVik.DesignerUI.InfoTip
        Me.virtualDirectoryNameTip = New GalvaVik.DesignerUI.InfoTip
        Me.gbxApplication = New System.Windows.Forms.GroupBox
        Me.tbxAppDirectoryVal = New System.Windows.Forms.TextBox
        Me.tbxAppNameVal = New System.Windows.Forms.TextBox
        Me.userApplicationDirectoryTip = New GalvaVik.DesignerUI.InfoTip
        Me.userApplicationNameTip = New GalvaVik.DesignerUI.InfoTip
        Me.btnBrowseFolder = New System.Windows.Forms.Button
        Me.lblAppName = New System.Windows.Forms.Label
        Me.lblAppDirectory = New System.Windows.Forms.Label
        Me.txtAppName = New System.Windows.Forms.TextBox
        Me.txtAppDirectory = New System.Windows.Forms.TextBox
        Me.gbxCodeLanguage = New System.Windows.Forms.GroupBox
        Me.gbxFramework = New System.Windows.Forms.GroupBox
        Me.gbxCompiler = New System.Windows.Forms.GroupBox
        Me.pnlFramework20Compiler = New System.Windows.Forms.Panel
        Me.lblVS2005Project = New System.Windows.Forms.Label
        Me.lblDefaultNetCompiler = New System.Windows.Forms.Label
        Me.gbxSQLGeneration = New System.Windows.Forms.GroupBox
        Me.pnlStepDescription.SuspendLayout()
        Me.gbxLanguageLocalization.SuspendLayout()
        Me.gbxAdvancedSettings.SuspendLayout()
        Me.gbxApplication.SuspendLayout()
        Me.gbxCodeLanguage.SuspendLayout()
        Me.gbxFramework.SuspendLayout()
        Me.gbxCompiler.SuspendLayout()
        Me.pnlFramework20Compiler.SuspendLayout()
        Me.gbxSQLGeneration.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Controls.Add(Me.iconBulb)
        Me.pnlStepDescription.Name = "pnlStepDescription"
        Me.pnlStepDescription.Size = New System.Drawing.Size(464, 20)
        Me.pnlStepDescription.Controls.SetChildIndex(Me.iconBulb, 0)
        Me.pnlStepDescription.Controls.SetChildIndex(Me.lblStepDescription, 0)
        '
        'lblStepDescription
        '
        Me.lblStepDescription.AutoSize = True
        Me.lblStepDescription.Location = New System.Drawing.Point(22, 4)
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Size = New System.Drawing.Size(163, 16)
        Me.lblStepDescription.Text = "Select your application settings."
        '
        'lblAuthorInfo
        '
        Me.lblAuthorInfo.Location = New System.Drawing.Point(462, 21)
        Me.lblAuthorInfo.Name = "lblAuthorInfo"
        Me.lblAuthorInfo.Size = New System.Drawing.Size(258, 90)
        Me.lblAuthorInfo.TabIndex = 27
        '
        'lblTextDirection
        '
        Me.lblTextDirection.Location = New System.Drawing.Point(8, 77)
        Me.lblTextDirection.Name = "lblTextDirection"
        Me.lblTextDirection.Size = New System.Drawing.Size(100, 24)
        Me.lblTextDirection.TabIndex = 30
        Me.lblTextDirection.Text = "Text direction:"
        Me.lblTextDirection.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'userMessagesTip
        '
        Me.userMessagesTip.AutomaticDelay = 100
        Me.userMessagesTip.AutoPopDelay = 30000
        Me.userMessagesTip.InfoText = ""
        Me.userMessagesTip.InitialDelay = 100
        Me.userMessagesTip.Location = New System.Drawing.Point(439, 22)
        Me.userMessagesTip.Name = "userMessagesTip"
        Me.userMessagesTip.Size = New System.Drawing.Size(16, 16)
        Me.userMessagesTip.TabIndex = 26
        Me.userMessagesTip.TabStop = False
        '
        'UserFormattingTip
        '
        Me.UserFormattingTip.AutomaticDelay = 100
        Me.UserFormattingTip.AutoPopDelay = 30000
        Me.UserFormattingTip.InfoText = ""
        Me.UserFormattingTip.InitialDelay = 100
        Me.UserFormattingTip.Location = New System.Drawing.Point(441, 135)
        Me.UserFormattingTip.Name = "UserFormattingTip"
        Me.UserFormattingTip.Size = New System.Drawing.Size(16, 16)
        Me.UserFormattingTip.TabIndex = 35
        Me.UserFormattingTip.TabStop = False
        '
        'lblMessages
        '
        Me.lblMessages.AutoSize = True
        Me.lblMessages.Location = New System.Drawing.Point(8, 22)
        Me.lblMessages.Name = "lblMessages"
        Me.lblMessages.Size = New System.Drawing.Size(93, 16)
        Me.lblMessages.TabIndex = 24
        Me.lblMessages.Text = "&Default language:"
        '
        'cbMessages
        '
        Me.cbMessages.DisplayMember = "Text"
        Me.cbMessages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMessages.Location = New System.Drawing.Point(142, 20)
        Me.cbMessages.MaxDropDownItems = 22
        Me.cbMessages.Name = "cbMessages"
        Me.cbMessages.Size = New System.Drawing.Size(296, 21)
        Me.cbMessages.TabIndex = 25
        Me.cbMessages.ValueMember = "Value"
        '
        'cbFormatting
        '
        Me.cbFormatting.DisplayMember = "Text"
        Me.cbFormatting.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFormatting.Location = New System.Drawing.Point(142, 133)
        Me.cbFormatting.MaxDropDownItems = 22
        Me.cbFormatting.Name = "cbFormatting"
        Me.cbFormatting.Size = New System.Drawing.Size(296, 21)
        Me.cbFormatting.TabIndex = 34
        Me.cbFormatting.ValueMember = "Value"
        '
        'rbRightToLeft
        '
        Me.rbRightToLeft.Location = New System.Drawing.Point(142, 98)
        Me.rbRightToLeft.Name = "rbRightToLeft"
        Me.rbRightToLeft.Size = New System.Drawing.Size(267, 24)
        Me.rbRightToLeft.TabIndex = 32
        Me.rbRightToLeft.Text = "Ri&ght-to-left (Arabic, Hebrew, and a few others)"
        '
        'rbLeftToRight
        '
        Me.rbLeftToRight.Location = New System.Drawing.Point(142, 77)
        Me.rbLeftToRight.Name = "rbLeftToRight"
        Me.rbLeftToRight.Size = New System.Drawing.Size(292, 24)
        Me.rbLeftToRight.TabIndex = 31
        Me.rbLeftToRight.TabStop = True
        Me.rbLeftToRight.Text = "&Left-to-right (English and most other languages)"
        '
        'iconBulb
        '
        Me.iconBulb.Image = CType(resources.GetObject("iconBulb.Image"), System.Drawing.Image)
        Me.iconBulb.Location = New System.Drawing.Point(2, 2)
        Me.iconBulb.Name = "iconBulb"
        Me.iconBulb.Size = New System.Drawing.Size(17, 17)
        Me.iconBulb.TabIndex = 31
        Me.iconBulb.TabStop = False
        '
        'chkDummyForEnter
        '
        Me.chkDummyForEnter.Location = New System.Drawing.Point(-100, 96)
        Me.chkDummyForEnter.Name = "chkDummyForEnter"
        Me.chkDummyForEnter.Size = New System.Drawing.Size(12, 24)
        Me.chkDummyForEnter.TabIndex = 33
        '
        'rbtnVisualBasic
        '
        Me.rbtnVisualBasic.Location = New System.Drawing.Point(8, 42)
        Me.rbtnVisualBasic.Name = "rbtnVisualBasic"
        Me.rbtnVisualBasic.Size = New System.Drawing.Size(121, 24)
        Me.rbtnVisualBasic.TabIndex = 11
        Me.rbtnVisualBasic.Text = "Visual &Basic .NET"
        '
        'rbtnCSharp
        '
        Me.rbtnCSharp.Location = New System.Drawing.Point(8, 20)
        Me.rbtnCSharp.Name = "rbtnCSharp"
        Me.rbtnCSharp.Size = New System.Drawing.Size(55, 24)
        Me.rbtnCSharp.TabIndex = 10
        Me.rbtnCSharp.TabStop = True
        Me.rbtnCSharp.Text = "&C#"
        '
        'rbtnVbc
        '
        Me.rbtnVbc.Location = New System.Drawing.Point(8, 42)
        Me.rbtnVbc.Name = "rbtnVbc"
        Me.rbtnVbc.Size = New System.Drawing.Size(196, 24)
        Me.rbtnVbc.TabIndex = 19
        Me.rbtnVbc.Text = "Internal .NET Compiler (vbc.e&xe)"
        '
        'rbtn2003
        '
        Me.rbtn2003.Location = New System.Drawing.Point(8, 20)
        Me.rbtn2003.Name = "rbtn2003"
        Me.rbtn2003.Size = New System.Drawing.Size(133, 24)
        Me.rbtn2003.TabIndex = 16
        Me.rbtn2003.TabStop = True
        Me.rbtn2003.Text = "Visual Studio 200&3"
        '
        'rbtnCsc
        '
        Me.rbtnCsc.Location = New System.Drawing.Point(8, 42)
        Me.rbtnCsc.Name = "rbtnCsc"
        Me.rbtnCsc.Size = New System.Drawing.Size(196, 24)
        Me.rbtnCsc.TabIndex = 17
        Me.rbtnCsc.Text = "Internal .NET Compiler (csc.&exe)"
        '
        'gbxLanguageLocalization
        '
        Me.gbxLanguageLocalization.Controls.Add(Me.btnVideo)
        Me.gbxLanguageLocalization.Controls.Add(Me.lblSelectLanguage)
        Me.gbxLanguageLocalization.Controls.Add(Me.btnLangSelect)
        Me.gbxLanguageLocalization.Controls.Add(Me.userMessagesTip)
        Me.gbxLanguageLocalization.Controls.Add(Me.cbFormatting)
        Me.gbxLanguageLocalization.Controls.Add(Me.rbLeftToRight)
        Me.gbxLanguageLocalization.Controls.Add(Me.lblMessages)
        Me.gbxLanguageLocalization.Controls.Add(Me.FormattingLbl)
        Me.gbxLanguageLocalization.Controls.Add(Me.rbRightToLeft)
        Me.gbxLanguageLocalization.Controls.Add(Me.cbMessages)
        Me.gbxLanguageLocalization.Controls.Add(Me.UserFormattingTip)
        Me.gbxLanguageLocalization.Controls.Add(Me.lblTextDirection)
        Me.gbxLanguageLocalization.Controls.Add(Me.lblAuthorInfo)
        Me.gbxLanguageLocalization.Location = New System.Drawing.Point(7, 173)
        Me.gbxLanguageLocalization.Name = "gbxLanguageLocalization"
        Me.gbxLanguageLocalization.Size = New System.Drawing.Size(724, 163)
        Me.gbxLanguageLocalization.TabIndex = 23
        Me.gbxLanguageLocalization.TabStop = False
        Me.gbxLanguageLocalization.Text = "Language and Country Localization Settings"
        '
        'btnVideo
        '
        Me.btnVideo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnVideo.Location = New System.Drawing.Point(462, 133)
        Me.btnVideo.Name = "btnVideo"
        Me.btnVideo.TabIndex = 36
        Me.btnVideo.Text = "Video Demo"
        '
        'lblSelectLanguage
        '
        Me.lblSelectLanguage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSelectLanguage.Location = New System.Drawing.Point(10, 52)
        Me.lblSelectLanguage.Name = "lblSelectLanguage"
        Me.lblSelectLanguage.Size = New System.Drawing.Size(123, 17)
        Me.lblSelectLanguage.TabIndex = 28
        Me.lblSelectLanguage.Text = "Multi-lingual application:"
        '
        'btnLangSelect
        '
        Me.btnLangSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnLangSelect.Location = New System.Drawing.Point(142, 49)
        Me.btnLangSelect.Name = "btnLangSelect"
        Me.btnLangSelect.Size = New System.Drawing.Size(113, 23)
        Me.btnLangSelect.TabIndex = 29
        Me.btnLangSelect.Text = "Select Lang&uages..."
        '
        'FormattingLbl
        '
        Me.FormattingLbl.AutoSize = True
        Me.FormattingLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.FormattingLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormattingLbl.Location = New System.Drawing.Point(8, 135)
        Me.FormattingLbl.Name = "FormattingLbl"
        Me.FormattingLbl.Size = New System.Drawing.Size(125, 16)
        Me.FormattingLbl.TabIndex = 33
        Me.FormattingLbl.Text = "F&ormat (date, currency):"
        '
        'rbtnInline
        '
        Me.rbtnInline.Location = New System.Drawing.Point(8, 42)
        Me.rbtnInline.Name = "rbtnInline"
        Me.rbtnInline.Size = New System.Drawing.Size(70, 24)
        Me.rbtnInline.TabIndex = 22
        Me.rbtnInline.TabStop = True
        Me.rbtnInline.Text = "&Inline"
        '
        'rbtnStoredProcedures
        '
        Me.rbtnStoredProcedures.Location = New System.Drawing.Point(8, 20)
        Me.rbtnStoredProcedures.Name = "rbtnStoredProcedures"
        Me.rbtnStoredProcedures.Size = New System.Drawing.Size(128, 24)
        Me.rbtnStoredProcedures.TabIndex = 21
        Me.rbtnStoredProcedures.TabStop = True
        Me.rbtnStoredProcedures.Text = "&Stored procedures"
        '
        'rbtn11
        '
        Me.rbtn11.Location = New System.Drawing.Point(8, 42)
        Me.rbtn11.Name = "rbtn11"
        Me.rbtn11.Size = New System.Drawing.Size(50, 24)
        Me.rbtn11.TabIndex = 14
        Me.rbtn11.Text = "&1.1"
        '
        'rbtn20
        '
        Me.rbtn20.Location = New System.Drawing.Point(8, 20)
        Me.rbtn20.Name = "rbtn20"
        Me.rbtn20.Size = New System.Drawing.Size(73, 24)
        Me.rbtn20.TabIndex = 13
        Me.rbtn20.Text = "&2.0 / 3.0"
        '
        'gbxAdvancedSettings
        '
        Me.gbxAdvancedSettings.Controls.Add(Me.lblAppNameSpaceVal)
        Me.gbxAdvancedSettings.Controls.Add(Me.lblVirtualDir)
        Me.gbxAdvancedSettings.Controls.Add(Me.lblNamespace)
        Me.gbxAdvancedSettings.Controls.Add(Me.txtAppVirtualDirectory)
        Me.gbxAdvancedSettings.Controls.Add(Me.txtAppNamespace)
        Me.gbxAdvancedSettings.Controls.Add(Me.userApplicationNameSpaceTip)
        Me.gbxAdvancedSettings.Controls.Add(Me.virtualDirectoryNameTip)
        Me.gbxAdvancedSettings.Location = New System.Drawing.Point(8, 340)
        Me.gbxAdvancedSettings.Name = "gbxAdvancedSettings"
        Me.gbxAdvancedSettings.Size = New System.Drawing.Size(724, 47)
        Me.gbxAdvancedSettings.TabIndex = 36
        Me.gbxAdvancedSettings.TabStop = False
        Me.gbxAdvancedSettings.Text = "Namespace and Virtual Directory"
        '
        'lblAppNameSpaceVal
        '
        Me.lblAppNameSpaceVal.Location = New System.Drawing.Point(763, 19)
        Me.lblAppNameSpaceVal.Name = "lblAppNameSpaceVal"
        Me.lblAppNameSpaceVal.Size = New System.Drawing.Size(157, 20)
        Me.lblAppNameSpaceVal.TabIndex = 29
        Me.lblAppNameSpaceVal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVirtualDir
        '
        Me.lblVirtualDir.Location = New System.Drawing.Point(326, 19)
        Me.lblVirtualDir.Name = "lblVirtualDir"
        Me.lblVirtualDir.Size = New System.Drawing.Size(118, 20)
        Me.lblVirtualDir.TabIndex = 40
        Me.lblVirtualDir.Text = "&Virtual directory name:"
        Me.lblVirtualDir.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNamespace
        '
        Me.lblNamespace.Location = New System.Drawing.Point(8, 19)
        Me.lblNamespace.Name = "lblNamespace"
        Me.lblNamespace.Size = New System.Drawing.Size(128, 20)
        Me.lblNamespace.TabIndex = 37
        Me.lblNamespace.Text = "A&pplication namespace:"
        Me.lblNamespace.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAppVirtualDirectory
        '
        Me.txtAppVirtualDirectory.Location = New System.Drawing.Point(449, 19)
        Me.txtAppVirtualDirectory.Name = "txtAppVirtualDirectory"
        Me.txtAppVirtualDirectory.Size = New System.Drawing.Size(157, 20)
        Me.txtAppVirtualDirectory.TabIndex = 41
        Me.txtAppVirtualDirectory.Text = ""
        '
        'txtAppNamespace
        '
        Me.txtAppNamespace.Location = New System.Drawing.Point(143, 19)
        Me.txtAppNamespace.Name = "txtAppNamespace"
        Me.txtAppNamespace.Size = New System.Drawing.Size(157, 20)
        Me.txtAppNamespace.TabIndex = 38
        Me.txtAppNamespace.Text = ""
        '
        'userApplicationNameSpaceTip
        '
        Me.userApplicationNameSpaceTip.AutomaticDelay = 100
        Me.userApplicationNameSpaceTip.AutoPopDelay = 30000
        Me.userApplicationNameSpaceTip.InfoText = ""
        Me.userApplicationNameSpaceTip.InitialDelay = 100
        Me.userApplicationNameSpaceTip.Location = New System.Drawing.Point(301, 21)
        Me.userApplicationNameSpaceTip.Name = "userApplicationNameSpaceTip"
        Me.userApplicationNameSpaceTip.Size = New System.Drawing.Size(16, 16)
        Me.userApplicationNameSpaceTip.TabIndex = 39
        Me.userApplicationNameSpaceTip.TabStop = False
        '
        'virtualDirectoryNameTip
        '
        Me.virtualDirectoryNameTip.AutomaticDelay = 100
        Me.virtualDirectoryNameTip.AutoPopDelay = 30000
        Me.virtualDirectoryNameTip.InfoText = ""
        Me.virtualDirectoryNameTip.InitialDelay = 100
        Me.virtualDirectoryNameTip.Location = New System.Drawing.Point(608, 21)
        Me.virtualDirectoryNameTip.Name = "virtualDirectoryNameTip"
        Me.virtualDirectoryNameTip.Size = New System.Drawing.Size(16, 16)
        Me.virtualDirectoryNameTip.TabIndex = 42
        Me.virtualDirectoryNameTip.TabStop = False
        '
        'gbxApplication
        '
        Me.gbxApplication.Controls.Add(Me.tbxAppDirectoryVal)
        Me.gbxApplication.Controls.Add(Me.tbxAppNameVal)
        Me.gbxApplication.Controls.Add(Me.userApplicationDirectoryTip)
        Me.gbxApplication.Controls.Add(Me.userApplicationNameTip)
        Me.gbxApplication.Controls.Add(Me.btnBrowseFolder)
        Me.gbxApplication.Controls.Add(Me.lblAppName)
        Me.gbxApplication.Controls.Add(Me.lblAppDirectory)
        Me.gbxApplication.Controls.Add(Me.txtAppName)
        Me.gbxApplication.Controls.Add(Me.txtAppDirectory)
        Me.gbxApplication.Location = New System.Drawing.Point(8, 20)
        Me.gbxApplication.Name = "gbxApplication"
        Me.gbxApplication.Size = New System.Drawing.Size(724, 73)
        Me.gbxApplication.TabIndex = 1
        Me.gbxApplication.TabStop = False
        Me.gbxApplication.Text = "Application"
        '
        'tbxAppDirectoryVal
        '
        Me.tbxAppDirectoryVal.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbxAppDirectoryVal.Location = New System.Drawing.Point(145, 49)
        Me.tbxAppDirectoryVal.Name = "tbxAppDirectoryVal"
        Me.tbxAppDirectoryVal.ReadOnly = True
        Me.tbxAppDirectoryVal.Size = New System.Drawing.Size(565, 13)
        Me.tbxAppDirectoryVal.TabIndex = 6
        Me.tbxAppDirectoryVal.Text = ""
        Me.tbxAppDirectoryVal.Visible = False
        '
        'tbxAppNameVal
        '
        Me.tbxAppNameVal.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbxAppNameVal.Location = New System.Drawing.Point(145, 23)
        Me.tbxAppNameVal.Name = "tbxAppNameVal"
        Me.tbxAppNameVal.ReadOnly = True
        Me.tbxAppNameVal.Size = New System.Drawing.Size(192, 13)
        Me.tbxAppNameVal.TabIndex = 4
        Me.tbxAppNameVal.Text = ""
        Me.tbxAppNameVal.Visible = False
        '
        'userApplicationDirectoryTip
        '
        Me.userApplicationDirectoryTip.AutomaticDelay = 100
        Me.userApplicationDirectoryTip.AutoPopDelay = 30000
        Me.userApplicationDirectoryTip.InfoText = ""
        Me.userApplicationDirectoryTip.InitialDelay = 100
        Me.userApplicationDirectoryTip.Location = New System.Drawing.Point(542, 47)
        Me.userApplicationDirectoryTip.Name = "userApplicationDirectoryTip"
        Me.userApplicationDirectoryTip.Size = New System.Drawing.Size(16, 16)
        Me.userApplicationDirectoryTip.TabIndex = 41
        Me.userApplicationDirectoryTip.TabStop = False
        '
        'userApplicationNameTip
        '
        Me.userApplicationNameTip.AutomaticDelay = 100
        Me.userApplicationNameTip.AutoPopDelay = 30000
        Me.userApplicationNameTip.InfoText = ""
        Me.userApplicationNameTip.InitialDelay = 100
        Me.userApplicationNameTip.Location = New System.Drawing.Point(342, 22)
        Me.userApplicationNameTip.Name = "userApplicationNameTip"
        Me.userApplicationNameTip.Size = New System.Drawing.Size(16, 16)
        Me.userApplicationNameTip.TabIndex = 40
        Me.userApplicationNameTip.TabStop = False
        '
        'btnBrowseFolder
        '
        Me.btnBrowseFolder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowseFolder.Location = New System.Drawing.Point(472, 44)
        Me.btnBrowseFolder.Name = "btnBrowseFolder"
        Me.btnBrowseFolder.Size = New System.Drawing.Size(64, 23)
        Me.btnBrowseFolder.TabIndex = 8
        Me.btnBrowseFolder.Text = "B&rowse..."
        '
        'lblAppName
        '
        Me.lblAppName.AutoSize = True
        Me.lblAppName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAppName.Location = New System.Drawing.Point(8, 22)
        Me.lblAppName.Name = "lblAppName"
        Me.lblAppName.Size = New System.Drawing.Size(94, 16)
        Me.lblAppName.TabIndex = 2
        Me.lblAppName.Text = "&Application name:"
        Me.lblAppName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAppDirectory
        '
        Me.lblAppDirectory.AutoSize = True
        Me.lblAppDirectory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAppDirectory.Location = New System.Drawing.Point(8, 48)
        Me.lblAppDirectory.Name = "lblAppDirectory"
        Me.lblAppDirectory.Size = New System.Drawing.Size(94, 16)
        Me.lblAppDirectory.TabIndex = 3
        Me.lblAppDirectory.Text = "Applica&tion folder:"
        Me.lblAppDirectory.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAppName
        '
        Me.txtAppName.Location = New System.Drawing.Point(145, 20)
        Me.txtAppName.Name = "txtAppName"
        Me.txtAppName.Size = New System.Drawing.Size(192, 20)
        Me.txtAppName.TabIndex = 5
        Me.txtAppName.Text = ""
        '
        'txtAppDirectory
        '
        Me.txtAppDirectory.Location = New System.Drawing.Point(145, 46)
        Me.txtAppDirectory.Name = "txtAppDirectory"
        Me.txtAppDirectory.Size = New System.Drawing.Size(320, 20)
        Me.txtAppDirectory.TabIndex = 7
        Me.txtAppDirectory.Text = ""
        '
        'gbxCodeLanguage
        '
        Me.gbxCodeLanguage.Controls.Add(Me.rbtnCSharp)
        Me.gbxCodeLanguage.Controls.Add(Me.rbtnVisualBasic)
        Me.gbxCodeLanguage.Location = New System.Drawing.Point(8, 97)
        Me.gbxCodeLanguage.Name = "gbxCodeLanguage"
        Me.gbxCodeLanguage.Size = New System.Drawing.Size(200, 70)
        Me.gbxCodeLanguage.TabIndex = 9
        Me.gbxCodeLanguage.TabStop = False
        Me.gbxCodeLanguage.Text = "Code Language"
        '
        'gbxFramework
        '
        Me.gbxFramework.Controls.Add(Me.rbtn20)
        Me.gbxFramework.Controls.Add(Me.rbtn11)
        Me.gbxFramework.Location = New System.Drawing.Point(213, 97)
        Me.gbxFramework.Name = "gbxFramework"
        Me.gbxFramework.Size = New System.Drawing.Size(110, 70)
        Me.gbxFramework.TabIndex = 12
        Me.gbxFramework.TabStop = False
        Me.gbxFramework.Text = ".NET Framework"
        '
        'gbxCompiler
        '
        Me.gbxCompiler.Controls.Add(Me.pnlFramework20Compiler)
        Me.gbxCompiler.Controls.Add(Me.rbtn2003)
        Me.gbxCompiler.Controls.Add(Me.rbtnCsc)
        Me.gbxCompiler.Controls.Add(Me.rbtnVbc)
        Me.gbxCompiler.Location = New System.Drawing.Point(328, 97)
        Me.gbxCompiler.Name = "gbxCompiler"
        Me.gbxCompiler.Size = New System.Drawing.Size(218, 70)
        Me.gbxCompiler.TabIndex = 15
        Me.gbxCompiler.TabStop = False
        Me.gbxCompiler.Text = "Compiler"
        '
        'pnlFramework20Compiler
        '
        Me.pnlFramework20Compiler.Controls.Add(Me.lblVS2005Project)
        Me.pnlFramework20Compiler.Controls.Add(Me.lblDefaultNetCompiler)
        Me.pnlFramework20Compiler.Location = New System.Drawing.Point(8, 20)
        Me.pnlFramework20Compiler.Name = "pnlFramework20Compiler"
        Me.pnlFramework20Compiler.Size = New System.Drawing.Size(196, 47)
        Me.pnlFramework20Compiler.TabIndex = 20
        '
        'lblVS2005Project
        '
        Me.lblVS2005Project.Location = New System.Drawing.Point(5, 27)
        Me.lblVS2005Project.Name = "lblVS2005Project"
        Me.lblVS2005Project.Size = New System.Drawing.Size(185, 16)
        Me.lblVS2005Project.TabIndex = 1
        Me.lblVS2005Project.Text = "• Visual Studio 2005 project format"
        '
        'lblDefaultNetCompiler
        '
        Me.lblDefaultNetCompiler.Location = New System.Drawing.Point(5, 5)
        Me.lblDefaultNetCompiler.Name = "lblDefaultNetCompiler"
        Me.lblDefaultNetCompiler.Size = New System.Drawing.Size(185, 16)
        Me.lblDefaultNetCompiler.TabIndex = 0
        Me.lblDefaultNetCompiler.Text = "• Default .NET compiler"
        '
        'gbxSQLGeneration
        '
        Me.gbxSQLGeneration.Controls.Add(Me.rbtnStoredProcedures)
        Me.gbxSQLGeneration.Controls.Add(Me.rbtnInline)
        Me.gbxSQLGeneration.Location = New System.Drawing.Point(550, 97)
        Me.gbxSQLGeneration.Name = "gbxSQLGeneration"
        Me.gbxSQLGeneration.Size = New System.Drawing.Size(182, 70)
        Me.gbxSQLGeneration.TabIndex = 20
        Me.gbxSQLGeneration.TabStop = False
        Me.gbxSQLGeneration.Text = "SQL Statement Generation"
        '
        'ApplicationInfoStep
        '
        Me.Controls.Add(Me.gbxSQLGeneration)
        Me.Controls.Add(Me.gbxCompiler)
        Me.Controls.Add(Me.gbxFramework)
        Me.Controls.Add(Me.gbxCodeLanguage)
        Me.Controls.Add(Me.gbxApplication)
        Me.Controls.Add(Me.gbxLanguageLocalization)
        Me.Controls.Add(Me.gbxAdvancedSettings)
        Me.Controls.Add(Me.chkDummyForEnter)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Name = "ApplicationInfoStep"
        Me.Size = New System.Drawing.Size(700, 387)
        Me.StepDescription = "Select your application settings."
        Me.StepTitle = "Application Information"
        Me.Controls.SetChildIndex(Me.chkDummyForEnter, 0)
        Me.Controls.SetChildIndex(Me.gbxAdvancedSettings, 0)
        Me.Controls.SetChildIndex(Me.gbxLanguageLocalization, 0)
        Me.Controls.SetChildIndex(Me.gbxApplication, 0)
        Me.Controls.SetChildIndex(Me.gbxCodeLanguage, 0)
        Me.Controls.SetChildIndex(Me.gbxFramework, 0)
        Me.Controls.SetChildIndex(Me.gbxCompiler, 0)
        Me.Controls.SetChildIndex(Me.gbxSQLGeneration, 0)
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        Me.gbxLanguageLocalization.ResumeLayout(False)
        Me.gbxAdvancedSettings.ResumeLayout(False)
        Me.gbxApplication.ResumeLayout(False)
        Me.gbxCodeLanguage.ResumeLayout(False)
        Me.gbxFramework.ResumeLayout(False)
        Me.gbxCompiler.ResumeLayout(False)
        Me.pnlFramework20Compiler.ResumeLayout(False)
        Me.gbxSQLGeneration.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
