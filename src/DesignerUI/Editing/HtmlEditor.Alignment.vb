' Enumerations of horizontal text alignment and vertical alignment values, each ending in an
' Unknown member.
Namespace DesignerUI.Editing

Partial Class HtmlEditor

    Friend Enum TextAlignmentType
        Left
        Center
        Justify
        Right
        Unknown
    End Enum

    Friend Enum VerticalAlignmentType
        Baseline
        Bottom
        Middle
        Subscript
        Superscript
        TextTop
        TextBottom
        Top
        Unknown
    End Enum

End Class
End Namespace
