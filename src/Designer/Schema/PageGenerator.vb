Namespace Designer.Schema

    ''' <summary>The generation of an application's table pages (WizardHelpers.GeneratePages).</summary>
    Friend NotInheritable Class PageGenerator

        Private Sub New()
        End Sub

        ''' <summary>Told of each page written, by the path of its definition file.</summary>
        Friend Delegate Sub GenerateCallback(ByVal pagePath As String)

    End Class

End Namespace
