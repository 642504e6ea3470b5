Imports GalvaVik.Designer

Namespace DesignerUI
Partial Friend Class StartPageControl

    ' The trial choices: an edition is tried only through an evaluation licence, which the activation
    ' dialog requests (HelpLauncher.CheckEvaluationStatus). Nothing here switches an edition on;
    ' afterwards the choices show the edition actually in use.

    Private Sub rbtnTryEnterprise_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        TryEdition(EditionManager.EditionNames.EnterpriseName)
    End Sub

    Private Sub rbtnTryProfessional_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        TryEdition(EditionManager.EditionNames.ProfessionalName)
    End Sub

    Private Sub rbtnTryFree_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        TryEdition(EditionManager.EditionNames.FreeName)
    End Sub

    Private Sub TryEdition(ByVal editionName As String)
        If Not String.Equals(EditionManager.GetEdition(), editionName, StringComparison.OrdinalIgnoreCase) Then
            HelpLauncher.CheckEvaluationStatus()
        End If
        InitTitle()
        Dim edition As String = EditionManager.GetEdition()
        _tryEnterpriseRadio.Checked = String.Equals(edition, EditionManager.EditionNames.EnterpriseName, StringComparison.OrdinalIgnoreCase)
        _tryProfessionalRadio.Checked = String.Equals(edition, EditionManager.EditionNames.ProfessionalName, StringComparison.OrdinalIgnoreCase)
        _tryFreeRadio.Checked = String.Equals(edition, EditionManager.EditionNames.FreeName, StringComparison.OrdinalIgnoreCase)
    End Sub

End Class
End Namespace
