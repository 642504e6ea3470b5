Namespace DesignerUI
Partial Public Class PagesSecurityStep
	Inherits TSWizards.BaseStep

	Friend WithEvents tbxQty As System.Windows.Forms.TextBox
	Friend WithEvents lblToThesePages As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents lblSearchText As System.Windows.Forms.Label
	Friend WithEvents tbxPattern As System.Windows.Forms.TextBox
	Friend WithEvents csInfoTipPagesSecurity As InfoIconControl
	Friend WithEvents gbxRoleControls As System.Windows.Forms.GroupBox
	Friend WithEvents gbxPages As System.Windows.Forms.GroupBox

#Region "Windows Form Designer specific variables"

	''' <summary>
	''' Required designer variable.
	''' </summary>
	Friend ComponentContainer As System.ComponentModel.IContainer

#End Region

	Friend WithEvents SecuritySettings1 As SecuritySettings
	Friend WithEvents pnlMainBody As System.Windows.Forms.Panel
	Friend WithEvents pnlPages As System.Windows.Forms.Panel
	Friend WithEvents pnlSecurity As System.Windows.Forms.Panel
	Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
	Friend WithEvents dgPages As GalvaVik.DesignerUI.U.PagesGridControl
	Friend WithEvents lblSelectPages As System.Windows.Forms.Label
	Friend WithEvents lblPermissions As System.Windows.Forms.Label
	Friend WithEvents cbxShowFolders As System.Windows.Forms.CheckBox
	Friend WithEvents btnReset As System.Windows.Forms.Button
	Friend WithEvents btnSet As System.Windows.Forms.Button
	Friend WithEvents pnlButtons As System.Windows.Forms.Panel
	Friend WithEvents btnOK As System.Windows.Forms.Button

End Class

Partial Friend Class SecuritySummaryStep
	Inherits TSWizards.BaseStep

	Friend WithEvents lblInstructions As System.Windows.Forms.Label

	'UserControl overrides dispose to clean up the component list.
	Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (ComponentContainer Is Nothing) Then
				ComponentContainer.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

#Region "Windows Form Designer specific variables"

	'Required by the Windows Form Designer
	Friend ComponentContainer As System.ComponentModel.IContainer

#End Region

#Region "Windows Form Designer Generated Code"

	'Required by the Windows Form Designer
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.lblInstructions = New System.Windows.Forms.Label
		Me.pnlStepDescription.SuspendLayout()
		Me.SuspendLayout()
		'
		'lblStepDescription
		'
		Me.lblStepDescription.Text = "Click Finish to apply your application security settings."
		'
		'lblInstructions
		'
		Me.lblInstructions.Location = New System.Drawing.Point(0, 48)
		Me.lblInstructions.Name = "lblInstructions"
		Me.lblInstructions.Size = New System.Drawing.Size(424, 32)
		Me.lblInstructions.TabIndex = 1
		Me.lblInstructions.Text = "You can customize security settings for individual controls via the Security tab " & _
			"in the Properties dialog."
		'
		'SecuritySummaryStep
		'
		Me.Controls.Add(Me.lblInstructions)
		Me.Name = "RBSFinishStep"
		Me.PreviousStep = "Step4"
		Me.StepDescription = "Click Finish to apply your application security settings."
		Me.StepTitle = "Finish"
		Me.Controls.SetChildIndex(Me.lblInstructions, 0)
		Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
		Me.pnlStepDescription.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class

Partial Friend Class SecurityModeStep
    Inherits TSWizards.BaseStep

#Region "Friend fields"

    Friend WithEvents imgFreeEditionDB As InfoIconControl
    Friend WithEvents imgProEditionDB As InfoIconControl
    Friend WithEvents imgEnterpriseEditionDB As InfoIconControl
    Friend WithEvents imgEnterpriseEditionAD As InfoIconControl
    Friend WithEvents imgProEditionAD As InfoIconControl
    Friend WithEvents imgFreeEditionAD As InfoIconControl
    Friend WithEvents cbxTestMode As System.Windows.Forms.CheckBox

#End Region

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso ComponentsContainer IsNot Nothing Then
                ComponentsContainer.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#Region "Windows Form Designer specific variables"

    'Required by the Windows Form Designer
    Friend ComponentsContainer As System.ComponentModel.IContainer
    Friend WithEvents noneTip As InfoIconControl
    Friend WithEvents rbtnRoleBasedSecurity As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnActiveDirectorySecurity As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnWindowsSecurity As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnASPMemSecurity As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnNoneSecurity As System.Windows.Forms.RadioButton
    Friend WithEvents gbxAuthentication As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnProprietoryRoles As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnAzMan As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnWindowsRoles As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnASPMemRoles As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnNoneRoles As System.Windows.Forms.RadioButton
    Friend WithEvents gbxRoles As System.Windows.Forms.GroupBox

#End Region


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ComponentsContainer = New System.ComponentModel.Container()
        Me.tbxQty = New System.Windows.Forms.TextBox()
        Me.lblToThesePages = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblSearchText = New System.Windows.Forms.Label()
        Me.tbxPattern = New System.Windows.Forms.TextBox()
        Me.csInfoTipPagesSecurity = New InfoIconControl()
        Me.gbxRoleControls = New System.Windows.Forms.GroupBox()
        Me.gbxPages = New System.Windows.Forms.GroupBox()
        Me.pnlMainBody = New System.Windows.Forms.Panel()
        Me.pnlPages = New System.Windows.Forms.Panel()
        Me.pnlSecurity = New System.Windows.Forms.Panel()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.lblSelectPages = New System.Windows.Forms.Label()
        Me.lblPermissions = New System.Windows.Forms.Label()
        Me.cbxShowFolders = New System.Windows.Forms.CheckBox()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.btnSet = New System.Windows.Forms.Button()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.imgFreeEditionDB = New InfoIconControl()
        Me.imgProEditionDB = New InfoIconControl()
        Me.imgEnterpriseEditionDB = New InfoIconControl()
        Me.imgEnterpriseEditionAD = New InfoIconControl()
        Me.imgProEditionAD = New InfoIconControl()
        Me.imgFreeEditionAD = New InfoIconControl()
        Me.cbxTestMode = New System.Windows.Forms.CheckBox()
        Me.noneTip = New InfoIconControl()
        Me.rbtnRoleBasedSecurity = New System.Windows.Forms.RadioButton()
        Me.rbtnActiveDirectorySecurity = New System.Windows.Forms.RadioButton()
        Me.rbtnWindowsSecurity = New System.Windows.Forms.RadioButton()
        Me.rbtnASPMemSecurity = New System.Windows.Forms.RadioButton()
        Me.rbtnNoneSecurity = New System.Windows.Forms.RadioButton()
        Me.gbxAuthentication = New System.Windows.Forms.GroupBox()
        Me.rbtnProprietoryRoles = New System.Windows.Forms.RadioButton()
        Me.rbtnAzMan = New System.Windows.Forms.RadioButton()
        Me.rbtnWindowsRoles = New System.Windows.Forms.RadioButton()
        Me.rbtnASPMemRoles = New System.Windows.Forms.RadioButton()
        Me.rbtnNoneRoles = New System.Windows.Forms.RadioButton()
        Me.gbxRoles = New System.Windows.Forms.GroupBox()
        Me.SuspendLayout()
        '
        'tbxQty
        '
        Me.tbxQty.Name = "tbxQty"
        Me.tbxQty.Location = New System.Drawing.Point(8, 8)
        Me.tbxQty.Size = New System.Drawing.Size(320, 20)
        Me.tbxQty.TabIndex = 0
        Me.Controls.Add(Me.tbxQty)
        '
        'lblToThesePages
        '
        Me.lblToThesePages.Name = "lblToThesePages"
        Me.lblToThesePages.Location = New System.Drawing.Point(8, 34)
        Me.lblToThesePages.Size = New System.Drawing.Size(320, 20)
        Me.lblToThesePages.TabIndex = 1
        Me.lblToThesePages.Text = "To These Pages"
        Me.Controls.Add(Me.lblToThesePages)
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.Location = New System.Drawing.Point(8, 60)
        Me.Label2.Size = New System.Drawing.Size(320, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Label2"
        Me.Controls.Add(Me.Label2)
        '
        'lblSearchText
        '
        Me.lblSearchText.Name = "lblSearchText"
        Me.lblSearchText.Location = New System.Drawing.Point(8, 86)
        Me.lblSearchText.Size = New System.Drawing.Size(320, 20)
        Me.lblSearchText.TabIndex = 3
        Me.lblSearchText.Text = "Search Text"
        Me.Controls.Add(Me.lblSearchText)
        '
        'tbxPattern
        '
        Me.tbxPattern.Name = "tbxPattern"
        Me.tbxPattern.Location = New System.Drawing.Point(8, 112)
        Me.tbxPattern.Size = New System.Drawing.Size(320, 20)
        Me.tbxPattern.TabIndex = 4
        Me.Controls.Add(Me.tbxPattern)
        '
        'csInfoTipPagesSecurity
        '
        Me.csInfoTipPagesSecurity.Name = "csInfoTipPagesSecurity"
        Me.csInfoTipPagesSecurity.Location = New System.Drawing.Point(8, 138)
        Me.csInfoTipPagesSecurity.Size = New System.Drawing.Size(16, 16)
        Me.csInfoTipPagesSecurity.TabIndex = 5
        Me.Controls.Add(Me.csInfoTipPagesSecurity)
        '
        'gbxRoleControls
        '
        Me.gbxRoleControls.Name = "gbxRoleControls"
        Me.gbxRoleControls.Location = New System.Drawing.Point(8, 160)
        Me.gbxRoleControls.Size = New System.Drawing.Size(320, 96)
        Me.gbxRoleControls.TabIndex = 6
        Me.gbxRoleControls.Text = "Gbx Role Controls"
        Me.Controls.Add(Me.gbxRoleControls)
        '
        'gbxPages
        '
        Me.gbxPages.Name = "gbxPages"
        Me.gbxPages.Location = New System.Drawing.Point(8, 262)
        Me.gbxPages.Size = New System.Drawing.Size(320, 96)
        Me.gbxPages.TabIndex = 7
        Me.gbxPages.Text = "Gbx Pages"
        Me.Controls.Add(Me.gbxPages)
        '
        'pnlMainBody
        '
        Me.pnlMainBody.Name = "pnlMainBody"
        Me.pnlMainBody.Location = New System.Drawing.Point(8, 364)
        Me.pnlMainBody.Size = New System.Drawing.Size(320, 96)
        Me.pnlMainBody.TabIndex = 8
        Me.Controls.Add(Me.pnlMainBody)
        '
        'pnlPages
        '
        Me.pnlPages.Name = "pnlPages"
        Me.pnlPages.Location = New System.Drawing.Point(8, 466)
        Me.pnlPages.Size = New System.Drawing.Size(320, 96)
        Me.pnlPages.TabIndex = 9
        Me.Controls.Add(Me.pnlPages)
        '
        'pnlSecurity
        '
        Me.pnlSecurity.Name = "pnlSecurity"
        Me.pnlSecurity.Location = New System.Drawing.Point(8, 568)
        Me.pnlSecurity.Size = New System.Drawing.Size(320, 96)
        Me.pnlSecurity.TabIndex = 10
        Me.Controls.Add(Me.pnlSecurity)
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Location = New System.Drawing.Point(8, 670)
        Me.chkSelectAll.Size = New System.Drawing.Size(320, 20)
        Me.chkSelectAll.TabIndex = 11
        Me.chkSelectAll.Text = "Select All"
        Me.Controls.Add(Me.chkSelectAll)
        '
        'lblSelectPages
        '
        Me.lblSelectPages.Name = "lblSelectPages"
        Me.lblSelectPages.Location = New System.Drawing.Point(8, 696)
        Me.lblSelectPages.Size = New System.Drawing.Size(320, 20)
        Me.lblSelectPages.TabIndex = 12
        Me.lblSelectPages.Text = "Select Pages"
        Me.Controls.Add(Me.lblSelectPages)
        '
        'lblPermissions
        '
        Me.lblPermissions.Name = "lblPermissions"
        Me.lblPermissions.Location = New System.Drawing.Point(8, 722)
        Me.lblPermissions.Size = New System.Drawing.Size(320, 20)
        Me.lblPermissions.TabIndex = 13
        Me.lblPermissions.Text = "Permissions"
        Me.Controls.Add(Me.lblPermissions)
        '
        'cbxShowFolders
        '
        Me.cbxShowFolders.Name = "cbxShowFolders"
        Me.cbxShowFolders.Location = New System.Drawing.Point(8, 748)
        Me.cbxShowFolders.Size = New System.Drawing.Size(320, 20)
        Me.cbxShowFolders.TabIndex = 14
        Me.cbxShowFolders.Text = "Show Folders"
        Me.Controls.Add(Me.cbxShowFolders)
        '
        'btnReset
        '
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Location = New System.Drawing.Point(8, 774)
        Me.btnReset.Size = New System.Drawing.Size(90, 24)
        Me.btnReset.TabIndex = 15
        Me.btnReset.Text = "Reset"
        Me.Controls.Add(Me.btnReset)
        '
        'btnSet
        '
        Me.btnSet.Name = "btnSet"
        Me.btnSet.Location = New System.Drawing.Point(8, 804)
        Me.btnSet.Size = New System.Drawing.Size(90, 24)
        Me.btnSet.TabIndex = 16
        Me.btnSet.Text = "Set"
        Me.Controls.Add(Me.btnSet)
        '
        'pnlButtons
        '
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Location = New System.Drawing.Point(8, 834)
        Me.pnlButtons.Size = New System.Drawing.Size(320, 96)
        Me.pnlButtons.TabIndex = 17
        Me.Controls.Add(Me.pnlButtons)
        '
        'btnOK
        '
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Location = New System.Drawing.Point(8, 936)
        Me.btnOK.Size = New System.Drawing.Size(90, 24)
        Me.btnOK.TabIndex = 18
        Me.btnOK.Text = "OK"
        Me.Controls.Add(Me.btnOK)
        '
        'lblInstructions
        '
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Location = New System.Drawing.Point(8, 966)
        Me.lblInstructions.Size = New System.Drawing.Size(320, 20)
        Me.lblInstructions.TabIndex = 19
        Me.lblInstructions.Text = "Instructions"
        Me.Controls.Add(Me.lblInstructions)
        '
        'imgFreeEditionDB
        '
        Me.imgFreeEditionDB.Name = "imgFreeEditionDB"
        Me.imgFreeEditionDB.Location = New System.Drawing.Point(8, 992)
        Me.imgFreeEditionDB.Size = New System.Drawing.Size(16, 16)
        Me.imgFreeEditionDB.TabIndex = 20
        Me.Controls.Add(Me.imgFreeEditionDB)
        '
        'imgProEditionDB
        '
        Me.imgProEditionDB.Name = "imgProEditionDB"
        Me.imgProEditionDB.Location = New System.Drawing.Point(8, 1014)
        Me.imgProEditionDB.Size = New System.Drawing.Size(16, 16)
        Me.imgProEditionDB.TabIndex = 21
        Me.Controls.Add(Me.imgProEditionDB)
        '
        'imgEnterpriseEditionDB
        '
        Me.imgEnterpriseEditionDB.Name = "imgEnterpriseEditionDB"
        Me.imgEnterpriseEditionDB.Location = New System.Drawing.Point(8, 1036)
        Me.imgEnterpriseEditionDB.Size = New System.Drawing.Size(16, 16)
        Me.imgEnterpriseEditionDB.TabIndex = 22
        Me.Controls.Add(Me.imgEnterpriseEditionDB)
        '
        'imgEnterpriseEditionAD
        '
        Me.imgEnterpriseEditionAD.Name = "imgEnterpriseEditionAD"
        Me.imgEnterpriseEditionAD.Location = New System.Drawing.Point(8, 1058)
        Me.imgEnterpriseEditionAD.Size = New System.Drawing.Size(16, 16)
        Me.imgEnterpriseEditionAD.TabIndex = 23
        Me.Controls.Add(Me.imgEnterpriseEditionAD)
        '
        'imgProEditionAD
        '
        Me.imgProEditionAD.Name = "imgProEditionAD"
        Me.imgProEditionAD.Location = New System.Drawing.Point(8, 1080)
        Me.imgProEditionAD.Size = New System.Drawing.Size(16, 16)
        Me.imgProEditionAD.TabIndex = 24
        Me.Controls.Add(Me.imgProEditionAD)
        '
        'imgFreeEditionAD
        '
        Me.imgFreeEditionAD.Name = "imgFreeEditionAD"
        Me.imgFreeEditionAD.Location = New System.Drawing.Point(8, 1102)
        Me.imgFreeEditionAD.Size = New System.Drawing.Size(16, 16)
        Me.imgFreeEditionAD.TabIndex = 25
        Me.Controls.Add(Me.imgFreeEditionAD)
        '
        'cbxTestMode
        '
        Me.cbxTestMode.Name = "cbxTestMode"
        Me.cbxTestMode.Location = New System.Drawing.Point(8, 1124)
        Me.cbxTestMode.Size = New System.Drawing.Size(320, 20)
        Me.cbxTestMode.TabIndex = 26
        Me.cbxTestMode.Text = "Test Mode"
        Me.Controls.Add(Me.cbxTestMode)
        '
        'noneTip
        '
        Me.noneTip.Name = "noneTip"
        Me.noneTip.Location = New System.Drawing.Point(8, 1150)
        Me.noneTip.Size = New System.Drawing.Size(16, 16)
        Me.noneTip.TabIndex = 27
        Me.Controls.Add(Me.noneTip)
        '
        'rbtnRoleBasedSecurity
        '
        Me.rbtnRoleBasedSecurity.Name = "rbtnRoleBasedSecurity"
        Me.rbtnRoleBasedSecurity.Location = New System.Drawing.Point(8, 1172)
        Me.rbtnRoleBasedSecurity.Size = New System.Drawing.Size(320, 20)
        Me.rbtnRoleBasedSecurity.TabIndex = 28
        Me.rbtnRoleBasedSecurity.Text = "Role Based Security"
        Me.Controls.Add(Me.rbtnRoleBasedSecurity)
        '
        'rbtnActiveDirectorySecurity
        '
        Me.rbtnActiveDirectorySecurity.Name = "rbtnActiveDirectorySecurity"
        Me.rbtnActiveDirectorySecurity.Location = New System.Drawing.Point(8, 1198)
        Me.rbtnActiveDirectorySecurity.Size = New System.Drawing.Size(320, 20)
        Me.rbtnActiveDirectorySecurity.TabIndex = 29
        Me.rbtnActiveDirectorySecurity.Text = "Active Directory Security"
        Me.Controls.Add(Me.rbtnActiveDirectorySecurity)
        '
        'rbtnWindowsSecurity
        '
        Me.rbtnWindowsSecurity.Name = "rbtnWindowsSecurity"
        Me.rbtnWindowsSecurity.Location = New System.Drawing.Point(8, 1224)
        Me.rbtnWindowsSecurity.Size = New System.Drawing.Size(320, 20)
        Me.rbtnWindowsSecurity.TabIndex = 30
        Me.rbtnWindowsSecurity.Text = "Windows Security"
        Me.Controls.Add(Me.rbtnWindowsSecurity)
        '
        'rbtnASPMemSecurity
        '
        Me.rbtnASPMemSecurity.Name = "rbtnASPMemSecurity"
        Me.rbtnASPMemSecurity.Location = New System.Drawing.Point(8, 1250)
        Me.rbtnASPMemSecurity.Size = New System.Drawing.Size(320, 20)
        Me.rbtnASPMemSecurity.TabIndex = 31
        Me.rbtnASPMemSecurity.Text = "ASPMem Security"
        Me.Controls.Add(Me.rbtnASPMemSecurity)
        '
        'rbtnNoneSecurity
        '
        Me.rbtnNoneSecurity.Name = "rbtnNoneSecurity"
        Me.rbtnNoneSecurity.Location = New System.Drawing.Point(8, 1276)
        Me.rbtnNoneSecurity.Size = New System.Drawing.Size(320, 20)
        Me.rbtnNoneSecurity.TabIndex = 32
        Me.rbtnNoneSecurity.Text = "None Security"
        Me.Controls.Add(Me.rbtnNoneSecurity)
        '
        'gbxAuthentication
        '
        Me.gbxAuthentication.Name = "gbxAuthentication"
        Me.gbxAuthentication.Location = New System.Drawing.Point(8, 1302)
        Me.gbxAuthentication.Size = New System.Drawing.Size(320, 96)
        Me.gbxAuthentication.TabIndex = 33
        Me.gbxAuthentication.Text = "Gbx Authentication"
        Me.Controls.Add(Me.gbxAuthentication)
        '
        'rbtnProprietoryRoles
        '
        Me.rbtnProprietoryRoles.Name = "rbtnProprietoryRoles"
        Me.rbtnProprietoryRoles.Location = New System.Drawing.Point(8, 1404)
        Me.rbtnProprietoryRoles.Size = New System.Drawing.Size(320, 20)
        Me.rbtnProprietoryRoles.TabIndex = 34
        Me.rbtnProprietoryRoles.Text = "Proprietory Roles"
        Me.Controls.Add(Me.rbtnProprietoryRoles)
        '
        'rbtnAzMan
        '
        Me.rbtnAzMan.Name = "rbtnAzMan"
        Me.rbtnAzMan.Location = New System.Drawing.Point(8, 1430)
        Me.rbtnAzMan.Size = New System.Drawing.Size(320, 20)
        Me.rbtnAzMan.TabIndex = 35
        Me.rbtnAzMan.Text = "Az Man"
        Me.Controls.Add(Me.rbtnAzMan)
        '
        'rbtnWindowsRoles
        '
        Me.rbtnWindowsRoles.Name = "rbtnWindowsRoles"
        Me.rbtnWindowsRoles.Location = New System.Drawing.Point(8, 1456)
        Me.rbtnWindowsRoles.Size = New System.Drawing.Size(320, 20)
        Me.rbtnWindowsRoles.TabIndex = 36
        Me.rbtnWindowsRoles.Text = "Windows Roles"
        Me.Controls.Add(Me.rbtnWindowsRoles)
        '
        'rbtnASPMemRoles
        '
        Me.rbtnASPMemRoles.Name = "rbtnASPMemRoles"
        Me.rbtnASPMemRoles.Location = New System.Drawing.Point(8, 1482)
        Me.rbtnASPMemRoles.Size = New System.Drawing.Size(320, 20)
        Me.rbtnASPMemRoles.TabIndex = 37
        Me.rbtnASPMemRoles.Text = "ASPMem Roles"
        Me.Controls.Add(Me.rbtnASPMemRoles)
        '
        'rbtnNoneRoles
        '
        Me.rbtnNoneRoles.Name = "rbtnNoneRoles"
        Me.rbtnNoneRoles.Location = New System.Drawing.Point(8, 1508)
        Me.rbtnNoneRoles.Size = New System.Drawing.Size(320, 20)
        Me.rbtnNoneRoles.TabIndex = 38
        Me.rbtnNoneRoles.Text = "None Roles"
        Me.Controls.Add(Me.rbtnNoneRoles)
        '
        'gbxRoles
        '
        Me.gbxRoles.Name = "gbxRoles"
        Me.gbxRoles.Location = New System.Drawing.Point(8, 1534)
        Me.gbxRoles.Size = New System.Drawing.Size(320, 96)
        Me.gbxRoles.TabIndex = 39
        Me.gbxRoles.Text = "Gbx Roles"
        Me.Controls.Add(Me.gbxRoles)
        '
        'SecurityModeStep
        '
        Me.SecuritySettings1 = New SecuritySettings()
        Me.SecuritySettings1.Name = "SecuritySettings1"
        Me.SecuritySettings1.Location = New System.Drawing.Point(8, 1636)
        Me.SecuritySettings1.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.SecuritySettings1)
        Me.dgPages = New GalvaVik.DesignerUI.U.PagesGridControl()
        Me.dgPages.Name = "dgPages"
        Me.dgPages.Location = New System.Drawing.Point(8, 1738)
        Me.dgPages.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.dgPages)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 640)
        Me.Name = "SecurityModeStep"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
