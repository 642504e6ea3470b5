' Stand-in for Genghis.Windows.Forms.CoolMainMenu, ThemedButton and CustomStateTreeView of the Genghis library
' (outside library, not served by any registry): the main menu that holds CoolMenuItems, a button, and a tree
' view whose check-state pictures come from an image list.
Namespace Genghis.Windows.Forms

    Public Class CoolMainMenu
        Inherits MainMenu
    End Class

    Public Class ThemedButton
        Inherits Button
    End Class

    Public Class CustomStateTreeView
        Inherits TreeView

        ''' <summary>The pictures of the nodes' check states (the tree's StateImageList); Nothing for none.</summary>
        Public Property CheckStateImageList() As ImageList
            Get
                Return StateImageList
            End Get
            Set(ByVal value As ImageList)
                StateImageList = value
            End Set
        End Property
    End Class

End Namespace
