Namespace DesignerUI
Partial Class PageFinishStep
    Inherits PageCreationBaseStep
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LaunchPanelCheckBox As System.Windows.Forms.CheckBox

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)

    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LaunchPanelCheckBox = New System.Windows.Forms.CheckBox
        Me.pnlStepDescription.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Location = New System.Drawing.Point(24, 0)
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Location = New System.Drawing.Point(8, 0)
        Me.lblStepDescription.Text = "Click ""Finish"" to launch the panel wizard to configure the page."
        '
        'chkbxLaunch
        '
        Me.LaunchPanelCheckBox.AutoSize = True
        Me.LaunchPanelCheckBox.Checked = True
        Me.LaunchPanelCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LaunchPanelCheckBox.Location = New System.Drawing.Point(24, 52)
        Me.LaunchPanelCheckBox.Name = "chkbxLaunch"
        Me.LaunchPanelCheckBox.Size = New System.Drawing.Size(249, 17)
        Me.LaunchPanelCheckBox.TabIndex = 28
        Me.LaunchPanelCheckBox.Text = "&Launch the panel wizard to configure the page."
        Me.LaunchPanelCheckBox.UseVisualStyleBackColor = True
        '
        'PageFinishStep
        '
        Me.Controls.Add(Me.LaunchPanelCheckBox)
        Me.IsFinish = True
        Me.Name = "PageCreationFinishStep"
        Me.PreviousStep = "PageCreationOptionsStep"
        Me.Size = New System.Drawing.Size(589, 267)
        Me.StepDescription = "Click ""Finish"" to launch the panel wizard to configure the page."
        Me.Controls.SetChildIndex(Me.LaunchPanelCheckBox, 0)
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
