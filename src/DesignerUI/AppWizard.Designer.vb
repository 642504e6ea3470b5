Namespace DesignerUI
Partial Class AppWizard
    Inherits TSWizards.BaseWizard

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Components Is Nothing Then
                Components.Dispose()
            End If

            If Not StartPage Is Nothing Then
                RemoveHandler DirectCast(StartPage, WizardStep).StepChanged, AddressOf OnStepChanged

                RemoveHandler StartPage.StepFailed, AddressOf OnStepFailed
            End If

            If Not ProjectPage Is Nothing Then
                RemoveHandler DirectCast(ProjectPage, WizardStep).StepChanged, AddressOf OnStepChanged

                RemoveHandler ProjectPage.StepFailed, AddressOf OnStepFailed
            End If

            If Not DatabasePage Is Nothing Then
                RemoveHandler DirectCast(DatabasePage, WizardStep).StepChanged, AddressOf OnStepChanged

                RemoveHandler DirectCast(DatabasePage, WizardStep).StepFailed, AddressOf OnStepFailed
            End If
            If Not TablesPage Is Nothing Then
                RemoveHandler DirectCast(TablesPage, WizardStep).StepChanged, AddressOf OnStepChanged

                RemoveHandler DirectCast(TablesPage, WizardStep).StepFailed, AddressOf OnStepFailed
            End If
            If Not ScreensPage Is Nothing Then
                RemoveHandler DirectCast(ScreensPage, WizardStep).StepChanged, AddressOf OnStepChanged

                RemoveHandler DirectCast(ScreensPage, WizardStep).StepFailed, AddressOf OnStepFailed
            End If
            If Not OptionsPage Is Nothing Then
                RemoveHandler DirectCast(OptionsPage, WizardStep).StepChanged, AddressOf OnStepChanged

                RemoveHandler DirectCast(OptionsPage, WizardStep).StepFailed, AddressOf OnStepFailed
            End If
            If Not LayoutPage Is Nothing Then
                RemoveHandler DirectCast(LayoutPage, WizardStep).StepChanged, AddressOf OnStepChanged

                RemoveHandler DirectCast(LayoutPage, WizardStep).StepFailed, AddressOf OnStepFailed
            End If
            If Not FinishPage Is Nothing Then
                RemoveHandler DirectCast(FinishPage, WizardStep).StepChanged, AddressOf OnStepChanged

                RemoveHandler DirectCast(FinishPage, WizardStep).StepFailed, AddressOf OnStepFailed
            End If

        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    Friend WithEvents AppWizOptControl As System.Windows.Forms.Button
    Friend WithEvents LmsgLabel As System.Windows.Forms.Label
    Friend Components As System.ComponentModel.IContainer

#End Region

End Class

End Namespace
