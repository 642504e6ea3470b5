Namespace DesignerUI
    Partial Friend Class FilePropertiesControl2

        Friend CurrentFile As System.IO.FileInfo

        Friend Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            InitializeDisplay()

            ' The click handler is attached only after InitializeComponent has created BindButton.
            AddHandler BindButton.Click, AddressOf BindButton_Click
        End Sub

#Region "Accessors"
        ''' <summary>
        ''' The setter only stores the file. Nothing here refreshes the text boxes.
        ''' </summary>
        Friend Property SelectedFile() As System.IO.FileInfo
            Get
                Return Me.CurrentFile
            End Get
            Set(ByVal Value As System.IO.FileInfo)
                Me.CurrentFile = Value
            End Set
        End Property
#End Region

    End Class
End Namespace
