Namespace DesignerUI
    Partial Friend Class WizardStep

        ''' <summary>
        ''' Ends the step's work on an entity change: a step that CanProceed is marked finished and
        ''' raises StepChanged towards its NextStep; any other raises StepFailed.
        ''' </summary>
        Protected Overridable Sub SetStageProcessed(ByVal sender As Object, ByVal e As EntityChangeEventArgs)
            If Me.CanProceed(sender, e) Then
                Me.IsFinished = True
                RaiseEvent StepChanged(Me, Me.NextStep)
            Else
                RaiseEvent StepFailed(Me)
            End If
        End Sub

    End Class
End Namespace
