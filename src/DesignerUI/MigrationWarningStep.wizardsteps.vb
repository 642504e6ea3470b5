Option Explicit On
Option Strict On

Namespace DesignerUI

Partial Friend Class MigrationWarningStep

    ''' <summary>
    ''' Leaving the warning opens the application the migration wizard's dialog was started on.
    ''' </summary>
    Private Sub MigrationWarningStep_ValidateStep(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim dialog As MigrationWizardDialog = CType(Wizard, MigrationWizard).ParentDlg
        GalvaVik.Designer.DesignerContext.OpenApplicationDirectory(dialog.Path, Nothing)
    End Sub

End Class

End Namespace
