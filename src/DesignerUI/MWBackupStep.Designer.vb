Namespace DesignerUI
    Partial Class MWBackupStep
        Inherits TSWizards.BaseStep

		''' <summary>
		''' Clean up any resources being used.
		''' </summary>
		Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				If Not (components Is Nothing) Then
					components.Dispose()
				End If
			End If
			MyBase.Dispose(disposing)
		End Sub

#Region "Designer Generated Code"
        Private components As System.ComponentModel.IContainer
		Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
		Friend WithEvents cbxCreateBackup As System.Windows.Forms.CheckBox
		Friend WithEvents tbxBackupDirectory As System.Windows.Forms.TextBox
		Friend WithEvents btnBrowse As System.Windows.Forms.Button
        Friend WithEvents pCompletedCheck As System.Windows.Forms.PictureBox
        Friend WithEvents lblCompleted As System.Windows.Forms.Label
        Friend WithEvents lblNextMessage As System.Windows.Forms.Label
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Required by the Windows Form Designer
    'Do not modify the following code.
#Region "Windows Generated Code"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Required by the Windows Form Designer
    'Do not modify the following code. 
    <CodeAnalysis.SuppressMessage("Microsoft.Security", "CA5122")> _
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MWBackupStep))
        Me.errProvider = New System.Windows.Forms.ErrorProvider()
        Me.cbxCreateBackup = New System.Windows.Forms.CheckBox()
        Me.tbxBackupDirectory = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.lblNextMessage = New System.Windows.Forms.Label()
        Me.pCompletedCheck = New System.Windows.Forms.PictureBox()
        Me.lblCompleted = New System.Windows.Forms.Label()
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
        Me.lblStepDescription.Size = New System.Drawing.Size(448, 16)
        Me.lblStepDescription.Text = "We strongly recommend creating a backup copy of your application before migrating."
        '
        'errProvider
        '
        Me.errProvider.ContainerControl = Me
        Me.errProvider.Icon = CType(resources.GetObject("errProvider.Icon"), System.Drawing.Icon)
        '
        'cbxCreateBackup
        '
        Me.cbxCreateBackup.Checked = True
        Me.cbxCreateBackup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxCreateBackup.Location = New System.Drawing.Point(8, 32)
        Me.cbxCreateBackup.Name = "cbxCreateBackup"
        Me.cbxCreateBackup.Size = New System.Drawing.Size(416, 24)
        Me.cbxCreateBackup.TabIndex = 6
        Me.cbxCreateBackup.Text = "Create a backup copy of your application in the following folder:"
        '
        'tbxBackupDirectory
        '
        Me.tbxBackupDirectory.Location = New System.Drawing.Point(8, 56)
        Me.tbxBackupDirectory.Name = "tbxBackupDirectory"
        Me.tbxBackupDirectory.Size = New System.Drawing.Size(376, 20)
        Me.tbxBackupDirectory.TabIndex = 7
        Me.tbxBackupDirectory.Text = ""
        '
        'btnBrowse
        '
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowse.Location = New System.Drawing.Point(392, 56)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.TabIndex = 8
        Me.btnBrowse.Text = "B&rowse..."
        '
        'lblNextMessage
        '
        Me.lblNextMessage.Location = New System.Drawing.Point(8, 112)
        Me.lblNextMessage.Name = "lblNextMessage"
        Me.lblNextMessage.Size = New System.Drawing.Size(456, 24)
        Me.lblNextMessage.TabIndex = 9
        Me.lblNextMessage.Text = "Press Next to create a backup copy of your application."
        '
        'pCompletedCheck
        '
        Me.pCompletedCheck.Image = CType(resources.GetObject("pCompletedCheck.Image"), System.Drawing.Image)
        Me.pCompletedCheck.Location = New System.Drawing.Point(8, 88)
        Me.pCompletedCheck.Name = "pCompletedCheck"
        Me.pCompletedCheck.Size = New System.Drawing.Size(16, 16)
        Me.pCompletedCheck.TabIndex = 10
        Me.pCompletedCheck.TabStop = False
        Me.pCompletedCheck.Visible = False
        '
        'lblCompleted
        '
        Me.lblCompleted.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompleted.Location = New System.Drawing.Point(32, 88)
        Me.lblCompleted.Name = "lblCompleted"
        Me.lblCompleted.Size = New System.Drawing.Size(120, 16)
        Me.lblCompleted.TabIndex = 11
        Me.lblCompleted.Text = "Step completed"
        Me.lblCompleted.Visible = False
        '
        'MWBackupStep
        '
        Me.Controls.Add(Me.lblCompleted)
        Me.Controls.Add(Me.pCompletedCheck)
        Me.Controls.Add(Me.lblNextMessage)
        Me.Controls.Add(Me.cbxCreateBackup)
        Me.Controls.Add(Me.tbxBackupDirectory)
        Me.Controls.Add(Me.btnBrowse)
        Me.Name = "MWBackupStep"
        Me.NextStep = "Step3"
        Me.PreviousStep = "Step1"
        Me.StepDescription = "We strongly recommend creating a backup copy of your application before migrating."
        Me.StepTitle = "User"
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.btnBrowse, 0)
        Me.Controls.SetChildIndex(Me.tbxBackupDirectory, 0)
        Me.Controls.SetChildIndex(Me.cbxCreateBackup, 0)
        Me.Controls.SetChildIndex(Me.lblNextMessage, 0)
        Me.Controls.SetChildIndex(Me.pCompletedCheck, 0)
        Me.Controls.SetChildIndex(Me.lblCompleted, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
#End Region

    End Class
End Namespace
