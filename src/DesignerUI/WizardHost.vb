Namespace DesignerUI

    ''' <summary>
    ''' Places a wizard, itself a form, inside the dialog that hosts it: borderless, filling the
    ''' dialog. The wizard is shown when the dialog loads (at once when the dialog is already
    ''' shown), since a form shown before ShowDialog is disabled by it (Mono).
    ''' </summary>
    Friend NotInheritable Class WizardHost

        Private Sub New()
        End Sub

        Friend Shared Sub Embed(ByVal dialog As Form, ByVal wizard As Form)
            wizard.TopLevel = False
            wizard.FormBorderStyle = FormBorderStyle.None
            wizard.Dock = DockStyle.Fill
            dialog.Controls.Add(wizard)
            If dialog.Visible Then
                wizard.Show()
            Else
                AddHandler dialog.Load, Sub(sender As Object, e As EventArgs) wizard.Show()
            End If
        End Sub

    End Class

End Namespace
