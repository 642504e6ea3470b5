Namespace Tools
Partial Class Activation

  ''' <summary>
  ''' The serial number stored with the licence; "" when no licence is held.
  ''' </summary>
  Friend Shared Function GetSerialNumber() As String
    Return GalvaVik.Designer.Licensing.LicenseManager.GetSerialNumber(GalvaVik.Designer.Licensing.LicenseManager.License)
  End Function

End Class
End Namespace
