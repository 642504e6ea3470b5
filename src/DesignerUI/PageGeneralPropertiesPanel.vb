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

End Class
End Namespace
