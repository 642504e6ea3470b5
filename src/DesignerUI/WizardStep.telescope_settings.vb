Namespace DesignerUI
    Partial Friend Class WizardStep

        ''' <summary>
        ''' The step's validation has ended: its outcome and errors go to the completion callback
        ''' (CompletionCallback), when one is set.
        ''' </summary>
        Protected Friend Overridable Sub OnValidated(ByVal success As Boolean, ByVal errors As ArrayList)
            If CompletedTarget IsNot Nothing Then
                CompletedTarget(success, errors)
            End If
        End Sub

    End Class
End Namespace
