Namespace DesignerUI

Partial Public Class PageBuilderBaseWizard

#Region "Windows Form Designer generated code"

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	' The help button
	Public WithEvents helpButton As Button

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		MyBase.panelStep.BackColor = SystemColors.Control
		MyBase.panelStep.Dock = DockStyle.Fill
		Me.panelStep.DockPadding.All = 8
		Me.panelStep.Location = New System.Drawing.Point(0, 68)
		Me.panelStep.Name = "panelStep"
		Me.panelStep.Size = New System.Drawing.Size(488, 252)
		Me.breadCrumbPanel.Name = "breadCrumbPanel"
		Me.cancel.Name = "cancel"
		Me.back.Name = "back"
		Me.finish.Name = "finish"
		Me.help.Name = "help"
		Me.bottomPanel.Name = "bottomPanel"
		Me.bottomPanel.Controls.SetChildIndex(Me.back, 0)
		Me.bottomPanel.Controls.SetChildIndex(Me.cancel, 0)
		Me.bottomPanel.Controls.SetChildIndex(Me.finish, 0)
		Me.bottomPanel.Controls.SetChildIndex(Me.help, 0)
		Me.ClientSize = New System.Drawing.Size(928, 595)
		Me.Name = "PageBuilderBaseWizard"
	End Sub

#End Region

End Class

End Namespace
