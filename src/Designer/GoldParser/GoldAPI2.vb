Namespace Designer.GoldParser

    ''' <summary>
    ''' The code parser's shared state: the grammar it loaded for the application's code language.
    ''' Reset drops it, so that after the language is switched the next parse loads the grammar of
    ''' the new language.
    ''' </summary>
    Friend NotInheritable Class GoldAPI2

        Private Shared _loadedGrammar As Object

        Private Sub New()
        End Sub

        Friend Shared Sub Reset()
            _loadedGrammar = Nothing
        End Sub

    End Class

End Namespace
