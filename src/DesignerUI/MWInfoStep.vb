' Wizard step that opens the application directory chosen in the migration wizard's parent dialog
' when the user tries to leave the step, and keeps the user on the step with a message if opening
' fails.
Namespace DesignerUI
Partial Public Class MWInfoStep

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private _appPath As String

    Private Sub MWInfoStep_ValidateStep(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.ValidateStep
        Try
            ' A host that is not a MigrationWizard throws here, and the Catch handles it like an
            ' open failure.
            Me._appPath = CType(Wizard, MigrationWizard).ParentDlg.Path

            GalvaVik.Designer.DesignerContext.OpenApplicationDirectory(Me._appPath, Nothing)
        Catch ex As Exception
            GalvaVik.Designer.DesignerUtilities2.ShowMessage(Me, "Open Application Failed", ex.Message)
            ' Cancelling the validation keeps the wizard on this step.
            e.Cancel = True
        End Try

    End Sub

    Private Sub lblHelpLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblHelpLink.LinkClicked
        HelpLauncher.ShowHelpTopic(Me, "ConfirmMigration")
    End Sub

End Class '  MWInfoStep
End Namespace
