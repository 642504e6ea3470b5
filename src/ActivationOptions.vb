' Holds the choices of an activation flow: three optional text values (product key, company ID,
' user name) and the dialog results of the trial, activate and deactivate steps. Each text
' property keeps a flag beside its backing field. Setting Nothing, an empty string or an
' all-whitespace string only clears the flag, so the getter returns Nothing while the old text
' stays in the field. A non-blank value is stored untrimmed. ConfiguredCount adds up the three
' flags, giving 0 to 3; with a key and a user name set and the company ID blanked it gives 2.
Partial Class ActivationOptions
  Friend _hasProductKey As Boolean
  Friend _hasCompanyId As Boolean
  Friend _hasUserName As Boolean

  Friend TrialDialogResult As DialogResult
  Friend ActivateDialogResult As DialogResult
  Friend DeactivateDialogResult As DialogResult

  Friend _productKey As String
  Friend Property ProductKey() As String
    Get
      If Not _hasProductKey Then
        Return Nothing
      End If
      Return _productKey
    End Get
    Set(ByVal value As String)
      If value Is Nothing OrElse value.Trim = "" Then
        _hasProductKey = False
      Else
        _hasProductKey = True
        _productKey = value
      End If
    End Set
  End Property

  Friend Property TrialResult() As DialogResult
    Get
      Return TrialDialogResult
    End Get
    Set(ByVal value As DialogResult)
      TrialDialogResult = value
    End Set
  End Property

  Friend Property ActivateResult() As DialogResult
    Get
      Return ActivateDialogResult
    End Get
    Set(ByVal value As DialogResult)
      ActivateDialogResult = value
    End Set
  End Property

  Friend Property DeactivateResult() As DialogResult
    Get
      Return DeactivateDialogResult
    End Get
    Set(ByVal value As DialogResult)
      DeactivateDialogResult = value
    End Set
  End Property

  Friend _companyId As String
  Friend Property CompanyId() As String
    Get
      If Not _hasCompanyId Then
        Return Nothing
      End If
      Return _companyId
    End Get
    Set(ByVal value As String)
      If value Is Nothing OrElse value.Trim = "" Then
        _hasCompanyId = False
      Else
        _hasCompanyId = True
        _companyId = value
      End If
    End Set
  End Property

  Friend _userName As String
  Friend Property UserName() As String
    Get
      If Not _hasUserName Then
        Return Nothing
      End If
      Return _userName
    End Get
    Set(ByVal value As String)
      If value Is Nothing OrElse value.Trim = "" Then
        _hasUserName = False
      Else
        _hasUserName = True
        _userName = value
      End If
    End Set
  End Property

  Friend ReadOnly Property ConfiguredCount() As Integer
    Get
      Dim retval As Integer = 0
      If _hasProductKey Then
        retval += 1
      End If
      If _hasCompanyId Then
        retval += 1
      End If
      If _hasUserName Then
        retval += 1
      End If
      Return retval
    End Get
  End Property

End Class
