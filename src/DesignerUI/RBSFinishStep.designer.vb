Namespace DesignerUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RBSFinishStep
    Inherits TSWizards.BaseStep

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents lblInstructions1 As System.Windows.Forms.Label
    Friend WithEvents lblInstructions3 As System.Windows.Forms.Label
    Friend WithEvents lblInstructions2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblInstructions = New System.Windows.Forms.Label
        Me.lblInstructions1 = New System.Windows.Forms.Label
        Me.lblInstructions3 = New System.Windows.Forms.Label
        Me.lblInstructions2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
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
        Me.lblStepDescription.Text = "Click Finish to update your Role-Based Security settings."
        '
        'lblInstructions
        '
        Me.lblInstructions.Location = New System.Drawing.Point(0, 48)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(424, 32)
        Me.lblInstructions.TabIndex = 1
        Me.lblInstructions.Text = "To restrict access to areas of your application:"
        '
        'lblInstructions1
        '
        Me.lblInstructions1.Location = New System.Drawing.Point(16, 80)
        Me.lblInstructions1.Name = "lblInstructions1"
        Me.lblInstructions1.Size = New System.Drawing.Size(424, 24)
        Me.lblInstructions1.TabIndex = 2
        Me.lblInstructions1.Text = "1) In the Application Explorer, go to the Pages folder and select a page to secur" & _
            "e."
        '
        'lblInstructions3
        '
        Me.lblInstructions3.Location = New System.Drawing.Point(16, 144)
        Me.lblInstructions3.Name = "lblInstructions3"
        Me.lblInstructions3.Size = New System.Drawing.Size(424, 32)
        Me.lblInstructions3.TabIndex = 3
        Me.lblInstructions3.Text = "3) Click Show Tree, select the top-level root node corresponding to the page and " & _
            "click the Security tab to restrict access to the page."
        '
        'lblInstructions2
        '
        Me.lblInstructions2.Location = New System.Drawing.Point(16, 112)
        Me.lblInstructions2.Name = "lblInstructions2"
        Me.lblInstructions2.Size = New System.Drawing.Size(424, 24)
        Me.lblInstructions2.TabIndex = 4
        Me.lblInstructions2.Text = "2) Select Tools, Page Properties... to display the Properties dialog."
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 184)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(424, 24)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "4) Click on any other field or control in the tree to restrict access to it."
        '
        'RBSFinishStep
        '
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblInstructions2)
        Me.Controls.Add(Me.lblInstructions3)
        Me.Controls.Add(Me.lblInstructions1)
        Me.Controls.Add(Me.lblInstructions)
        Me.Name = "RBSFinishStep"
        Me.PreviousStep = "Step4"
        Me.IsFinish = True
        Me.StepDescription = "Click Finish to update your Role-Based Security settings."
        Me.StepTitle = "Finish"
        Me.pnlStepDescription.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
