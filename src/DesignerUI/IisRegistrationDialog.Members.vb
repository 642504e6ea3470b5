Namespace DesignerUI
    Partial Friend Class IisRegistrationDialog

        ''' <summary>
        ''' Setting DialogResult on the two buttons makes Enter and Escape close the dialog with OK
        ''' or Cancel. The FormClosed handler acts only on OK. Install starts ticked.
        ''' </summary>
        Private Sub IisRegistrationDialog_Load(ByVal sender As Object, ByVal e As EventArgs)
            KeyPreview = True
            btnOk.DialogResult = DialogResult.OK
            btnCancel.DialogResult = DialogResult.Cancel
            AcceptButton = btnOk
            CancelButton = btnCancel
            cbxInstall.Checked = True
        End Sub

        Private Sub IisRegistrationDialog_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            ' KeyPreview, set on load, lets the form see F1 before the focused control does.
            ' Marking the key handled keeps it from reaching that control as well.
            If e.KeyCode = Keys.F1 Then
                btnHelp.PerformClick()
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Closing with OK runs the chosen registration steps (uninstall, register, client scripts);
        ''' nothing runs when none is chosen.
        ''' </summary>
        Private Sub IisRegistrationDialog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
            If DialogResult <> DialogResult.OK Then Return
            If Not (cbxUninstall.Checked OrElse cbxInstall.Checked OrElse cbxScripts.Checked) Then Return
            ' The current cursor is saved so it can be put back once the registration run returns.
            Dim saveCursor As Cursor = Cursor.Current
            Cursor.Current = Cursors.WaitCursor
            HelpLauncher.RunAspNetRegistration(cbxUninstall.Checked, cbxInstall.Checked, cbxScripts.Checked)
            Cursor.Current = saveCursor
        End Sub

    End Class
End Namespace
