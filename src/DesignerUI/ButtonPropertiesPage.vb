Namespace DesignerUI
Partial Friend Class ButtonPropertiesPage

    Friend Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Overrides Sub Refresh()
        ' Runs the panel's OnInitialized before the base refresh, every time.
        ButtonPropertiesPanel.OnInitialized()
        MyBase.Refresh()
    End Sub

End Class
End Namespace
