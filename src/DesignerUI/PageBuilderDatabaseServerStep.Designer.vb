Namespace DesignerUI

    Partial Class PageBuilderDatabaseServerStep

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

        Friend WithEvents userDescriptionTip As GalvaVik.DesignerUI.InfoTip
        Friend WithEvents DatabaseServerSelection1 As GalvaVik.DesignerUI.DatabaseServerSelection
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer. 
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.userDescriptionTip = New GalvaVik.DesignerUI.InfoTip
            Me.DatabaseServerSelection1 = New GalvaVik.DesignerUI.DatabaseServerSelection
            Me.pnlStepDescription.SuspendLayout()
            Me.SuspendLayout()
            '
            'pnlStepDescription
            '
            Me.pnlStepDescription.Controls.Add(Me.userDescriptionTip)
            Me.pnlStepDescription.Name = "pnlStepDescription"
            Me.pnlStepDescription.Size = New System.Drawing.Size(568, 16)
            Me.pnlStepDescription.Controls.SetChildIndex(Me.lblStepDescription, 0)
            Me.pnlStepDescription.Controls.SetChildIndex(Me.userDescriptionTip, 0)
            '
            'lblStepDescription
            '
            Me.lblStepDescription.Name = "lblStepDescription"
            Me.lblStepDescription.Size = New System.Drawing.Size(136, 16)
            Me.lblStepDescription.Text = "Select a database server."
            '
            'userDescriptionTip
            '
            Me.userDescriptionTip.AutomaticDelay = 100
            Me.userDescriptionTip.AutoPopDelay = 30000
            Me.userDescriptionTip.InfoText = ""
            Me.userDescriptionTip.InitialDelay = 100
            Me.userDescriptionTip.Location = New System.Drawing.Point(144, 0)
            Me.userDescriptionTip.Name = "userDescriptionTip"
            Me.userDescriptionTip.Size = New System.Drawing.Size(16, 16)
            Me.userDescriptionTip.TabIndex = 19
            '
            'DatabaseServerSelection1
            '
            Me.DatabaseServerSelection1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.DatabaseServerSelection1.ConnectionInfoControl = New GalvaVik.DesignerUI.DatabaseConnectionInfo
            Me.DatabaseServerSelection1.ConnectionInformationChanged = False
            Me.DatabaseServerSelection1.CurrentListIndex = CType(-2, Short)
            Me.DatabaseServerSelection1.Location = New System.Drawing.Point(6, 16)
            Me.DatabaseServerSelection1.Name = "DatabaseServerSelection1"
            Me.DatabaseServerSelection1.Size = New System.Drawing.Size(560, 352)
            Me.DatabaseServerSelection1.TabIndex = 25
            '
            'PageBuilderDatabaseServerStep
            '
            Me.Controls.Add(Me.DatabaseServerSelection1)
            Me.Name = "PageBuilderDatabaseServerStep"
            Me.Size = New System.Drawing.Size(568, 368)
            Me.NextStep = "TablesStep"
            Me.StepDescription = "Select a database server."
            Me.StepTitle = "Database Servers"
            Me.Controls.SetChildIndex(Me.DatabaseServerSelection1, 0)
            Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
            Me.pnlStepDescription.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class

End Namespace
