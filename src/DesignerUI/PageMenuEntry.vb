' Holds the details of one page menu entry: page name, redirect URL, menu component, submenu,
' description and required roles. Each is a plain get/set property with no checks.
Namespace DesignerUI
  Friend Class PageMenuEntry
#Region "Member variables"
    Friend PageNameValue As String
    Friend RedirectUrlValue As String
    Friend MenuComponentValue As String
    Friend SubMenuValue As String
    Friend DescriptionValue As String
    Friend RequiredRolesValue As String
#End Region
#Region "Constructors"
    ''' <summary>
    ''' Submenu and description start as Nothing and must be set afterwards. Required roles default
    ''' to an empty string when omitted and are stored through the RequiredRoles property.
    ''' </summary>
    Friend Sub New(ByVal Pagename As String, ByVal PageRedirectURL As String, ByVal MenuComponent As String, Optional ByVal RequiredRoles As String = "")
      PageNameValue = Pagename
      RedirectUrlValue = PageRedirectURL
      MenuComponentValue = MenuComponent
      SubMenuValue = Nothing
      DescriptionValue = Nothing
      Me.RequiredRoles = RequiredRoles
    End Sub


#End Region
#Region "Properties"
    ''' <summary>
    ''' Setters store values unchanged, so Nothing and empty strings are both accepted for every
    ''' property.
    ''' </summary>
    Friend Property PageName() As String
      Get
        Return PageNameValue
      End Get
      Set(ByVal Value As String)
        PageNameValue = Value
      End Set
    End Property

    Friend Property PageRedirectUrl() As String
      Get
        Return RedirectUrlValue
      End Get
      Set(ByVal Value As String)
        RedirectUrlValue = Value
      End Set
    End Property

    Friend Property MenuComponent() As String
      Get
        Return MenuComponentValue
      End Get
      Set(ByVal Value As String)
        MenuComponentValue = Value
      End Set
    End Property

    Friend Property SubMenu() As String
      Get
        Return SubMenuValue
      End Get
      Set(ByVal Value As String)
        SubMenuValue = Value
      End Set
    End Property

    Friend Property Description() As String
      Get
        Return DescriptionValue
      End Get
      Set(ByVal Value As String)
        DescriptionValue = Value
      End Set
    End Property

    Friend Property RequiredRoles() As String
      Get
        Return RequiredRolesValue
      End Get
      Set(ByVal Value As String)
        RequiredRolesValue = Value
      End Set
    End Property

    ''' <summary>
    ''' Always reports the entry as visible; no stored value affects it.
    ''' </summary>
    Friend ReadOnly Property IsHidden() As Boolean
      Get
        Return False
      End Get
    End Property

#End Region
  End Class
End Namespace
