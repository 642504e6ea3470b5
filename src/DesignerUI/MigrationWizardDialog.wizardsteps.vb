Namespace DesignerUI

Partial Friend Class MigrationWizardDialog

    ''' <summary>
    ''' On its first activation the dialog creates the migration wizard and hosts it, filling the
    ''' dialog; later activations keep that wizard.
    ''' </summary>
    Private Sub MigrationWizardDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
        If Wizard IsNot Nothing Then Return
        Wizard = New MigrationWizard(Me)
        WizardHost.Embed(Me, Wizard)
    End Sub

End Class

End Namespace
