' Updates the help image of a post-save step whenever a radio choice changes. On validation it
' first runs the base check and then shows a text describing the checked option.
Option Strict Off
Option Explicit On 
Imports GalvaVik.DesignerUI.Main
Namespace DesignerUI
Partial Friend Class PostSaveStep
    Inherits GalvaVik.DesignerUI.BaseForm

    Private Sub rbtn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendEmailRadio.CheckedChanged
        UpdateHelpImage()
    End Sub

    Private Sub GoToUrlRadio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GoToUrlRadio.CheckedChanged
        UpdateHelpImage()
    End Sub

    Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidateStep(e)

        ' The options are tested in order and the first checked one wins; if none of the four is
        ' checked, the help text is left unchanged.
        If StayRadio.Checked = True Then
            Me.UpdateHelpImage("Stay on the current page.")

        ElseIf GoBackRadio.Checked = True Then
            Me.UpdateHelpImage("Go back to the previous page.")

        ElseIf GoBackRefreshRadio.Checked = True Then
            Me.UpdateHelpImage("Go back to the previous page and refresh its data.")

        ElseIf CloseWindowRadio.Checked = True Then
            Me.UpdateHelpImage("Close the browser window.")

        End If

    End Sub

End Class
End Namespace
