Namespace DesignerUI
    Partial Public Class UserTableStep

        'Clean up any resources being used.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents lblUserNameField As System.Windows.Forms.Label
        Friend WithEvents lblPasswordField As System.Windows.Forms.Label
        Friend WithEvents cmbUserNameField As System.Windows.Forms.ComboBox
        Friend WithEvents cmbPasswordField As System.Windows.Forms.ComboBox
        Friend WithEvents cmbUserIDField As System.Windows.Forms.ComboBox
        Friend WithEvents lblUserIDField As System.Windows.Forms.Label
        Friend WithEvents lblInstructions As System.Windows.Forms.Label
        Friend WithEvents usrInfoTipUserName As InfoTip
        Friend WithEvents usrInfoTipPassword As InfoTip
        Friend WithEvents usrInfoTipUserID As InfoTip
        Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
        Friend WithEvents tblDBGroup As ConnectionSettingsControl
        Friend WithEvents lblWarning As System.Windows.Forms.Label

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UserTableStep))
            Me.cmbUserNameField = New System.Windows.Forms.ComboBox
            Me.lblUserNameField = New System.Windows.Forms.Label
            Me.cmbPasswordField = New System.Windows.Forms.ComboBox
            Me.lblPasswordField = New System.Windows.Forms.Label
            Me.cmbUserIDField = New System.Windows.Forms.ComboBox
            Me.lblUserIDField = New System.Windows.Forms.Label
            Me.lblInstructions = New System.Windows.Forms.Label
            Me.usrInfoTipUserName = New InfoTip
            Me.usrInfoTipPassword = New InfoTip
            Me.usrInfoTipUserID = New InfoTip
            Me.errProvider = New System.Windows.Forms.ErrorProvider
            Me.tblDBGroup = New ConnectionSettingsControl
            Me.lblWarning = New System.Windows.Forms.Label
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
            Me.lblStepDescription.Text = "Select the database and table containing user name and password information."
            '
            'cmbUserNameField
            '
            Me.cmbUserNameField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbUserNameField.Location = New System.Drawing.Point(130, 136)
            Me.cmbUserNameField.MaxDropDownItems = 22
            Me.cmbUserNameField.Name = "cmbUserNameField"
            Me.cmbUserNameField.Size = New System.Drawing.Size(192, 21)
            Me.cmbUserNameField.TabIndex = 3
            '
            'lblUserNameField
            '
            Me.lblUserNameField.Location = New System.Drawing.Point(8, 136)
            Me.lblUserNameField.Name = "lblUserNameField"
            Me.lblUserNameField.Size = New System.Drawing.Size(117, 23)
            Me.lblUserNameField.TabIndex = 2
            Me.lblUserNameField.Text = "&User Name field:"
            Me.lblUserNameField.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'cmbPasswordField
            '
            Me.cmbPasswordField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbPasswordField.Location = New System.Drawing.Point(130, 160)
            Me.cmbPasswordField.MaxDropDownItems = 22
            Me.cmbPasswordField.Name = "cmbPasswordField"
            Me.cmbPasswordField.Size = New System.Drawing.Size(192, 21)
            Me.cmbPasswordField.TabIndex = 6
            '
            'lblPasswordField
            '
            Me.lblPasswordField.Location = New System.Drawing.Point(8, 160)
            Me.lblPasswordField.Name = "lblPasswordField"
            Me.lblPasswordField.Size = New System.Drawing.Size(117, 23)
            Me.lblPasswordField.TabIndex = 5
            Me.lblPasswordField.Text = "&Password field:"
            Me.lblPasswordField.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'cmbUserIDField
            '
            Me.cmbUserIDField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbUserIDField.Location = New System.Drawing.Point(130, 184)
            Me.cmbUserIDField.MaxDropDownItems = 22
            Me.cmbUserIDField.Name = "cmbUserIDField"
            Me.cmbUserIDField.Size = New System.Drawing.Size(192, 21)
            Me.cmbUserIDField.TabIndex = 9
            '
            'lblUserIDField
            '
            Me.lblUserIDField.Location = New System.Drawing.Point(8, 184)
            Me.lblUserIDField.Name = "lblUserIDField"
            Me.lblUserIDField.Size = New System.Drawing.Size(117, 23)
            Me.lblUserIDField.TabIndex = 8
            Me.lblUserIDField.Text = "User &ID field:"
            Me.lblUserIDField.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'lblInstructions
            '
            Me.lblInstructions.Location = New System.Drawing.Point(0, 112)
            Me.lblInstructions.Name = "lblInstructions"
            Me.lblInstructions.Size = New System.Drawing.Size(432, 16)
            Me.lblInstructions.TabIndex = 1
            Me.lblInstructions.Text = "Select the fields that identify User Name, Password, and User ID in the User tabl" & _
                "e."
            '
            'usrInfoTipUserName
            '
            Me.usrInfoTipUserName.AutomaticDelay = 500
            Me.usrInfoTipUserName.AutoPopDelay = 5000
            Me.usrInfoTipUserName.InfoText = "Corresponds to the unique User Name supplied on the Sign In page." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Note: some" & _
                " table schemas may store the User ID and/or User Name in the same field."
            Me.usrInfoTipUserName.InitialDelay = 500
            Me.usrInfoTipUserName.Location = New System.Drawing.Point(330, 136)
            Me.usrInfoTipUserName.Name = "usrInfoTipUserName"
            Me.usrInfoTipUserName.Size = New System.Drawing.Size(16, 16)
            Me.usrInfoTipUserName.TabIndex = 4
            Me.usrInfoTipUserName.TabStop = False
            '
            'usrInfoTipPassword
            '
            Me.usrInfoTipPassword.AutomaticDelay = 500
            Me.usrInfoTipPassword.AutoPopDelay = 5000
            Me.usrInfoTipPassword.InfoText = "Corresponds to the Password supplied on the Sign In page."
            Me.usrInfoTipPassword.InitialDelay = 500
            Me.usrInfoTipPassword.Location = New System.Drawing.Point(330, 160)
            Me.usrInfoTipPassword.Name = "usrInfoTipPassword"
            Me.usrInfoTipPassword.Size = New System.Drawing.Size(16, 16)
            Me.usrInfoTipPassword.TabIndex = 7
            Me.usrInfoTipPassword.TabStop = False
            '
            'usrInfoTipUserID
            '
            Me.usrInfoTipUserID.AutomaticDelay = 500
            Me.usrInfoTipUserID.AutoPopDelay = 5000
            Me.usrInfoTipUserID.InfoText = "This is the Id field that uniquely identifies a user." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Note: some tabl" & _
                "e schemas may store the User ID and/or User Name in the same field."
            Me.usrInfoTipUserID.InitialDelay = 500
            Me.usrInfoTipUserID.Location = New System.Drawing.Point(330, 184)
            Me.usrInfoTipUserID.Name = "usrInfoTipUserID"
            Me.usrInfoTipUserID.Size = New System.Drawing.Size(16, 16)
            Me.usrInfoTipUserID.TabIndex = 10
            Me.usrInfoTipUserID.TabStop = False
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
            'lblWarning
            '
            Me.lblWarning.Location = New System.Drawing.Point(128, 214)
            Me.lblWarning.Name = "lblWarning"
            Me.lblWarning.Size = New System.Drawing.Size(296, 24)
            Me.lblWarning.TabIndex = 11
            Me.lblWarning.Text = "Note: Not all database field types may be selected as User Name and Password fiel" & _
                "ds."
            '
            'UserTableStep
            '
            Me.Controls.Add(Me.lblWarning)
            Me.Controls.Add(Me.tblDBGroup)
            Me.Controls.Add(Me.usrInfoTipUserID)
            Me.Controls.Add(Me.usrInfoTipPassword)
            Me.Controls.Add(Me.usrInfoTipUserName)
            Me.Controls.Add(Me.lblInstructions)
            Me.Controls.Add(Me.cmbUserIDField)
            Me.Controls.Add(Me.lblUserIDField)
            Me.Controls.Add(Me.cmbPasswordField)
            Me.Controls.Add(Me.lblPasswordField)
            Me.Controls.Add(Me.cmbUserNameField)
            Me.Controls.Add(Me.lblUserNameField)
            Me.Name = "UserTableStep"
            Me.NextStep = "Step2"
            Me.Size = New System.Drawing.Size(472, 244)
            Me.StepDescription = "Select the database and table containing user name and password information."
            Me.StepTitle = "User"
            Me.Controls.SetChildIndex(Me.lblUserNameField, 0)
            Me.Controls.SetChildIndex(Me.cmbUserNameField, 0)
            Me.Controls.SetChildIndex(Me.lblPasswordField, 0)
            Me.Controls.SetChildIndex(Me.cmbPasswordField, 0)
            Me.Controls.SetChildIndex(Me.lblUserIDField, 0)
            Me.Controls.SetChildIndex(Me.cmbUserIDField, 0)
            Me.Controls.SetChildIndex(Me.lblInstructions, 0)
            Me.Controls.SetChildIndex(Me.usrInfoTipUserName, 0)
            Me.Controls.SetChildIndex(Me.usrInfoTipPassword, 0)
            Me.Controls.SetChildIndex(Me.usrInfoTipUserID, 0)
            Me.Controls.SetChildIndex(Me.tblDBGroup, 0)
            Me.Controls.SetChildIndex(Me.lblWarning, 0)
            Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
            Me.pnlStepDescription.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
