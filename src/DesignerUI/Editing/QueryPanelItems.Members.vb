Namespace DesignerUI.Editing
Partial Friend Class ButtonItem

    ''' <summary>
    ''' True when the button was built with an editor item.
    ''' </summary>
    Friend IsAttached As Boolean

End Class
End Namespace
