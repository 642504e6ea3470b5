Namespace Designer

    ''' <summary>
    ''' The outcome of a piece of background work (opening or migrating an application, looking
    ''' up a table), passed to the listeners of ProcessingThreadBase.ItemProcessed.
    ''' </summary>
    Friend Class AppCreator
        Private ReadOnly _success As Boolean
        Private ReadOnly _processingException As Exception

        Friend Sub New(ByVal success As Boolean, ByVal processingException As Exception)
            _success = success
            _processingException = processingException
        End Sub

        Friend ReadOnly Property Success() As Boolean
            Get
                Return _success
            End Get
        End Property

        ''' <summary>What made the work fail; Nothing after a success.</summary>
        Friend ReadOnly Property ProcessingException() As Exception
            Get
                Return _processingException
            End Get
        End Property
    End Class

End Namespace
