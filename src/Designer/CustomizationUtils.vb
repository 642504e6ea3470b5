Imports System.Xml

Namespace Designer

    'Represents a substitution read from a customization file.
    Friend Class CodeSubstitution
        ''' <summary>
        ''' Fields are Friend, so code in the assembly can bypass the properties; since every setter
        ''' here stores its value unchanged, both routes give the same result. None has an
        ''' initializer, so each property reads Nothing until assigned.
        ''' </summary>
        Friend _name As String
        Friend _template As String
        Friend _replacement As String
        Friend _framework As String
        Friend _culture As String
        ''' <summary>
        ''' Read and written as SpecifiedItems; the property hands out and keeps the same array
        ''' instance, so element changes made through either reference are seen by the other.
        ''' </summary>
        Friend _lines As String()
        Friend _language As String
        Friend _content As String
        Friend _typeParam As String
        Friend _descriptionParam As String
        Friend _fileExtension As String

        Friend Property NameParam() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Friend Property Template() As String
            Get
                Return _template
            End Get
            Set(ByVal value As String)
                _template = value
            End Set
        End Property

        Friend Property Replacement() As String
            Get
                Return _replacement
            End Get
            Set(ByVal value As String)
                _replacement = value
            End Set
        End Property

        Friend Property Framework() As String
            Get
                Return _framework
            End Get
            Set(ByVal value As String)
                _framework = value
            End Set
        End Property

        Friend Property Culture() As String
            Get
                Return _culture
            End Get
            Set(ByVal value As String)
                _culture = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing in this class allocates the array, so the property returns Nothing until a
        ''' caller sets it and must be checked before enumerating.
        ''' </summary>
        Friend Property SpecifiedItems() As String()
            Get
                Return _lines
            End Get
            Set(ByVal value As String())
                _lines = value
            End Set
        End Property

        Friend Property Language() As String
            Get
                Return _language
            End Get
            Set(ByVal value As String)
                _language = value
            End Set
        End Property

        Friend Property Content() As String
            Get
                Return _content
            End Get
            Set(ByVal value As String)
                _content = value
            End Set
        End Property

        Friend Property TypeParam() As String
            Get
                Return _typeParam
            End Get
            Set(ByVal value As String)
                _typeParam = value
            End Set
        End Property

        Friend Property DescriptionParam() As String
            Get
                Return _descriptionParam
            End Get
            Set(ByVal value As String)
                _descriptionParam = value
            End Set
        End Property

        Friend Property FileExtension() As String
            Get
                Return _fileExtension
            End Get
            Set(ByVal value As String)
                _fileExtension = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A simple key and value holder: the constructor stores both arguments without checks, so
    ''' null, empty or repeated keys are kept as given and GetName and GetValue return them
    ''' unchanged.
    ''' </summary>
    Friend Class NameValuePair2
        Friend _name As String
        Friend _value As String
        Friend Sub New(ByVal Key As String, ByVal Value As String)
            _name = Key
            _value = Value
        End Sub
        Friend Function GetName() As String
            Return _name
        End Function
        Friend Function GetValue() As String
            Return _value
        End Function
    End Class

    ''' <summary>
    ''' Keeps the two directional variants of one style side by side; neither getter falls back to
    ''' the other, so a Nothing variant comes back as Nothing.
    ''' </summary>
    Friend Class StylePair
        Friend _leftToRightContent As String
        Friend _rightToLeftContent As String
        Friend Sub New(ByVal leftToRightStyleContent As String, ByVal rightToLeftStyleContent As String)
            _leftToRightContent = leftToRightStyleContent
            _rightToLeftContent = rightToLeftStyleContent
        End Sub
        Friend Function GetLeftToRightContent() As String
            Return _leftToRightContent
        End Function
        Friend Function GetRightToLeftContent() As String
            Return _rightToLeftContent
        End Function
    End Class

    ''' <summary>
    ''' Fills itself from one XML item node in the constructor, reading the Language, Class, Type,
    ''' Framework and Content children; UpdatedCode is the one value it leaves for callers to set.
    ''' </summary>
    Friend Class CodeFragment
        Friend _language As String
        Friend _className As String
        Friend _typeName As String
        ''' <summary>
        ''' The constructor overwrites this initializer with the Framework child's text, which is
        ''' String.Empty rather than Nothing when the child is absent.
        ''' </summary>
        Friend _framework As String = String.Empty
        Friend _content As String
        Friend _extra As String

        Friend Sub New(ByVal itemNode As XmlNode)
            ' Child names are matched case-sensitively: for <Item><Language>VB</Language></Item>
            ' Language becomes "VB" while ClassParam, TypeParam and ContentParam become
            ' String.Empty.
            Language = GetParameterValue("Language", itemNode)
            ClassParam = GetParameterValue("Class", itemNode)
            TypeParam = GetParameterValue("Type", itemNode)
            Framework = GetParameterValue("Framework", itemNode)
            ' A Framework attribute is used only when there is no non-empty Framework child
            ' element; the child wins when both are present.
            If (IsNothing(Framework)) OrElse Framework = String.Empty Then
                ' The cast requires itemNode to be an element; another node type raises
                ' InvalidCastException.
                Dim element As XmlElement = CType(itemNode, XmlElement)
                ' GetAttribute gives String.Empty for a missing attribute, leaving Framework
                ' empty; an empty <Framework/> child with Framework="X" on the item yields "X".
                Dim aspNodeValue As String = element.GetAttribute("Framework")
                If Not aspNodeValue = String.Empty Then
                    Framework = aspNodeValue
                End If
            End If
            ' InnerText drops child element tags, so markup inside Content survives only as CDATA
            ' or escaped text.
            ContentParam = GetParameterValue("Content", itemNode)
        End Sub

        Friend Property Language() As String
            Get
                Return _language
            End Get
            Set(ByVal value As String)
                _language = value
            End Set
        End Property

        Friend Property ClassParam() As String
            Get
                Return _className
            End Get
            Set(ByVal value As String)
                _className = value
            End Set
        End Property

        Friend Property TypeParam() As String
            Get
                Return _typeName
            End Get
            Set(ByVal value As String)
                _typeName = value
            End Set
        End Property

        Friend Property Framework() As String
            Get
                Return _framework
            End Get
            Set(ByVal value As String)
                _framework = value
            End Set
        End Property

        Friend Property ContentParam() As String
            Get
                Return _content
            End Get
            Set(ByVal value As String)
                _content = value
            End Set
        End Property

        ''' <summary>
        ''' Not read from XML; it stays Nothing after construction until a caller assigns it, unlike
        ''' the other properties, which hold text or String.Empty.
        ''' </summary>
        Friend Property UpdatedCode() As String
            Get
                Return _extra
            End Get
            Set(ByVal value As String)
                _extra = value
            End Set
        End Property

        ''' <summary>
        ''' Builds a relative XPath such as "./Content" from elementName; the expression uses no
        ''' namespace manager, so a child in a default XML namespace does not match and reads as
        ''' missing.
        ''' </summary>
        Private Function GetParameterValue(ByVal elementName As String, ByVal itemNode As XmlNode) As String
            ' Only direct children are searched, and the first match wins when an element repeats.
            Dim categoryNode As XmlNode = itemNode.SelectSingleNode(String.Concat("./", elementName))
            ' An absent child and an empty one both end as String.Empty, so callers cannot tell
            ' them apart.
            If IsNothing(categoryNode) Then
                Return String.Empty
            End If
            ' The text is returned untrimmed, so whitespace around the value in the file is kept.
            Return categoryNode.InnerText
        End Function
    End Class

    'to read xml config nodes
    Friend Class NameKey
        Friend _key As String
        ''' <summary>
        ''' The argument goes through the Key setter, which stores it as given, including Nothing.
        ''' </summary>
        Friend Sub New(ByVal paramObjName As String)
            Key = paramObjName
        End Sub
        Friend Property Key() As String
            Get
                Return _key
            End Get
            Set(ByVal value As String)
                _key = value
            End Set
        End Property
    End Class

End Namespace
