Namespace DesignerUI

Partial Class RecordWizard
	Inherits PageBuilderBaseWizard

	''' <summary>
	''' Clean up any resources being used.
	''' </summary>
	''' <remarks>
	''' </remarks>
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Do not change the source code with the VB code editor. The object's layout properties may be 
	''' corrupted by doing so. Use the object's layout properties.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		'
		'panelStep
		'
		Me.panelStep.BackColor = System.Drawing.SystemColors.Control
		Me.panelStep.Dock = System.Windows.Forms.DockStyle.Fill
		Me.panelStep.DockPadding.All = 8
		Me.panelStep.Location = New System.Drawing.Point(0, 68)
		Me.panelStep.Name = "panelStep"
		Me.panelStep.Size = New System.Drawing.Size(488, 252)
		'
		'breadCrumbPanel
		'
		Me.breadCrumbPanel.Name = "breadCrumbPanel"
		'
		'cancel
		'
		Me.cancel.Name = "cancel"
		'
		'back
		'
		Me.back.Name = "back"
		'
		'finish
		'
		Me.finish.Name = "finish"
		'
		'help
		'
		Me.help.Name = "help"
		'
		'bottomPanel
		'
		Me.bottomPanel.Name = "bottomPanel"
		Me.bottomPanel.Controls.SetChildIndex(Me.back, 0)
		Me.bottomPanel.Controls.SetChildIndex(Me.cancel, 0)
		Me.bottomPanel.Controls.SetChildIndex(Me.finish, 0)
		Me.bottomPanel.Controls.SetChildIndex(Me.help, 0)
		'
		'Wizard
		'
		MyBase.FirstStepName = MyBase.DatabaseServerStepName
		Me.Name = "RecordWizard"
	End Sub

End Class

End Namespace
