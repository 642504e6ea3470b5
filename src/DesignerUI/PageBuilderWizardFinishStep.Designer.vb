Namespace DesignerUI

    Partial Class PageBuilderWizardFinishStep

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

        Friend WithEvents lnkPerformance As System.Windows.Forms.LinkLabel
        Friend WithEvents lnkAddDeleteFields As System.Windows.Forms.LinkLabel
        Friend WithEvents lnkLayoutEditing As System.Windows.Forms.LinkLabel
        Friend WithEvents gbxHelp As GalvaVik.DesignerUI.ClippedGroupBox
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer. 
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lnkPerformance = New System.Windows.Forms.LinkLabel
            Me.lnkAddDeleteFields = New System.Windows.Forms.LinkLabel
            Me.lnkLayoutEditing = New System.Windows.Forms.LinkLabel
            Me.gbxHelp = New GalvaVik.DesignerUI.ClippedGroupBox
            Me.SuspendLayout()
            '
            'pnlStepDescription
            '
            Me.pnlStepDescription.Name = "pnlStepDescription"
            '
            'lblStepDescription
            '
            Me.lblStepDescription.Name = "lblStepDescription"
            Me.lblStepDescription.Text = "Click Finish to update the page with this panel."
            '
            'lnkPerformance
            '
            Me.lnkPerformance.AutoSize = True
            Me.lnkPerformance.Location = New System.Drawing.Point(40, 64)
            Me.lnkPerformance.Name = "lnkPerformance"
            Me.lnkPerformance.Size = New System.Drawing.Size(223, 16)
            Me.lnkPerformance.TabIndex = 1
            Me.lnkPerformance.TabStop = True
            Me.lnkPerformance.Text = "Improving the panel's run-time performance"
            '
            'lnkAddDeleteFields
            '
            Me.lnkAddDeleteFields.AutoSize = True
            Me.lnkAddDeleteFields.Location = New System.Drawing.Point(40, 88)
            Me.lnkAddDeleteFields.Name = "lnkAddDeleteFields"
            Me.lnkAddDeleteFields.Size = New System.Drawing.Size(209, 16)
            Me.lnkAddDeleteFields.TabIndex = 2
            Me.lnkAddDeleteFields.TabStop = True
            Me.lnkAddDeleteFields.Text = "Adding and deleting fields from the panel"
            '
            'lnkLayoutEditing
            '
            Me.lnkLayoutEditing.AutoSize = True
            Me.lnkLayoutEditing.Location = New System.Drawing.Point(40, 112)
            Me.lnkLayoutEditing.Name = "lnkLayoutEditing"
            Me.lnkLayoutEditing.Size = New System.Drawing.Size(122, 16)
            Me.lnkLayoutEditing.TabIndex = 3
            Me.lnkLayoutEditing.TabStop = True
            Me.lnkLayoutEditing.Text = "Editing the panel layout"
            '
            'gbxHelp
            '
            Me.gbxHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.gbxHelp.LineText = "Additional Help Topics"
            Me.gbxHelp.Location = New System.Drawing.Point(0, 32)
            Me.gbxHelp.Name = "gbxHelp"
            Me.gbxHelp.Size = New System.Drawing.Size(544, 14)
            Me.gbxHelp.TabIndex = 4
            '
            'PageBuilderWizardFinishStep
            '
            Me.Controls.Add(Me.gbxHelp)
            Me.Controls.Add(Me.lnkLayoutEditing)
            Me.Controls.Add(Me.lnkAddDeleteFields)
            Me.Controls.Add(Me.lnkPerformance)
            Me.IsFinish = True
            Me.Name = "FinishStep"
            Me.PreviousStep = "MasterDetailStep"
            Me.Size = New System.Drawing.Size(544, 352)
            Me.StepDescription = "Click Finish to update the page with this panel."
            Me.StepTitle = "Finish"
            Me.Controls.SetChildIndex(Me.lnkPerformance, 0)
            Me.Controls.SetChildIndex(Me.lnkAddDeleteFields, 0)
            Me.Controls.SetChildIndex(Me.lnkLayoutEditing, 0)
            Me.Controls.SetChildIndex(Me.gbxHelp, 0)
            Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class

End Namespace
