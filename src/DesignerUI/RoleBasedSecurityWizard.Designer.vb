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
	Friend WithEvents dgPages As GalvaVik.DesignerUI.SecurityWizardGrids.PagesGridControl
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
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.imgFreeEditionDB = New InfoIconControl()
        Me.imgProEditionDB = New InfoIconControl()
        Me.imgEnterpriseEditionDB = New InfoIconControl()
        Me.imgEnterpriseEditionAD = New InfoIconControl()
        Me.imgProEditionAD = New InfoIconControl()
        Me.imgFreeEditionAD = New InfoIconControl()
        Me.cbxTestMode = New System.Windows.Forms.CheckBox()
        Me.noneTip = New InfoIconControl()
        Me.gbxAuthentication = New System.Windows.Forms.GroupBox()
        Me.rbtnRoleBasedSecurity = New System.Windows.Forms.RadioButton()
        Me.rbtnActiveDirectorySecurity = New System.Windows.Forms.RadioButton()
        Me.rbtnWindowsSecurity = New System.Windows.Forms.RadioButton()
        Me.rbtnASPMemSecurity = New System.Windows.Forms.RadioButton()
        Me.rbtnNoneSecurity = New System.Windows.Forms.RadioButton()
        Me.gbxRoles = New System.Windows.Forms.GroupBox()
        Me.rbtnProprietoryRoles = New System.Windows.Forms.RadioButton()
        Me.rbtnAzMan = New System.Windows.Forms.RadioButton()
        Me.rbtnWindowsRoles = New System.Windows.Forms.RadioButton()
        Me.rbtnASPMemRoles = New System.Windows.Forms.RadioButton()
        Me.rbtnNoneRoles = New System.Windows.Forms.RadioButton()
        Me.pnlStepDescription.SuspendLayout()
        Me.gbxAuthentication.SuspendLayout()
        Me.gbxRoles.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Text = "Select how users sign in to your application and where their roles are kept."
        '
        'lblInstructions
        '
        Me.lblInstructions.Location = New System.Drawing.Point(0, 32)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(432, 32)
        Me.lblInstructions.TabIndex = 0
        Me.lblInstructions.Text = "A database table of users leads on to the User and Roles steps; None turns sign-i" & _
            "n off for the application."
        '
        'gbxAuthentication
        '
        Me.gbxAuthentication.Controls.Add(Me.rbtnRoleBasedSecurity)
        Me.gbxAuthentication.Controls.Add(Me.rbtnActiveDirectorySecurity)
        Me.gbxAuthentication.Controls.Add(Me.rbtnWindowsSecurity)
        Me.gbxAuthentication.Controls.Add(Me.rbtnASPMemSecurity)
        Me.gbxAuthentication.Controls.Add(Me.rbtnNoneSecurity)
        Me.gbxAuthentication.Controls.Add(Me.noneTip)
        Me.gbxAuthentication.Location = New System.Drawing.Point(0, 72)
        Me.gbxAuthentication.Name = "gbxAuthentication"
        Me.gbxAuthentication.Size = New System.Drawing.Size(432, 150)
        Me.gbxAuthentication.TabIndex = 1
        Me.gbxAuthentication.TabStop = False
        Me.gbxAuthentication.Text = "Users sign in with"
        '
        'rbtnRoleBasedSecurity
        '
        Me.rbtnRoleBasedSecurity.Location = New System.Drawing.Point(16, 20)
        Me.rbtnRoleBasedSecurity.Name = "rbtnRoleBasedSecurity"
        Me.rbtnRoleBasedSecurity.Size = New System.Drawing.Size(400, 24)
        Me.rbtnRoleBasedSecurity.TabIndex = 0
        Me.rbtnRoleBasedSecurity.Text = "A &database table of users (user name and password)"
        '
        'rbtnActiveDirectorySecurity
        '
        Me.rbtnActiveDirectorySecurity.Location = New System.Drawing.Point(16, 44)
        Me.rbtnActiveDirectorySecurity.Name = "rbtnActiveDirectorySecurity"
        Me.rbtnActiveDirectorySecurity.Size = New System.Drawing.Size(400, 24)
        Me.rbtnActiveDirectorySecurity.TabIndex = 1
        Me.rbtnActiveDirectorySecurity.Text = "&Active Directory"
        '
        'rbtnWindowsSecurity
        '
        Me.rbtnWindowsSecurity.Location = New System.Drawing.Point(16, 68)
        Me.rbtnWindowsSecurity.Name = "rbtnWindowsSecurity"
        Me.rbtnWindowsSecurity.Size = New System.Drawing.Size(400, 24)
        Me.rbtnWindowsSecurity.TabIndex = 2
        Me.rbtnWindowsSecurity.Text = "&Windows authentication"
        '
        'rbtnASPMemSecurity
        '
        Me.rbtnASPMemSecurity.Location = New System.Drawing.Point(16, 92)
        Me.rbtnASPMemSecurity.Name = "rbtnASPMemSecurity"
        Me.rbtnASPMemSecurity.Size = New System.Drawing.Size(400, 24)
        Me.rbtnASPMemSecurity.TabIndex = 3
        Me.rbtnASPMemSecurity.Text = "ASP.NET &membership"
        '
        'rbtnNoneSecurity
        '
        Me.rbtnNoneSecurity.Location = New System.Drawing.Point(16, 116)
        Me.rbtnNoneSecurity.Name = "rbtnNoneSecurity"
        Me.rbtnNoneSecurity.Size = New System.Drawing.Size(120, 24)
        Me.rbtnNoneSecurity.TabIndex = 4
        Me.rbtnNoneSecurity.Text = "&None"
        '
        'noneTip
        '
        Me.noneTip.InfoText = "No sign-in: every page is open to everyone."
        Me.noneTip.Location = New System.Drawing.Point(140, 120)
        Me.noneTip.Name = "noneTip"
        Me.noneTip.Size = New System.Drawing.Size(16, 16)
        Me.noneTip.TabIndex = 5
        '
        'gbxRoles
        '
        Me.gbxRoles.Controls.Add(Me.rbtnProprietoryRoles)
        Me.gbxRoles.Controls.Add(Me.rbtnAzMan)
        Me.gbxRoles.Controls.Add(Me.rbtnWindowsRoles)
        Me.gbxRoles.Controls.Add(Me.rbtnASPMemRoles)
        Me.gbxRoles.Controls.Add(Me.rbtnNoneRoles)
        Me.gbxRoles.Location = New System.Drawing.Point(0, 230)
        Me.gbxRoles.Name = "gbxRoles"
        Me.gbxRoles.Size = New System.Drawing.Size(432, 150)
        Me.gbxRoles.TabIndex = 2
        Me.gbxRoles.TabStop = False
        Me.gbxRoles.Text = "User roles come from"
        '
        'rbtnProprietoryRoles
        '
        Me.rbtnProprietoryRoles.Location = New System.Drawing.Point(16, 20)
        Me.rbtnProprietoryRoles.Name = "rbtnProprietoryRoles"
        Me.rbtnProprietoryRoles.Size = New System.Drawing.Size(400, 24)
        Me.rbtnProprietoryRoles.TabIndex = 0
        Me.rbtnProprietoryRoles.Text = "A database &table of roles"
        '
        'rbtnAzMan
        '
        Me.rbtnAzMan.Location = New System.Drawing.Point(16, 44)
        Me.rbtnAzMan.Name = "rbtnAzMan"
        Me.rbtnAzMan.Size = New System.Drawing.Size(400, 24)
        Me.rbtnAzMan.TabIndex = 1
        Me.rbtnAzMan.Text = "Authorization Manager (A&zMan)"
        '
        'rbtnWindowsRoles
        '
        Me.rbtnWindowsRoles.Location = New System.Drawing.Point(16, 68)
        Me.rbtnWindowsRoles.Name = "rbtnWindowsRoles"
        Me.rbtnWindowsRoles.Size = New System.Drawing.Size(400, 24)
        Me.rbtnWindowsRoles.TabIndex = 2
        Me.rbtnWindowsRoles.Text = "Windows users and &groups"
        '
        'rbtnASPMemRoles
        '
        Me.rbtnASPMemRoles.Location = New System.Drawing.Point(16, 92)
        Me.rbtnASPMemRoles.Name = "rbtnASPMemRoles"
        Me.rbtnASPMemRoles.Size = New System.Drawing.Size(400, 24)
        Me.rbtnASPMemRoles.TabIndex = 3
        Me.rbtnASPMemRoles.Text = "ASP.NET &roles"
        '
        'rbtnNoneRoles
        '
        Me.rbtnNoneRoles.Location = New System.Drawing.Point(16, 116)
        Me.rbtnNoneRoles.Name = "rbtnNoneRoles"
        Me.rbtnNoneRoles.Size = New System.Drawing.Size(400, 24)
        Me.rbtnNoneRoles.TabIndex = 4
        Me.rbtnNoneRoles.Text = "N&o roles"
        '
        'SecurityModeStep
        '
        Me.Controls.Add(Me.lblInstructions)
        Me.Controls.Add(Me.gbxAuthentication)
        Me.Controls.Add(Me.gbxRoles)
        Me.Name = "SecurityModeStep"
        Me.NextStep = "Step1"
        Me.StepDescription = "Select how users sign in to your application and where their roles are kept."
        Me.StepTitle = "Security"
        Me.pnlStepDescription.ResumeLayout(False)
        Me.gbxAuthentication.ResumeLayout(False)
        Me.gbxRoles.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
