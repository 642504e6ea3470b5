Option Strict Off

Imports GalvaVik.DesignerUI.Main

Namespace DesignerUI.ConfigWizard

Partial Friend Class CustomConfigWizardDialog

    ''' <summary>
    ''' Makes this dialog the shared Instance and fills it with a new wizard, whose LoadSteps then
    ''' builds the steps.
    ''' </summary>
    Private Sub InitializeWizard()
        CurrentInstance = Me
        WizardInstance = New CustomConfigWizard()
        WizardInstance.Dock = DockStyle.Fill
        Me.Controls.Add(WizardInstance)
    End Sub

    ''' <summary>F1 with no modifier opens the help topic of the current step.</summary>
    Private Sub CustomConfigWizardDialog_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyData = Keys.F1 AndAlso Not WizardInstance Is Nothing AndAlso Not WizardInstance.CurrentStep Is Nothing Then
            HelpLauncher.ShowHelpTopic(WizardInstance.CurrentStep, BaseClasses.Utils.StringUtils.InvariantUCase(WizardInstance.CurrentStep.Name))
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' On showing, the dialog takes the size and location the wizard saved when it last closed.
    ''' </summary>
    Private Sub CustomConfigWizardDialog_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Not Me.Visible OrElse MainForm.Instance Is Nothing Then Return
        If Not MainForm.Instance.CustomizationWizardSize.IsEmpty Then
            Me.Size = MainForm.Instance.CustomizationWizardSize
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = MainForm.Instance.CustomizationWizardLocation
        End If
    End Sub

End Class

End Namespace
