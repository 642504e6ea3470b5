' Prepares web service clients for the network. ConfigureSoapProxy copies the system default proxy
' and default credentials onto a SOAP client. ApplyActivationUrl points an activation server
' client at the configured URL.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Resources
Imports System.Net


Namespace Designer

  Friend Class WebServiceConfigurator

    Friend Shared Sub ConfigureSoapProxy(ByVal webservice As SoapHttpClientProtocol)

      ' Dertermine whether a proxy is needed; if so set it and possibly its credentials
      Dim proxy As WebProxy = WebProxy.GetDefaultProxy

      Dim credentials As NetworkCredential = CType(CredentialCache.DefaultCredentials, NetworkCredential)

      If Not IsNothing(proxy) Then
        ' A proxy is attached only when it has an address; the credentials are then set on that
        ' same proxy object.
        If Not IsNothing(proxy.Address) Then
          webservice.Proxy = proxy

          If Not IsNothing(credentials) Then
            proxy.Credentials = credentials
          End If
        End If
      End If

      ' Credentials go on the client whether or not a proxy was set.
      If Not IsNothing(credentials) Then
        webservice.Credentials = credentials
      End If

    End Sub

    Friend Shared Sub ApplyActivationUrl(ByVal activationServer As GalvaVik.Tools.ActivationServer)
      Dim activationUrl As String = DesignerSettings.Current.ActivateURL
      ' A Nothing or empty setting leaves the client's existing Url unchanged.
      If Not IsNothing(activationUrl) AndAlso activationUrl.Length > 0 Then
        activationServer.Url = activationUrl
      End If
    End Sub

  End Class
End Namespace
