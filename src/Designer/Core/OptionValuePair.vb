''' <summary>An entry of a drop-down list: the value it stands for and the text shown.</summary>
Public Class OptionValuePair
    Private ReadOnly _value As String
    Private ReadOnly _display As String

    Friend Sub New(ByVal value As String, ByVal display As String)
        _value = value
        _display = display
    End Sub

    Friend ReadOnly Property value() As String
        Get
            Return _value
        End Get
    End Property

    Friend ReadOnly Property display() As String
        Get
            Return _display
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return _display
    End Function
End Class
