Namespace DesignerUI
    Partial Friend Class FolderPropertiesControl

        Friend Folder As TypedTreeNode

        ''' <summary>
        ''' InitializeDisplay runs only after InitializeComponent has run.
        ''' </summary>
        Friend Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            InitializeDisplay()

        End Sub

    End Class
End Namespace
