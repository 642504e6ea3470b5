' Builds a PropertyTable from a file's full path at construction and exposes that same instance
' through Table.
Namespace Designer
Friend Class PropertyTableHolder

    Friend _properties As PropertyTable

    Friend Sub New(ByVal finfo As System.IO.FileInfo)
        _properties = New PropertyTable(finfo.FullName)
    End Sub

    Friend ReadOnly Property Table() As PropertyTable
        Get
            Return _properties
        End Get
    End Property

End Class
End Namespace
