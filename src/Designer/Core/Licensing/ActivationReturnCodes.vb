Namespace Designer.Licensing

    ''' <summary>
    ''' The reply of the older operations of the activation web service (ActivationServer):
    ''' whether the request was granted, and the server's message.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/mktg/ActivationServer")> _
    Public Class ActivationReturnCode
        Private successField As Boolean
        Private messageField As String

        Public Property Success() As Boolean
            Get
                Return successField
            End Get
            Set(ByVal value As Boolean)
                successField = value
            End Set
        End Property

        Public Property Message() As String
            Get
                Return messageField
            End Get
            Set(ByVal value As String)
                messageField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The reply of the current operations of the activation web service: whether the request
    ''' was granted, the server's message, and the key the server gives this machine.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/mktg/ActivationServer")> _
    Public Class ActivationReturnCode2
        Private successField As Boolean
        Private messageField As String
        Private nexusKeyField As String

        Public Property Success() As Boolean
            Get
                Return successField
            End Get
            Set(ByVal value As Boolean)
                successField = value
            End Set
        End Property

        Public Property Message() As String
            Get
                Return messageField
            End Get
            Set(ByVal value As String)
                messageField = value
            End Set
        End Property

        Public Property NexusKey() As String
            Get
                Return nexusKeyField
            End Get
            Set(ByVal value As String)
                nexusKeyField = value
            End Set
        End Property
    End Class

End Namespace
