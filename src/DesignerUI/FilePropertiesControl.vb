Namespace DesignerUI
    Partial Friend Class FilePropertiesControl

        Friend Model As TypedTreeNode

        Friend FilePath As String

        Friend Property CurrentFilePath() As String
            Get
                Return Me.FilePath
            End Get
            Set(ByVal Value As String)
                Me.FilePath = Value
            End Set
        End Property

        ''' <summary>
        ''' InitializeProperties must run after InitializeComponent, so the child controls already
        ''' exist when it runs.
        ''' </summary>
        Friend Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()


            'Add any initialization after the InitializeComponent() call
            InitializeProperties()
        End Sub
    End Class
End Namespace
