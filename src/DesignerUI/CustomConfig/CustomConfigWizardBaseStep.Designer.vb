Imports TSWizards

Namespace DesignerUI.CustomConfig
Partial Class CustomConfigWizardBaseStep
    Inherits BaseStep

    Friend WithEvents pbxBulb As System.Windows.Forms.PictureBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CustomConfigWizardBaseStep))
        Me.pbxBulb = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Name = "pnlStepDescription"
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Location = New System.Drawing.Point(24, 0)
        Me.lblStepDescription.Name = "lblStepDescription"
        '
        'pbxBulb
        '
        Me.pbxBulb.Image = CType(resources.GetObject("pbxBulb.Image"), System.Drawing.Image)
        Me.pbxBulb.Location = New System.Drawing.Point(8, -1)
        Me.pbxBulb.Name = "pbxBulb"
        Me.pbxBulb.Size = New System.Drawing.Size(16, 16)
        Me.pbxBulb.TabIndex = 26
        Me.pbxBulb.TabStop = False
        '
        'CustomConfigWizardBaseStep
        '
        Me.Controls.Add(Me.pbxBulb)
        Me.Name = "CustomConfigWizardBaseStep"
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.pbxBulb, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
