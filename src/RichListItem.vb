''' <summary>
''' An item of a server, database or table list box: the text it shows, the value it stands for,
''' and the database connection it belongs to.
''' </summary>
Public Class RichListItem

    Private ReadOnly _text As String
    Private ReadOnly _value As String
    Private ReadOnly _info As Object

    Friend Sub New(ByVal text As String, ByVal value As String, ByVal info As Object)
        _text = text
        _value = value
        _info = info
    End Sub

    Friend ReadOnly Property Text() As String
        Get
            Return _text
        End Get
    End Property

    Friend ReadOnly Property Value() As String
        Get
            Return _value
        End Get
    End Property

    Friend ReadOnly Property Info() As Object
        Get
            Return _info
        End Get
    End Property

    ''' <summary>
    ''' A list box shows an item by its ToString.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _text
    End Function

End Class
