Imports GalvaVik.Designer

Namespace DesignerUI
	Public Class FinishThread
		Inherits BaseAppWizardThread

		Public Sub New(ByVal appWizard As AppWizard, ByVal wizardStep As FinishStep)
			_AppWizard = appWizard
			_WizardStep = wizardStep
		End Sub

		Protected Overrides Sub Process()
			Dim success As Boolean = True
			Try
				' Invoke runs the build on the UI thread and waits for it. An exception there
				' comes back here, as does a failed build, so RegenerateAll is cleared only after
				' a successful build.
				Dim form As Main.MainForm = Main.MainForm.Instance
				success = CBool(form.Invoke(New Func(Of Boolean)(Function() form.HandleBuildApplication())))
				If success Then DesignerApplicationSettings.Current.RegenerateAll = False
			Catch ex As Exception
				success = False
			Finally
				' This always runs, reporting the success flag even when the build failed.
				Main.MainForm.Instance.Invoke(New Main.MainForm.ProcessingDoneDelegate(AddressOf Main.MainForm.Instance.ProcessingDone), New Object() {success, False})
			End Try
		End Sub
	End Class
End Namespace
