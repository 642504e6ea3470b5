''' <summary>
''' Defines two plain holders. ListItem2 is a list entry with display text, a string value and an
''' arbitrary tag, all read through read-only properties; lookups such as getIndexFromServerName
''' match on Value while the list shows Text. NameMapping stores a word, the name it maps to, and a
''' prefix and suffix, each exposed through a read/write property.
''' </summary>
Friend Class ListItem2

    ''' <summary>
    ''' The fields are Friend, so assembly code can change an item after construction even though
    ''' the properties are read-only.
    ''' </summary>
    Friend DisplayText As String
    Friend ItemValue As String
    Friend ItemTag As Object

    Friend Sub New(ByVal Text As String, ByVal Value As String, ByVal info As Object)
        DisplayText = Text
        ItemValue = Value
        ItemTag = info
    End Sub

    Friend ReadOnly Property Text() As String
        Get
            Return DisplayText
        End Get
    End Property

    Friend ReadOnly Property Value() As String
        Get
            Return ItemValue
        End Get
    End Property

    Friend ReadOnly Property Tag() As Object
        Get
            Return ItemTag
        End Get
    End Property

    ' A list shows the item by its text.
    Public Overrides Function ToString() As String
        Return DisplayText
    End Function
End Class


Friend Class NameMapping

    Friend WordStore As String
    Friend MappedStore As String
    Friend PrefixStore As String
    Friend SuffixStore As String

    ''' <summary>
    ''' Assigns through the properties, which only store, so this is the same as setting the backing
    ''' fields.
    ''' </summary>
    Friend Sub New(ByVal word As String, ByVal mapToVal As String, ByVal prefixVal As String, ByVal suffixVal As String)
        Me.WordName = word
        Me.MappedName = mapToVal
        Me.Prefix = prefixVal
        Me.Suffix = suffixVal
    End Sub

    Friend Property WordName() As String
        Get
            Return WordStore
        End Get
        Set(ByVal value As String)
            WordStore = value
        End Set
    End Property

    Friend Property MappedName() As String
        Get
            Return MappedStore
        End Get
        Set(ByVal value As String)
            MappedStore = value
        End Set
    End Property

    Friend Property Prefix() As String
        Get
            Return PrefixStore
        End Get
        Set(ByVal value As String)
            PrefixStore = value
        End Set
    End Property

    Friend Property Suffix() As String
        Get
            Return SuffixStore
        End Get
        Set(ByVal value As String)
            SuffixStore = value
        End Set
    End Property
End Class
