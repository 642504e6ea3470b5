Namespace DesignerUI.FieldEditor

    Friend Class Migration2

        ''' <summary>
        ''' What a schema migration does to a column.
        ''' </summary>
        Friend Enum MigrationAction
            Add
            Change
            Delete
            Rename
        End Enum

    End Class

End Namespace

Namespace DesignerUI.Dialogs

    ''' <summary>
    ''' The menu item an add/edit menu item dialog was opened from.
    ''' </summary>
    Friend Class MenuItemModel
    End Class

End Namespace

Namespace DesignerUI

    ''' <summary>
    ''' The lenses of the code telescope that its layers share.
    ''' </summary>
    Public Class SharedLenseCollection
    End Class

End Namespace
