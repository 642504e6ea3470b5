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

        ''' <summary>
        ''' The Introduction step of a wizard says what the wizard does in its description strip,
        ''' which fills the step (the pictures these steps were drawn around do not ship).
        ''' </summary>
        Friend Shared Sub ShowIntroduction(ByVal descriptionPanel As Panel, ByVal text As String)
            descriptionPanel.Dock = DockStyle.Fill
            descriptionPanel.BackColor = SystemColors.Window
            descriptionPanel.Padding = New Padding(16)
            For Each label As Control In descriptionPanel.Controls
                label.Dock = DockStyle.Fill
                label.Text = text
                CType(label, Label).TextAlign = ContentAlignment.TopLeft
            Next
            descriptionPanel.Visible = True
            descriptionPanel.BringToFront()
        End Sub

    End Class

End Namespace
