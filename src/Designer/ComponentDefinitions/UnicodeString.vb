Namespace Designer.ComponentDefinitions.Resources

    ''' <summary>Markup text to be read as IML.</summary>
    Public Class UnicodeString

        ''' <summary>
        ''' Set only by the constructor, which rejects Nothing, so Value never returns Nothing; an
        ''' empty string is still accepted.
        ''' </summary>
        Private ReadOnly m_Value As String

        Public Sub New(ByVal value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_Value = value
        End Sub

        ''' <summary>
        ''' The text exactly as it was given, untrimmed and unchecked as markup.
        ''' </summary>
        Public ReadOnly Property Value() As String
            Get
                Return m_Value
            End Get
        End Property

    End Class

End Namespace
