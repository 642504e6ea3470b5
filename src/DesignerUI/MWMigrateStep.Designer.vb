Imports TSWizards

Namespace DesignerUI
Partial Public Class MWMigrateStep : Inherits BaseStep

#Region "Designer Dispose Method"
    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region
#Region "Designer Specific Routines"
    'Required by the Win Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedures are required by the
    'Designer and can be modified using the Designer.
    'Always use the Designer to change the code or procedures.
    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents lblDescription1 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblCompleted As System.Windows.Forms.Label
    Friend WithEvents pCompletedCheck As System.Windows.Forms.PictureBox
    Friend WithEvents lblNextMessage As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MWMigrateStep))
        Me.errProvider = New System.Windows.Forms.ErrorProvider
        Me.lblDescription1 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblNextMessage = New System.Windows.Forms.Label
        Me.lblCompleted = New System.Windows.Forms.Label
        Me.pCompletedCheck = New System.Windows.Forms.PictureBox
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
        Me.lblStepDescription.Size = New System.Drawing.Size(472, 16)
        Me.lblStepDescription.Text = "Migrate the generated portion of your application to the latest version of GalvaVik" & _
      " Designer."
        '
        'errProvider
        '
        Me.errProvider.ContainerControl = Me
        Me.errProvider.Icon = CType(resources.GetObject("errProvider.Icon"), System.Drawing.Icon)
        '
        'lblDescription1
        '
        Me.lblDescription1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription1.Location = New System.Drawing.Point(8, 32)
        Me.lblDescription1.Name = "lblDescription1"
        Me.lblDescription1.Size = New System.Drawing.Size(456, 16)
        Me.lblDescription1.TabIndex = 1
        Me.lblDescription1.Text = "This step will migrate the automatically generated portion of your application inc" & _
        "luding:"
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(24, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(264, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "• Application folder structure"
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(24, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(264, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "• HTML layout files"
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(24, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(264, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "• XML property binding files"
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(24, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(264, 16)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "• Generated code-behind files"
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Location = New System.Drawing.Point(24, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(264, 16)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "• Generated data access layer files"
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.Location = New System.Drawing.Point(24, 128)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(264, 16)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "• Style sheets"
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Location = New System.Drawing.Point(24, 144)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(264, 16)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "• Web.config file"
        '
        'lblNextMessage
        '
        Me.lblNextMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNextMessage.Location = New System.Drawing.Point(8, 192)
        Me.lblNextMessage.Name = "lblNextMessage"
        Me.lblNextMessage.Size = New System.Drawing.Size(264, 16)
        Me.lblNextMessage.TabIndex = 9
        Me.lblNextMessage.Text = "Press Next to migrate your generated application."
        '
        'lblCompleted
        '
        Me.lblCompleted.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompleted.Location = New System.Drawing.Point(32, 168)
        Me.lblCompleted.Name = "lblCompleted"
        Me.lblCompleted.Size = New System.Drawing.Size(120, 16)
        Me.lblCompleted.TabIndex = 13
        Me.lblCompleted.Text = "Step completed"
        Me.lblCompleted.Visible = False
        '
        'pCompletedCheck
        '
        Me.pCompletedCheck.Image = CType(resources.GetObject("pCompletedCheck.Image"), System.Drawing.Image)
        Me.pCompletedCheck.Location = New System.Drawing.Point(8, 168)
        Me.pCompletedCheck.Name = "pCompletedCheck"
        Me.pCompletedCheck.Size = New System.Drawing.Size(16, 16)
        Me.pCompletedCheck.TabIndex = 12
        Me.pCompletedCheck.TabStop = False
        Me.pCompletedCheck.Visible = False
        '
        'MWMigrateStep
        '
        Me.Controls.Add(Me.lblCompleted)
        Me.Controls.Add(Me.pCompletedCheck)
        Me.Controls.Add(Me.lblNextMessage)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblDescription1)
        Me.Name = "MWMigrateStep"
        Me.NextStep = "Step4"
        Me.PreviousStep = "Step2"
        Me.StepDescription = "Migrate the generated portion of your application to the latest version of GalvaVik" & _
      " Designer."
        Me.StepTitle = "User"
        Me.Controls.SetChildIndex(Me.lblDescription1, 0)
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.Label5, 0)
        Me.Controls.SetChildIndex(Me.Label6, 0)
        Me.Controls.SetChildIndex(Me.Label7, 0)
        Me.Controls.SetChildIndex(Me.lblNextMessage, 0)
        Me.Controls.SetChildIndex(Me.pCompletedCheck, 0)
        Me.Controls.SetChildIndex(Me.lblCompleted, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
