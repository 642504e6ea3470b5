Imports GalvaVik.Designer

Namespace DesignerUI
    Partial Friend Class AboutForm

        ''' <summary>Shows the product key of the licence in use; empty when the designer holds none.</summary>
        Private Sub InitLicenseKey()
            LicenseKeyTextBox.ReadOnly = True
            LicenseKeyTextBox.Text = Designer.Licensing.LicenseManager.GetSerialNumber(EditionManager.License)
        End Sub

        Private Sub AboutForm_Load(ByVal sender As Object, ByVal e As EventArgs)
            EditionLabel.Text = EditionManager.GetEdition()
            VersionLabel.Text = "Version " & SharedUtils.GetVersionMajorMinorBuild()
            OkButton.DialogResult = DialogResult.OK
            AcceptButton = OkButton
            KeyPreview = True
        End Sub

        ''' <summary>Gives the focus back to the window the box was opened from.</summary>
        Private Sub AboutForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
            If Owner IsNot Nothing Then Owner.Activate()
        End Sub

    End Class
End Namespace
