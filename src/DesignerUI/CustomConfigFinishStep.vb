Namespace DesignerUI

    ''' <summary>
    ''' The last step of the custom configuration wizard; Back leads to the parameter substitution
    ''' step named in PreviousStep.
    ''' </summary>
    Friend Class CustomConfigFinishStep
        Inherits TSWizards.BaseStep

        Friend Sub New()
            Me.StepTitle = "Finish"
            Me.StepDescription = "Click Finish to apply the configuration."
            Me.IsFinish = True
        End Sub

    End Class

End Namespace
