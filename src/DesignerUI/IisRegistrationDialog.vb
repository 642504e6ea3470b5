Namespace DesignerUI
#Region "Classes"
    Partial Friend Class IisRegistrationDialog

        ''' <summary>
        ''' Builds the designer controls first, then runs form setup, and only then attaches the
        ''' close, load and key handlers, so those handlers start with every control in place.
        ''' </summary>
        Friend Sub New()
            MyBase.New()
            InitializeComponent()
            InitializeForm()

            AddHandler Me.FormClosed, AddressOf IisRegistrationDialog_FormClosed
            AddHandler Me.Load, AddressOf IisRegistrationDialog_Load
            AddHandler Me.KeyDown, AddressOf IisRegistrationDialog_KeyDown
        End Sub

        ''' <summary>
        ''' Runs after InitializeComponent, so code here can use the controls the designer creates.
        ''' </summary>
        Private Sub InitializeForm()
        End Sub

        Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
            ' Hands the dialog and the topic name to HelpLauncher to show the matching help page.
            HelpLauncher.ShowHelpTopic(Me, "RegisterAspNetWithIIS")
        End Sub

    End Class
#End Region
End Namespace
