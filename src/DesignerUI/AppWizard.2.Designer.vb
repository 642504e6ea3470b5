Namespace DesignerUI

    Partial Class AppWizard

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
                If Not _step0 Is Nothing Then
                    RemoveHandler _step0.ProcessingSuccessFull, AddressOf ProcessSteps
                    RemoveHandler _step0.ProcessingFailed, AddressOf ProcessStepsFailure
                End If
                If Not _step1 Is Nothing Then
                    RemoveHandler _step1.ProcessingSuccessFull, AddressOf ProcessSteps
                    RemoveHandler _step1.ProcessingFailed, AddressOf ProcessStepsFailure
                End If
                If Not _step2 Is Nothing Then
                    RemoveHandler _step2.ProcessingSuccessFull, AddressOf ProcessSteps
                    RemoveHandler _step2.ProcessingFailed, AddressOf ProcessStepsFailure
                End If
                If Not _step3 Is Nothing Then
                    RemoveHandler _step3.ProcessingSuccessFull, AddressOf ProcessSteps
                    RemoveHandler _step3.ProcessingFailed, AddressOf ProcessStepsFailure
                End If
                If Not _step4 Is Nothing Then
                    RemoveHandler _step4.ProcessingSuccessFull, AddressOf ProcessSteps
                    RemoveHandler _step4.ProcessingFailed, AddressOf ProcessStepsFailure
                End If
                If Not _step5 Is Nothing Then
                    RemoveHandler _step5.ProcessingSuccessFull, AddressOf ProcessSteps
                    RemoveHandler _step5.ProcessingFailed, AddressOf ProcessStepsFailure
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Public WithEvents lblNextDescription As System.Windows.Forms.Label
        Friend Components As System.ComponentModel.IContainer

        ' Component designer generated code
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AppWizard))
            Me.lblNextDescription = New System.Windows.Forms.Label
            Me.bottomPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'panelStep
            '
            Me.panelStep.BackColor = System.Drawing.SystemColors.Control
            Me.panelStep.Dock = System.Windows.Forms.DockStyle.Fill
            Me.panelStep.DockPadding.All = 8
            Me.panelStep.Location = New System.Drawing.Point(0, 70)
            Me.panelStep.Name = "panelStep"
            Me.panelStep.Size = New System.Drawing.Size(776, 250)
            '
            'video
            '
            Me.video.Name = "video"
            '
            'breadCrumbPanel
            '
            Me.breadCrumbPanel.DockPadding.Bottom = 2
            Me.breadCrumbPanel.Location = New System.Drawing.Point(0, 2)
            Me.breadCrumbPanel.Name = "breadCrumbPanel"
            Me.breadCrumbPanel.Size = New System.Drawing.Size(776, 66)
            '
            'cancel
            '
            Me.cancel.Location = New System.Drawing.Point(584, 8)
            Me.cancel.Name = "cancel"
            '
            'back
            '
            Me.back.Location = New System.Drawing.Point(296, 8)
            Me.back.Name = "back"
            '
            'finish
            '
            Me.finish.Location = New System.Drawing.Point(488, 8)
            Me.finish.Name = "finish"
            '
            'help
            '
            Me.help.Location = New System.Drawing.Point(680, 8)
            Me.help.Name = "help"
            '
            'bottomPanel
            '
            Me.bottomPanel.Controls.Add(Me.lblNextDescription)
            Me.bottomPanel.Name = "bottomPanel"
            Me.bottomPanel.Size = New System.Drawing.Size(776, 40)
            Me.bottomPanel.Controls.SetChildIndex(Me.video, 0)
            Me.bottomPanel.Controls.SetChildIndex(Me.back, 0)
            Me.bottomPanel.Controls.SetChildIndex(Me.cancel, 0)
            Me.bottomPanel.Controls.SetChildIndex(Me.finish, 0)
            Me.bottomPanel.Controls.SetChildIndex(Me.help, 0)
            Me.bottomPanel.Controls.SetChildIndex(Me.lblNextDescription, 0)
            '
            'lblNextDescription
            '
            Me.lblNextDescription.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.lblNextDescription.Location = New System.Drawing.Point(16, 8)
            Me.lblNextDescription.Name = "lblNextDescription"
            Me.lblNextDescription.Size = New System.Drawing.Size(264, 30)
            Me.lblNextDescription.TabIndex = 9
            Me.lblNextDescription.Text = "<next description>"
            Me.lblNextDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'AppWizard
            '
            Me.DockPadding.Top = 2
            Me.FirstStepName = "Step0"
            Me.Logo = CType(resources.GetObject("$this.Logo"), System.Drawing.Image)
            Me.Name = "AppWizard"
            Me.ClientSize = New System.Drawing.Size(1003, 566)
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Application Wizard"
            Me.bottomPanel.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
