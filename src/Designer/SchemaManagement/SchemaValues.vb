Namespace Designer.Schema

    ''' <summary>
    ''' Holds one value of the application data cache; the setters derived from it only narrow
    ''' which kinds of value may be assigned.
    ''' </summary>
    Public Class ValueBase

        Private _value As Object

        Friend Sub Assign(ByVal value As Object)
            _value = value
        End Sub

        Friend ReadOnly Property Value() As Object
            Get
                Return _value
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A database (or table) of the application queued for the data cache: its name and its
    ''' connection; toRemove marks one that is to leave the cache.
    ''' </summary>
    Public Class TableEntry

        Friend ReadOnly Name As String
        Friend ReadOnly Connection As BaseClasses.Configuration.DatabaseConnection
        Friend ReadOnly ToRemove As Boolean

        Friend Sub New(ByVal name As String, ByVal connection As BaseClasses.Configuration.DatabaseConnection, ByVal toRemove As Boolean)
            Me.Name = name
            Me.Connection = connection
            Me.ToRemove = toRemove
        End Sub

    End Class

    ''' <summary>A parameter held by a ParameterSetter.</summary>
    Public Class ParamInfo
    End Class

    ''' <summary>An item held by an ItemSetter.</summary>
    Public Class ItemInfo
    End Class

End Namespace
