' A tag-binding dialog for image URLs. HelpUI holds HTML listing correct relative, absolute and
' file URLs, and incorrect ones that use backslashes.
Namespace DesignerUI
Partial Friend Class ImageUrlDialog
    Inherits TagBinderBase

    Friend Shared HelpUI As String = " Correct URLs<br><br>        MyImage.gif<br><br>        ../MyImage.gif<br><br>        http://www.sample.example/MyImage.gif<br><br>        File://C:\MyApp\MyImage.gif<br><br><br> Incorrect URLs<br><br>        http://www.sample.example\MyImage.gif<br><br>        ..\MyImage.gif"

    Friend Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
