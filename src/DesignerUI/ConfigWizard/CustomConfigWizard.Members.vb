Option Strict Off

Imports GalvaVik.DesignerUI.Main

Namespace DesignerUI.ConfigWizard

Partial Friend Class CustomConfigWizard

    ''' <summary>
    ''' Adds the two steps once: Configure (the substitution editor) leads to Finish.
    ''' </summary>
    Private Sub CustomConfigWizard_LoadSteps(ByVal sender As Object, ByVal e As EventArgs)
        ' Each step is added with an image and a disabled variant, so all four images are loaded
        ' before either step is built.
        Dim codeColoredImage As Image = MainForm.LoadImageResource("text_code_colored.png")
        Dim codeColoredImageDisabled As Image = MainForm.LoadImageResource("text_code_coloredDisabled.jpg")
        Dim finishImage As Image = MainForm.LoadImageResource("FinishStep.gif")
        Dim finishImageDisabled As Image = MainForm.LoadImageResource("FinishStepDisabled.gif")

        ' When the hosting dialog exists, Enter presses Next and Esc presses Cancel, as a form's
        ' AcceptButton and CancelButton do; otherwise this is skipped.
        If Not CustomConfigWizardDialog.Instance Is Nothing Then
            CustomConfigWizardDialog.Instance.AcceptButton = Me.next
            CustomConfigWizardDialog.Instance.CancelButton = Me.cancel
        End If
        Me.helpButton = Me.help

        ' The Nothing checks on Navigator and State stop a second run of LoadSteps from adding a
        ' step twice; the steps link by name, Configure forward to FinishStepName.
        If Navigator Is Nothing Then
            Navigator = New SubstitutionStepEditor()
            Navigator.PreviousStep = ""
            Navigator.NextStep = FinishStepName
            AddStep(ParameterSubstitutionStepName, Navigator, codeColoredImage, codeColoredImageDisabled, "Configure", True)
        End If

        If State Is Nothing Then
            State = New CustomConfigFinishStep()
            ' Finish links back to the Configure step by ParameterSubstitutionStepName.
            State.PreviousStep = ParameterSubstitutionStepName
            State.NextStep = ""
            AddStep(FinishStepName, State, finishImage, finishImageDisabled, "Finish", False)
        End If
    End Sub

End Class

End Namespace
