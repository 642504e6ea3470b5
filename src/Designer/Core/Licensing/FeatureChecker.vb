Imports System.Xml

Namespace Tools

    ''' <summary>
    ''' Licence checks used by activation, the page generator and the configurator. This build
    ''' holds no licence: every licence is reported invalid and every check fails.
    ''' </summary>
    Friend NotInheritable Class FeatureChecker

        Private Sub New()
        End Sub

        Friend Const RegistryKeyPath As String = "Software\GalvaVik\Designer"

        Friend Shared Function IsLicenseInvalid(ByVal license As Object) As Boolean
            Return True
        End Function

        ''' <summary>There is no licence, so none has expired.</summary>
        Friend Shared Function IsLicenseExpired(ByVal license As Object) As Boolean
            Return False
        End Function

        ''' <summary>The record of the last activation; Nothing, as none ever succeeded.</summary>
        Friend Shared Function GetActivationDetails(ByVal license As Object) As ActivationDetails
            Return Nothing
        End Function

        Friend Shared Function GetLicenseKey(ByVal license As Object) As String
            Return ""
        End Function

        Friend Shared Function GetCurrentLicenseKey(ByVal license As Object) As String
            Return ""
        End Function

        ''' <summary>The machine identifier shown with a licence conflict.</summary>
        Friend Shared Function W(ByVal license As Object) As String
            Return Designer.Licensing.LicenseManager.GetXheoMachineKey()
        End Function

        Friend Shared Function Encrypt(ByVal text As String) As String
            Return Designer.Licensing.LicenseManager.DoCrypto(text)
        End Function

        ''' <summary>An XML date-time (as the activation server writes it) as local time.</summary>
        Friend Shared Function XmlToDateTime(ByVal text As String) As DateTime
            Return XmlConvert.ToDateTime(text, XmlDateTimeSerializationMode.Local)
        End Function

        ''' <summary>Throws when the feature is not available in the licensed edition.</summary>
        Friend Shared Sub CheckFeature(ByVal feature As Designer.EditionManager.Features)
            If Not Designer.EditionManager.IsFeatureAvailable(feature) Then
                Throw New InvalidOperationException(Designer.EditionManager.GetFeatureUnavailableMessage(feature))
            End If
        End Sub

        ''' <summary>Sends the user back into activation: the licence is dropped.</summary>
        Friend Shared Sub SetXheoDetails()
            Designer.Licensing.LicenseManager.RefreshLicense()
        End Sub

        ''' <summary>The designer folder with its Designer.config must be present.</summary>
        Friend Shared Sub VerifyInstallation()
            Dim configFile As String = Designer.SharedUtils.GetDesignerPath("", "Designer.config")
            If Not System.IO.File.Exists(configFile) Then
                Throw New Exception("GalvaVik Designer is not installed correctly: " & configFile & " is missing.")
            End If
        End Sub

        ''' <summary>This build stores no licence in the registry, so there is none to remove.</summary>
        Friend Shared Sub RemoveLicenseStoredInRegistry(ByVal verbose As Boolean)
        End Sub

        ''' <summary>Records whether activation must be done offline.</summary>
        Friend Shared Sub SetRegistryActivateForceOffline(ByVal forceOffline As Boolean)
            Try
                Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(RegistryKeyPath)
                    key.SetValue("ActivateForceOffline", forceOffline.ToString())
                End Using
            Catch ex As Exception
                ' Not being able to record it changes nothing: activation stays refused.
            End Try
        End Sub

        ' The licence checks behind the configurator's flags; each fails without a licence.
        Friend Shared Function j() As Boolean
            Return Not IsLicenseInvalid(Nothing)
        End Function

        Friend Shared Function k() As Boolean
            Return Not IsLicenseInvalid(Nothing)
        End Function

        Friend Shared Function l() As Boolean
            Return Not IsLicenseInvalid(Nothing)
        End Function

        Friend Shared Function m() As Boolean
            Return Not IsLicenseInvalid(Nothing)
        End Function

        Friend Shared Function n() As Boolean
            Return Not IsLicenseInvalid(Nothing)
        End Function

        Friend Shared Sub o()
            Designer.Licensing.LicenseManager.RefreshLicense()
        End Sub

        Friend Shared Function p() As Boolean
            Return Not IsLicenseInvalid(Nothing)
        End Function

        ''' <summary>The line written after a generated copyright literal.</summary>
        Friend Shared Function s() As String
            Return Designer.Licensing.LicenseManager.GetEpilogue()
        End Function

    End Class

End Namespace
