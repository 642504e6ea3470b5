Imports System.ComponentModel
Imports Xheo.Licensing

Namespace Tools
''' <summary>
''' LicenseManager.Validate uses this provider to find the unlock key and build the license.
''' </summary>
<LicenseProvider(GetType(ExtendedLicenseProvider))> _
Class LicensedComponent
  Inherits Component

  ' The license (after validation).
  Friend _license As License = Nothing

  ' Create the component.
  Friend Sub New()
    MyBase.New()

    ' Attempt to obtain a license.
    Try
      ' Turn off the default error reporting form.
      FailureReportForm.DontShowAgain = True

      ' Validate - will execute the licensing provider, which will retrieve
      ' the proper license/unlock key and assign the license object.
      _license = LicenseManager.Validate(GetType(LicensedComponent), Me)
    Catch ex As Exception
      Throw ex
    End Try
  End Sub

  ' Pass-through property to access extended functionality
  Friend ReadOnly Property ActiveLicense() As ExtendedLicense
    Get
      ' Returns Nothing before validation or after Dispose; throws if the provider returned
      ' another License type.
      Return CType(_license, ExtendedLicense)
    End Get
  End Property

  ' Pass-through method to clean up the license object
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      ' Clearing the field makes a second Dispose call do nothing.
      If Not (_license Is Nothing) Then
        _license.Dispose()
        _license = Nothing
      End If

    End If
  End Sub

End Class
End Namespace
