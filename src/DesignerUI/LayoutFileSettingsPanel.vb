Namespace DesignerUI

Partial Class LayoutFileSettingsPanel

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
        ' Designer controls are built first, then headers are set up before the pages.
        InitializeHeaders()
        InitializePages()
    End Sub

End Class

End Namespace
