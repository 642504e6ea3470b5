Imports TSWizards

Namespace DesignerUI

Partial Public Class RolesTableStep
    Inherits TSWizards.BaseStep

#Region "Member Variables related to User Controls in this Wizard Step"

    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents usrInfoTipRoleID As InfoTip
    Friend WithEvents cmbRoleIDField As System.Windows.Forms.ComboBox
    Friend WithEvents tblDBGroup As ConnectionSettingsControl
    Friend WithEvents lblUserIDField As System.Windows.Forms.Label
    Friend WithEvents lblRoleIDField As System.Windows.Forms.Label
    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents usrInfoTipUserID As InfoTip
    Friend WithEvents cmbUserIDField As System.Windows.Forms.ComboBox
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Handles the disposal of this component.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Me.components Is Nothing Then
            Else
                Me.components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region " Component Designer Code "

    ''' <summary>
    ''' This method is required by the Windows Form Designer.
    ''' Do not modify it using the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RolesTableStep))
        Me.usrInfoTipRoleID = New InfoTip
        Me.lblInstructions = New System.Windows.Forms.Label
        Me.cmbRoleIDField = New System.Windows.Forms.ComboBox
        Me.lblRoleIDField = New System.Windows.Forms.Label
        Me.usrInfoTipUserID = New InfoTip
        Me.cmbUserIDField = New System.Windows.Forms.ComboBox
        Me.lblUserIDField = New System.Windows.Forms.Label
        Me.errProvider = New System.Windows.Forms.ErrorProvider
        Me.tblDBGroup = New ConnectionSettingsControl
        Me.pnlStepDescription.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Name = "pnlStepDescription"
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Text = "(Optional) Select the database table containing user roles information."
        '
        'usrInfoTipRoleID
        '
        Me.usrInfoTipRoleID.AutomaticDelay = 500
        Me.usrInfoTipRoleID.AutoPopDelay = 5000
        Me.usrInfoTipRoleID.InfoText = "This is an Id field that uniquely identifies a role ."
        Me.usrInfoTipRoleID.InitialDelay = 500
        Me.usrInfoTipRoleID.Location = New System.Drawing.Point(330, 136)
        Me.usrInfoTipRoleID.Name = "usrInfoTipRoleID"
        Me.usrInfoTipRoleID.Size = New System.Drawing.Size(16, 16)
        Me.usrInfoTipRoleID.TabIndex = 4
        Me.usrInfoTipRoleID.TabStop = False
        '
        'lblInstructions
        '
        Me.lblInstructions.Location = New System.Drawing.Point(0, 112)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(408, 16)
        Me.lblInstructions.TabIndex = 1
        Me.lblInstructions.Text = "Select the fields that identify roles and users in the User Roles table."
        '
        'cmbRoleIDField
        '
        Me.cmbRoleIDField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRoleIDField.Location = New System.Drawing.Point(130, 136)
        Me.cmbRoleIDField.MaxDropDownItems = 22
        Me.cmbRoleIDField.Name = "cmbRoleIDField"
        Me.cmbRoleIDField.Size = New System.Drawing.Size(192, 21)
        Me.cmbRoleIDField.TabIndex = 3
        '
        'lblRoleIDField
        '
        Me.lblRoleIDField.Location = New System.Drawing.Point(8, 136)
        Me.lblRoleIDField.Name = "lblRoleIDField"
        Me.lblRoleIDField.Size = New System.Drawing.Size(117, 23)
        Me.lblRoleIDField.TabIndex = 2
        Me.lblRoleIDField.Text = "Role &ID field:"
        Me.lblRoleIDField.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'usrInfoTipUserID
        '
        Me.usrInfoTipUserID.AutomaticDelay = 500
        Me.usrInfoTipUserID.AutoPopDelay = 5000
        Me.usrInfoTipUserID.InfoText = "This is a user Id field that is used to join with the User table."
        Me.usrInfoTipUserID.InitialDelay = 500
        Me.usrInfoTipUserID.Location = New System.Drawing.Point(330, 160)
        Me.usrInfoTipUserID.Name = "usrInfoTipUserID"
        Me.usrInfoTipUserID.Size = New System.Drawing.Size(16, 16)
        Me.usrInfoTipUserID.TabIndex = 7
        Me.usrInfoTipUserID.TabStop = False
        '
        'cmbUserIDField
        '
        Me.cmbUserIDField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUserIDField.Location = New System.Drawing.Point(130, 160)
        Me.cmbUserIDField.MaxDropDownItems = 22
        Me.cmbUserIDField.Name = "cmbUserIDField"
        Me.cmbUserIDField.Size = New System.Drawing.Size(192, 21)
        Me.cmbUserIDField.TabIndex = 6
        '
        'lblUserIDField
        '
        Me.lblUserIDField.Location = New System.Drawing.Point(8, 160)
        Me.lblUserIDField.Name = "lblUserIDField"
        Me.lblUserIDField.Size = New System.Drawing.Size(117, 23)
        Me.lblUserIDField.TabIndex = 5
        Me.lblUserIDField.Text = "&User ID field:"
        Me.lblUserIDField.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'errProvider
        '
        Me.errProvider.ContainerControl = Me
        Me.errProvider.Icon = CType(resources.GetObject("errProvider.Icon"), System.Drawing.Icon)
        '
        'tblDBGroup
        '
        Me.tblDBGroup.AddSvrDlg = Nothing
        Me.tblDBGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.tblDBGroup.Location = New System.Drawing.Point(0, 24)
        Me.tblDBGroup.Name = "tblDBGroup"
        Me.tblDBGroup.Size = New System.Drawing.Size(448, 80)
        Me.tblDBGroup.TabIndex = 0
        '
        'RolesTableStep
        '
        Me.Controls.Add(Me.tblDBGroup)
        Me.Controls.Add(Me.usrInfoTipUserID)
        Me.Controls.Add(Me.cmbUserIDField)
        Me.Controls.Add(Me.lblUserIDField)
        Me.Controls.Add(Me.usrInfoTipRoleID)
        Me.Controls.Add(Me.lblInstructions)
        Me.Controls.Add(Me.cmbRoleIDField)
        Me.Controls.Add(Me.lblRoleIDField)
        Me.Name = "RolesTableStep"
        Me.NextStep = "Step3"
        Me.PreviousStep = "Step1"
        Me.StepDescription = "(Optional) Select the database table containing user roles information."
        Me.StepTitle = "Roles"
        Me.Controls.SetChildIndex(Me.lblRoleIDField, 0)
        Me.Controls.SetChildIndex(Me.cmbRoleIDField, 0)
        Me.Controls.SetChildIndex(Me.lblInstructions, 0)
        Me.Controls.SetChildIndex(Me.usrInfoTipRoleID, 0)
        Me.Controls.SetChildIndex(Me.lblUserIDField, 0)
        Me.Controls.SetChildIndex(Me.cmbUserIDField, 0)
        Me.Controls.SetChildIndex(Me.usrInfoTipUserID, 0)
        Me.Controls.SetChildIndex(Me.tblDBGroup, 0)
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class

End Namespace
