Namespace DesignerUI.Editing

Partial Class HtmlEditor

    ''' <summary>
    ''' Holds the separator used to join ids.
    ''' </summary>
    Friend Class Separators

        ''' <summary>
        ''' we use semicolon as separator because it is illeagal character for an ID.
        ''' </summary>
        ''' <remarks></remarks>
        Friend Const Separator As String = ";"
        ''' <summary>
        ''' Char form of Separator; the two must stay the same character.
        ''' </summary>
        Friend Const SeparatorChar As Char = ";"c

    End Class

End Class
End Namespace
