Namespace DesignerUI
Partial Friend Class ButtonStylesPage

    Friend Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Overrides Sub Refresh()
        ' Runs the panel's OnInitialized before the base refresh, every time.
        ButtonStylesPanel.OnInitialized()
        MyBase.Refresh()
    End Sub

End Class
End Namespace
