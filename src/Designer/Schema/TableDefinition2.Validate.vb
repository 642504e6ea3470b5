Namespace Designer.Schema

    Partial Friend Class TableDefinition2

        ''' <summary>The file the definition was read from; Nothing for one read from its XML text.</summary>
        Friend ReadOnly Property FullName() As String
            Get
                Return _xml.FilePath
            End Get
        End Property

        ''' <summary>A usable definition names its table and has at least one column.</summary>
        Friend Function Validate() As Boolean
            Return _xml.TableName <> "" AndAlso _xml.GetColumns().Length > 0
        End Function

    End Class

End Namespace
