Namespace DesignerUI
Partial Class MasterDetailStep
    Inherits PageBuilderBaseWizardStep

    'Dispose overridden to clean up component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlFieldRows As System.Windows.Forms.Panel
    Friend WithEvents pnlHeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents ttpMasterDetailInfo As InfoTip
	Friend WithEvents lblDetailTables As System.Windows.Forms.Label
	Friend WithEvents lblInclude As System.Windows.Forms.Label

    'Required by the Wizard Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Wizard Form Designer
    'It can be modified using the Wizard Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlFieldRows = New System.Windows.Forms.Panel()
        Me.pnlHeaderPanel = New System.Windows.Forms.Panel()
        Me.ttpMasterDetailInfo = New GalvaVik.DesignerUI.InfoTip()
        Me.lblDetailTables = New System.Windows.Forms.Label()
        Me.lblInclude = New System.Windows.Forms.Label()
        Me.pnlHeaderPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Name = "pnlStepDescription"
        Me.pnlStepDescription.Size = New System.Drawing.Size(432, 16)
        '
        'lblStepDescription
        '
        Me.lblStepDescription.AutoSize = True
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Size = New System.Drawing.Size(420, 16)
        Me.lblStepDescription.Text = "(OPTIONAL) Add related master-detail table panels in addition to this record pan" & _
            "el."
        '
        'pnlFieldRows
        '
        Me.pnlFieldRows.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left)
        Me.pnlFieldRows.AutoScroll = True
        Me.pnlFieldRows.Location = New System.Drawing.Point(24, 56)
        Me.pnlFieldRows.Name = "pnlFieldRows"
        Me.pnlFieldRows.Size = New System.Drawing.Size(448, 376)
        Me.pnlFieldRows.TabIndex = 15
        '
        'pnlHeaderPanel
        '
        Me.pnlHeaderPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeaderPanel.Controls.Add(Me.ttpMasterDetailInfo)
        Me.pnlHeaderPanel.Controls.Add(Me.lblDetailTables)
        Me.pnlHeaderPanel.Controls.Add(Me.lblInclude)
        Me.pnlHeaderPanel.Location = New System.Drawing.Point(24, 24)
        Me.pnlHeaderPanel.Name = "pnlHeaderPanel"
        Me.pnlHeaderPanel.Size = New System.Drawing.Size(448, 32)
        Me.pnlHeaderPanel.TabIndex = 25
        '
        'ttpMasterDetailInfo
        '
        Me.ttpMasterDetailInfo.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.ttpMasterDetailInfo.AutomaticDelay = 500
        Me.ttpMasterDetailInfo.AutoPopDelay = 5000
        Me.ttpMasterDetailInfo.InfoText = "Master-detail table panels will appear in the specified order immediately below t" & _
            "his record panel."
        Me.ttpMasterDetailInfo.InitialDelay = 500
        Me.ttpMasterDetailInfo.Location = New System.Drawing.Point(424, 8)
        Me.ttpMasterDetailInfo.Name = "ttpMasterDetailInfo"
        Me.ttpMasterDetailInfo.Size = New System.Drawing.Size(16, 16)
        Me.ttpMasterDetailInfo.TabIndex = 28
        '
        'lblDetailTables
        '
        Me.lblDetailTables.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.lblDetailTables.AutoSize = True
        Me.lblDetailTables.Location = New System.Drawing.Point(139, 14)
        Me.lblDetailTables.Name = "lblDetailTables"
        Me.lblDetailTables.Size = New System.Drawing.Size(67, 16)
        Me.lblDetailTables.TabIndex = 1
        Me.lblDetailTables.Text = "Detail tables"
        '
        'lblInclude
        '
        Me.lblInclude.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.lblInclude.AutoSize = True
        Me.lblInclude.Location = New System.Drawing.Point(72, 14)
        Me.lblInclude.Name = "lblInclude"
        Me.lblInclude.Size = New System.Drawing.Size(41, 16)
        Me.lblInclude.TabIndex = 0
        Me.lblInclude.Text = "Include"
        '
        'MasterDetailStep
        '
        Me.AutoScroll = True
        Me.Controls.Add(Me.pnlHeaderPanel)
        Me.Controls.Add(Me.pnlFieldRows)
        Me.Name = "MasterDetailStep"
        Me.PreviousStep = "ButtonStep"
        Me.Size = New System.Drawing.Size(584, 448)
        Me.StepDescription = "(OPTIONAL) Add related master-detail table panels in addition to this record pan" & _
            "el."
        Me.StepTitle = "Master-Detail step"
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.pnlFieldRows, 0)
        Me.Controls.SetChildIndex(Me.pnlHeaderPanel, 0)
        Me.pnlHeaderPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
