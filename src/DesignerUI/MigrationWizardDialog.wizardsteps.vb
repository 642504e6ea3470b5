Namespace DesignerUI

Partial Friend Class MigrationWizardDialog

    ''' <summary>
    ''' When it loads, the dialog creates the migration wizard and hosts it, filling the dialog, as
    ''' the other wizard dialogs do (an activation need not come before the first click).
    ''' </summary>
    Private Sub MigrationWizardDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        If Wizard IsNot Nothing Then Return
        Wizard = New MigrationWizard(Me)
        WizardHost.Embed(Me, Wizard)
    End Sub

End Class

End Namespace
