Namespace Licensing

    ''' <summary>
    ''' What the user typed into the activation form: the product key and activation code, and
    ''' the name and contact details sent with an activation or trial request.
    ''' </summary>
    Public Class LicenseInformation
        ''' <summary>
        ''' All ten fields are ReadOnly and are assigned only in the constructor, so an instance
        ''' never changes once built; to change any detail, create a new instance.
        ''' </summary>
        Private ReadOnly _serialNumber As String
        Private ReadOnly _activationKey As String
        Private ReadOnly _clientKey As String
        Private ReadOnly _firstName As String
        Private ReadOnly _lastName As String
        Private ReadOnly _company As String
        Private ReadOnly _countryCode As String
        Private ReadOnly _areaCode As String
        Private ReadOnly _phone As String
        Private ReadOnly _email As String

        ''' <summary>
        ''' Friend, so only code in this assembly creates instances. All ten parameters are strings
        ''' taken by position, so swapping two arguments still compiles and quietly stores a value
        ''' in the wrong field.
        ''' </summary>
        Friend Sub New(ByVal serialNumber As String, ByVal activationKey As String, ByVal clientKey As String, _
                       ByVal firstName As String, ByVal lastName As String, ByVal company As String, _
                       ByVal countryCode As String, ByVal areaCode As String, ByVal phone As String, ByVal email As String)
            ' Each field copies its parameter unchanged, with no trimming or checks, so Nothing or
            ' "" is kept as given and callers must clean input first.
            _serialNumber = serialNumber
            _activationKey = activationKey
            _clientKey = clientKey
            _firstName = firstName
            _lastName = lastName
            _company = company
            _countryCode = countryCode
            _areaCode = areaCode
            _phone = phone
            _email = email
        End Sub

        ''' <summary>
        ''' Returns the value exactly as passed to the constructor, which may be Nothing.
        ''' </summary>
        Friend ReadOnly Property SerialNumber() As String
            Get
                Return _serialNumber
            End Get
        End Property

        Friend ReadOnly Property ActivationKey() As String
            Get
                Return _activationKey
            End Get
        End Property

        Friend ReadOnly Property ClientKey() As String
            Get
                Return _clientKey
            End Get
        End Property

        Friend ReadOnly Property FirstName() As String
            Get
                Return _firstName
            End Get
        End Property

        Friend ReadOnly Property LastName() As String
            Get
                Return _lastName
            End Get
        End Property

        Friend ReadOnly Property Company() As String
            Get
                Return _company
            End Get
        End Property

        ''' <summary>
        ''' CountryCode, AreaCode and Phone are kept as three separate strings and are never joined
        ''' here; whoever reads them must combine them.
        ''' </summary>
        Friend ReadOnly Property CountryCode() As String
            Get
                Return _countryCode
            End Get
        End Property

        Friend ReadOnly Property AreaCode() As String
            Get
                Return _areaCode
            End Get
        End Property

        Friend ReadOnly Property Phone() As String
            Get
                Return _phone
            End Get
        End Property

        ''' <summary>
        ''' Like the other properties this is Friend, so code outside this assembly cannot read it.
        ''' </summary>
        Friend ReadOnly Property Email() As String
            Get
                Return _email
            End Get
        End Property
    End Class

End Namespace
