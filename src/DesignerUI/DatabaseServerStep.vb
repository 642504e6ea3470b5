' Implements the wizard step that hosts the server-selection control. It maps that control's
' events onto the wizard's cursor, its Next permission and its step navigation.
#Region "Namespaces"

Imports Cursors = System.Windows.Forms.Cursors

#End Region

Namespace DesignerUI

	Partial Friend Class DatabaseServerStep

		Friend Sub New(ByVal isEditMode As Boolean)
			' StepChanged is set from isEditMode before the designer builds the controls.
			MyBase.StepChanged = isEditMode

			' This call is required by the Windows Designer.
			InitializeComponent()

			ConfigureStepProgressBar()
		End Sub


#Region "Indenting and styling"

		''' <summary>
		''' The override is empty and does not call MyBase, so the base activation behavior does not
		''' run for this step.
		''' </summary>
		Protected Overrides Sub OnActivated()
		End Sub

#End Region

		Friend Sub ShowWaitCursor(ByVal sender As Object, ByVal e As EventArgs) Handles _serverSelection.SelectionChanged
			Wizard.Cursor = Cursors.WaitCursor
		End Sub

		Friend Sub ShowDefaultCursor(ByVal sender As Object, ByVal e As EventArgs) Handles _serverSelection.Completed
			Wizard.Cursor = Cursors.Default
		End Sub

		Friend Sub EnableNextStep(ByVal sender As Object, ByVal e As EventArgs) Handles _serverSelection.Ready
			CType(Wizard, AppWizard).IsNextAllowed = True
		End Sub

		Friend Sub NavigateToStep(ByVal sender As Object, ByVal e As EventArgs) Handles _serverSelection.Dismissed

			Dim currentWizard As AppWizard = CType(Wizard, AppWizard)

			' The jump happens only when this step is not already current, so no redundant
			' navigation occurs.
			If Not (currentWizard.CurrentStep Is Me) Then
				currentWizard.JumpToStep(Me)
			End If

		End Sub

	End Class

End Namespace
