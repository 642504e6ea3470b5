Namespace DesignerUI
Partial Friend Class CookieSettingsForm

    ''' <summary>
    ''' InitializeComponent runs first so the designer-created controls exist before
    ''' InitializeDialog.
    ''' </summary>
    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitializeDialog()


    End Sub

    Friend IsLoaded As Boolean = False
    Friend Const TrueText = "true"
    Friend Const FalseText = "false"

End Class
End Namespace
