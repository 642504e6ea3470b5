' Builds the support form; clicking its link opens technical support through HelpLauncher.
Partial Class SupportForm

    Friend Sub New()
        InitializeComponent()
    End Sub

    Private Sub SupportLink_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles SupportLink.LinkClicked
        GalvaVik.DesignerUI.HelpLauncher.OpenTechnicalSupport()
    End Sub

End Class
