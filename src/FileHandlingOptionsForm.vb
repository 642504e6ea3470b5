' Windows form whose help button opens the "SourceControl" help topic, passing the form itself to
' the launcher. A shared flag, False at start, holds one PromptSuppressed value for all instances
' of the form.
Partial Friend Class FileHandlingOptionsForm
    Inherits System.Windows.Forms.Form
    Friend Shared PromptSuppressed As Boolean = False

    Private Sub rbnAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnAlert.CheckedChanged
    End Sub

    Private Sub rbnOverwrite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnOverwrite.CheckedChanged
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        GalvaVik.DesignerUI.HelpLauncher.ShowHelpTopic(Me, "SourceControl")
    End Sub

End Class
