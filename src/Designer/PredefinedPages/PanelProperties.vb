Namespace Designer

    ''' <summary>
    ''' What a panel of a generated page is built from: its template, the table (and the one-to-many
    ''' child tables) it shows, the buttons chosen, and the menu entry the page gets. IsNew and
    ''' Changed tell the page builder whether the panel must be (re)written.
    ''' </summary>
    Partial Public Class PanelProperties

        Private _MasterDictionary As Hashtable
        Private _PanelTemplateObj As PanelTemplate = New PanelTemplate()
        Private _OneToManyTablePropertiesLists As New ArrayList()
        Private _IsOneToManyConfigured As Boolean = False
        Private _IsNew As Boolean = True
        Private _Changed As Boolean = False
        Private _OKButtonSelected As Boolean = False
        Private _CancelButtonSelected As Boolean = False
        Private _MenuName As String = ""
        Private _MenuRedirectURL As String = ""

        Public Sub New()
            Me.New(New Hashtable())
        End Sub

        ''' <summary>masterDictionary holds the names already used on the page the panel goes into.</summary>
        Public Sub New(ByVal masterDictionary As Hashtable)
            _MasterDictionary = masterDictionary
        End Sub

        Public ReadOnly Property MasterDictionary() As Hashtable
            Get
                Return _MasterDictionary
            End Get
        End Property

        Public Property PanelTemplateObj() As PanelTemplate
            Get
                Return _PanelTemplateObj
            End Get
            Set(ByVal Value As PanelTemplate)
                _PanelTemplateObj = Value
            End Set
        End Property

        ''' <summary>One TablePropertiesList per child table shown below the record.</summary>
        Public ReadOnly Property OneToManyTablePropertiesLists() As ArrayList
            Get
                Return _OneToManyTablePropertiesLists
            End Get
        End Property

        Public Property IsOneToManyConfigured() As Boolean
            Get
                Return _IsOneToManyConfigured
            End Get
            Set(ByVal Value As Boolean)
                _IsOneToManyConfigured = Value
            End Set
        End Property

        Public Property IsNew() As Boolean
            Get
                Return _IsNew
            End Get
            Set(ByVal Value As Boolean)
                _IsNew = Value
            End Set
        End Property

        Public Property Changed() As Boolean
            Get
                Return _Changed
            End Get
            Set(ByVal Value As Boolean)
                _Changed = Value
            End Set
        End Property

        Public Property OKButtonSelected() As Boolean
            Get
                Return _OKButtonSelected
            End Get
            Set(ByVal Value As Boolean)
                _OKButtonSelected = Value
            End Set
        End Property

        Public Property CancelButtonSelected() As Boolean
            Get
                Return _CancelButtonSelected
            End Get
            Set(ByVal Value As Boolean)
                _CancelButtonSelected = Value
            End Set
        End Property

        Public Property MenuName() As String
            Get
                Return _MenuName
            End Get
            Set(ByVal Value As String)
                _MenuName = Value
            End Set
        End Property

        Public Property MenuRedirectURL() As String
            Get
                Return _MenuRedirectURL
            End Get
            Set(ByVal Value As String)
                _MenuRedirectURL = Value
            End Set
        End Property

    End Class

End Namespace
