Namespace DesignerUI

    Partial Class DatabaseServerStep
        Inherits BaseAppWizardStep

#Region " Windows Form Designer generated code "

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents userDescriptionTip As InfoTip
        Friend WithEvents pbxBulp As System.Windows.Forms.PictureBox
        Friend WithEvents userDatabaseServerSelection1 As DatabaseServerSelection

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DatabaseServerStep))
            Me.userDescriptionTip = New InfoTip
            Me.pbxBulp = New System.Windows.Forms.PictureBox
            Me.userDatabaseServerSelection1 = New GalvaVik.DesignerUI.DatabaseServerSelection
            Me.pnlStepDescription.SuspendLayout()
            Me.SuspendLayout()
            '
            'pnlStepDescription
            '
            Me.pnlStepDescription.Controls.Add(Me.userDescriptionTip)
            Me.pnlStepDescription.Controls.Add(Me.pbxBulp)
            Me.pnlStepDescription.Name = "pnlStepDescription"
            Me.pnlStepDescription.Size = New System.Drawing.Size(728, 16)
            Me.pnlStepDescription.Controls.SetChildIndex(Me.pbxBulp, 0)
            Me.pnlStepDescription.Controls.SetChildIndex(Me.userDescriptionTip, 0)
            Me.pnlStepDescription.Controls.SetChildIndex(Me.lblStepDescription, 0)
            '
            'lblStepDescription
            '
            Me.lblStepDescription.AutoSize = True
            Me.lblStepDescription.Location = New System.Drawing.Point(17, 2)
            Me.lblStepDescription.Name = "lblStepDescription"
            Me.lblStepDescription.Size = New System.Drawing.Size(542, 16)
            Me.lblStepDescription.Text = "To display and edit data in your application, GalvaVik Designer needs to connec" & _
            "t to your database server."
            Me.lblStepDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'userDescriptionTip
            '
            Me.userDescriptionTip.AutomaticDelay = 100
            Me.userDescriptionTip.AutoPopDelay = 30000
            Me.userDescriptionTip.InfoText = ""
            Me.userDescriptionTip.InitialDelay = 100
            Me.userDescriptionTip.Location = New System.Drawing.Point(682, 0)
            Me.userDescriptionTip.Name = "userDescriptionTip"
            Me.userDescriptionTip.Size = New System.Drawing.Size(16, 16)
            Me.userDescriptionTip.TabIndex = 18
            '
            'pbxBulp
            '
            Me.pbxBulp.Image = CType(resources.GetObject("pbxBulp.Image"), System.Drawing.Image)
            Me.pbxBulp.Location = New System.Drawing.Point(1, 1)
            Me.pbxBulp.Name = "pbxBulp"
            Me.pbxBulp.Size = New System.Drawing.Size(16, 16)
            Me.pbxBulp.TabIndex = 22
            Me.pbxBulp.TabStop = False
            '
            'userDatabaseServerSelection1
            '
            Me.userDatabaseServerSelection1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.userDatabaseServerSelection1.ConnectionInfoControl = New GalvaVik.DesignerUI.DatabaseConnectionInfo
            Me.userDatabaseServerSelection1.ConnectionInformationChanged = False
            Me.userDatabaseServerSelection1.CurrentListIndex = -2
            Me.userDatabaseServerSelection1.Location = New System.Drawing.Point(0, 24)
            Me.userDatabaseServerSelection1.Name = "userDatabaseServerSelection1"
            Me.userDatabaseServerSelection1.Size = New System.Drawing.Size(736, 352)
            Me.userDatabaseServerSelection1.TabIndex = 1
            '
            'DatabaseServerStep
            '
            Me.AutoScroll = True
            Me.Controls.Add(Me.userDatabaseServerSelection1)
            Me.Name = "DatabaseServerStep"
            Me.Size = New System.Drawing.Size(744, 384)
            Me.StepDescription = "To display and edit data in your application, GalvaVik Designer needs to connect" & _
            " to your database server."
            Me.StepTitle = "Database Server"
            Me.Controls.SetChildIndex(Me.userDatabaseServerSelection1, 0)
            Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
            Me.pnlStepDescription.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class
End Namespace
