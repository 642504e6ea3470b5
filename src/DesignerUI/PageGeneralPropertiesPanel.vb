Namespace DesignerUI
Partial Friend Class PageGeneralPropertiesPanel

    Friend _pageRecord As TypedTreeNode

    Friend Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call 
        InitializeUI()
        ' InitializeLayout is the last step of construction and runs after InitializeUI.
        InitializeLayout()

    End Sub

    ''' <summary>The run and preview shortcuts work on a page, so they stay off until one is set.</summary>
    Private Sub InitializeUI()
        _shortcutToWebPage.Enabled = _pageRecord IsNot Nothing
    End Sub

    ''' <summary>The shortcuts sit along the top and the general area takes the rest.</summary>
    Private Sub InitializeLayout()
        _shortcutToWebPage.Dock = DockStyle.Top
        _generalAreaPanel.Dock = DockStyle.Fill
        _generalAreaPanel.BringToFront()
    End Sub

End Class
End Namespace
