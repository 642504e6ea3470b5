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

	Friend WithEvents SecuritySettings1 As ValueResolverControl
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

End Class
End Namespace
