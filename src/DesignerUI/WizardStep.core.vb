Namespace DesignerUI
    Partial Friend Class WizardStep

        ''' <summary>
        ''' The step's work has ended: its outcome goes to CompletionCallback when one is set.
        ''' </summary>
        Protected Friend Overridable Sub OnCompleted(ByVal success As Boolean, ByVal errors As ArrayList)
            If CompletionCallback IsNot Nothing Then
                CompletionCallback.Invoke(success, errors)
            End If
        End Sub

    End Class
End Namespace
