Namespace DesignerUI

Partial Class PanelTypeStep
    Inherits PageBuilderBaseWizardStep

    Friend WithEvents pbxThumbnail As System.Windows.Forms.PictureBox
    Friend WithEvents lblThumbnail As System.Windows.Forms.Label
    Friend WithEvents lblPanelTypeLabel As System.Windows.Forms.Label
    Friend WithEvents lblPanelType As System.Windows.Forms.Label

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblPanelTypeLabel = New System.Windows.Forms.Label
        Me.pbxThumbnail = New System.Windows.Forms.PictureBox
        Me.lblThumbnail = New System.Windows.Forms.Label
        Me.lblPanelType = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Name = "pnlStepDescription"
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Text = "Select a panel type and layout style."
        '
        'lblPanelTypeLabel
        '
        Me.lblPanelTypeLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPanelTypeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPanelTypeLabel.Location = New System.Drawing.Point(25, 24)
        Me.lblPanelTypeLabel.Name = "lblPanelTypeLabel"
        Me.lblPanelTypeLabel.TabIndex = 12
        Me.lblPanelTypeLabel.Text = "Panel Type"
        Me.lblPanelTypeLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'pbxThumbnail
        '
        Me.pbxThumbnail.Location = New System.Drawing.Point(45, 108)
        Me.pbxThumbnail.Name = "pbxThumbnail"
        Me.pbxThumbnail.Size = New System.Drawing.Size(288, 199)
        Me.pbxThumbnail.TabIndex = 25
        Me.pbxThumbnail.TabStop = False
        '
        'lblThumbnail
        '
        Me.lblThumbnail.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblThumbnail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThumbnail.Location = New System.Drawing.Point(40, 88)
        Me.lblThumbnail.Name = "lblThumbnail"
        Me.lblThumbnail.Size = New System.Drawing.Size(298, 16)
        Me.lblThumbnail.TabIndex = 26
        Me.lblThumbnail.Text = "Template Thumbnail"
        Me.lblThumbnail.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblPanelType
        '
        Me.lblPanelType.AutoSize = True
        Me.lblPanelType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPanelType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPanelType.Location = New System.Drawing.Point(40, 46)
        Me.lblPanelType.Name = "lblPanelType"
        Me.lblPanelType.Size = New System.Drawing.Size(61, 16)
        Me.lblPanelType.TabIndex = 27
        Me.lblPanelType.Text = "Panel Type"
        Me.lblPanelType.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'PanelTypeStep
        '
        Me.Controls.Add(Me.lblPanelType)
        Me.Controls.Add(Me.lblThumbnail)
        Me.Controls.Add(Me.pbxThumbnail)
        Me.Controls.Add(Me.lblPanelTypeLabel)
        Me.Name = "PanelTypeStep"
        Me.NextStep = "DatabaseServerStep"
        Me.Size = New System.Drawing.Size(608, 664)
        Me.StepDescription = "Select a panel type and layout style."
        Me.StepTitle = "Panel Type"
        Me.Controls.SetChildIndex(Me.lblPanelTypeLabel, 0)
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.pbxThumbnail, 0)
        Me.Controls.SetChildIndex(Me.lblThumbnail, 0)
        Me.Controls.SetChildIndex(Me.lblPanelType, 0)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class

End Namespace
