Namespace Designer

    Partial Friend Class CodeSubstitution
        Friend _additionalDescription As String

        ''' <summary>
        ''' A second text on the variable, shown beside the value panel (for a table or field) or
        ''' above the file panel.
        ''' </summary>
        Friend Property AdditionalDescription() As String
            Get
                Return _additionalDescription
            End Get
            Set(ByVal value As String)
                _additionalDescription = value
            End Set
        End Property
    End Class

End Namespace
