Namespace DesignerUI
Partial Public Class FinishStep

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlContents As System.Windows.Forms.Panel
    Friend WithEvents lblBuildAndRun As System.Windows.Forms.Label
    Friend WithEvents btnBuildAndRun As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents btnFinish As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents lblFinish As System.Windows.Forms.Label
    Friend WithEvents pbxCallout As System.Windows.Forms.PictureBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FinishStep))
        Me.pnlContents = New System.Windows.Forms.Panel
        Me.pbxCallout = New System.Windows.Forms.PictureBox
        Me.lblFinish = New System.Windows.Forms.Label
        Me.btnFinish = New Genghis.Windows.Forms.ThemedButton
        Me.lblBuildAndRun = New System.Windows.Forms.Label
        Me.btnBuildAndRun = New Genghis.Windows.Forms.ThemedButton
        Me.pnlStepDescription.SuspendLayout()
        Me.pnlContents.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Name = "pnlStepDescription"
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Size = New System.Drawing.Size(416, 16)
        Me.lblStepDescription.Text = ""
        '
        'pnlContents
        '
        Me.pnlContents.BackColor = System.Drawing.SystemColors.Window
        Me.pnlContents.Controls.Add(Me.pbxCallout)
        Me.pnlContents.Controls.Add(Me.lblFinish)
        Me.pnlContents.Controls.Add(Me.btnFinish)
        Me.pnlContents.Controls.Add(Me.lblBuildAndRun)
        Me.pnlContents.Controls.Add(Me.btnBuildAndRun)
        Me.pnlContents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContents.Location = New System.Drawing.Point(0, 0)
        Me.pnlContents.Name = "pnlContents"
        Me.pnlContents.Size = New System.Drawing.Size(722, 338)
        Me.pnlContents.TabIndex = 9
        '
        'pbxCallout
        '
        Me.pbxCallout.Image = CType(resources.GetObject("pbxCallout.Image"), System.Drawing.Image)
        Me.pbxCallout.Location = New System.Drawing.Point(8, 80)
        Me.pbxCallout.Name = "pbxCallout"
        Me.pbxCallout.Size = New System.Drawing.Size(764, 300)
        Me.pbxCallout.TabIndex = 4
        Me.pbxCallout.TabStop = False
        '
        'lblFinish
        '
        Me.lblFinish.Location = New System.Drawing.Point(128, 48)
        Me.lblFinish.Name = "lblFinish"
        Me.lblFinish.Size = New System.Drawing.Size(456, 23)
        Me.lblFinish.TabIndex = 3
        Me.lblFinish.Text = "Begin customizing your application as shown below:"
        Me.lblFinish.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnFinish
        '
        Me.btnFinish.BackColor = System.Drawing.SystemColors.Control
        Me.btnFinish.Location = New System.Drawing.Point(8, 48)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(112, 23)
        Me.btnFinish.TabIndex = 2
        Me.btnFinish.Text = "Finish"
        '
        'lblBuildAndRun
        '
        Me.lblBuildAndRun.Location = New System.Drawing.Point(128, 16)
        Me.lblBuildAndRun.Name = "lblBuildAndRun"
        Me.lblBuildAndRun.Size = New System.Drawing.Size(456, 23)
        Me.lblBuildAndRun.TabIndex = 1
        Me.lblBuildAndRun.Text = "See the application you've created so far (recommended for first-time users)."
        Me.lblBuildAndRun.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBuildAndRun
        '
        Me.btnBuildAndRun.BackColor = System.Drawing.SystemColors.Control
        Me.btnBuildAndRun.Image = CType(resources.GetObject("btnBuildAndRun.Image"), System.Drawing.Image)
        Me.btnBuildAndRun.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBuildAndRun.Location = New System.Drawing.Point(8, 16)
        Me.btnBuildAndRun.Name = "btnBuildAndRun"
        Me.btnBuildAndRun.Size = New System.Drawing.Size(112, 23)
        Me.btnBuildAndRun.TabIndex = 0
        Me.btnBuildAndRun.Text = "Build and Run"
        '
        'FinishStep
        '
        Me.Controls.Add(Me.pnlContents)
        Me.Name = "FinishStep"
        Me.Size = New System.Drawing.Size(722, 338)
        Me.StepDescription = ""
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.pnlContents, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        Me.pnlContents.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
