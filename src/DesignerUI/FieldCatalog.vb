Namespace DesignerUI

    ''' <summary>The fields of the application's pages, each under the unique id of its control.</summary>
    Friend Class FieldCatalog

        ''' <summary>What identifies a catalogued field: the unique id of its control.</summary>
        Friend Class EntryKey
            Friend ControlUniqueId As String
        End Class

        ''' <summary>A catalogued field.</summary>
        Friend Class CatalogEntry
            Inherits EntryKey
        End Class

    End Class

End Namespace
