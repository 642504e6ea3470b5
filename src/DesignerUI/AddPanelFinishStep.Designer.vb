Namespace DesignerUI

Partial Class AddPanelFinishStep
    Inherits GalvaVik.DesignerUI.AddPanelBaseStep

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
    Friend WithEvents CalloutPicture As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CalloutPicture = New System.Windows.Forms.PictureBox
        Me.pnlStepDescription.SuspendLayout()
        CType(Me.CalloutPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Location = New System.Drawing.Point(24, 0)
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Location = New System.Drawing.Point(8, 0)
        Me.lblStepDescription.Text = "Click ""Finish"" to add the panel."
        '
        'pbxCallout
        '
        Me.CalloutPicture.Location = New System.Drawing.Point(170, 3)
        Me.CalloutPicture.Name = "pbxCallout"
        Me.CalloutPicture.Size = New System.Drawing.Size(425, 450)
        Me.CalloutPicture.TabIndex = 27
        Me.CalloutPicture.TabStop = False
        '
        'AddPanelFinishStep
        '
        Me.Controls.Add(Me.CalloutPicture)
        Me.IsFinish = True
        Me.Name = "AddPanelFinishStep"
        Me.PreviousStep = "AddPanelSelectionStep"
        Me.Size = New System.Drawing.Size(765, 457)
        Me.StepDescription = "Click ""Finish"" to add the panel."
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.CalloutPicture, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        CType(Me.CalloutPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class

End Namespace
