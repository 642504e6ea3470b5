' Constructs the redirect dialog by initializing its designer components.
Namespace DesignerUI

    Partial Class RedirectDialog

        Friend Sub New()
            MyBase.New()

            InitializeComponent()
        End Sub

    End Class

End Namespace
