Namespace DesignerUI
    Partial Friend Class WizardStep

        ''' <summary>True when the step edits an existing application rather than a new one.</summary>
        Friend IsEditMode As Boolean

    End Class
End Namespace
