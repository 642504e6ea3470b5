Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Net
Imports System.Configuration

Namespace Designer
Public Class WebServiceUtils

    ''' <summary>
    ''' Set the proxy information for the client proxy.  Determines the Web proxy
    ''' settings from the IE settings on the local machine.
    ''' </summary>
    ''' <param name="wsClient"></param>
    Public Shared Sub ConfigureWebProxy(ByVal wsClient As SoapHttpClientProtocol)

        ' The proxy is assigned only when the system settings give it an address; otherwise the
        ' client keeps its own proxy setting.
        Dim proxy As System.Net.WebProxy = System.Net.WebProxy.GetDefaultProxy()
        Dim wsCredentials As NetworkCredential = CredentialCache.DefaultCredentials
        If Not IsNothing(proxy) AndAlso Not IsNothing(proxy.Address) Then
            wsClient.Proxy = proxy
            If Not IsNothing(wsCredentials) Then
                proxy.Credentials = wsCredentials
            End If
        End If
        ' The current user's default credentials are set on the client even when no proxy is used.
        If Not IsNothing(wsCredentials) Then
            wsClient.Credentials = wsCredentials
        End If
    End Sub

    ''' <summary>
    ''' If set, force the Activation Server Web service location to the specified
    ''' hostname.
    ''' </summary>
    Public Shared Sub SetServerUrl(ByVal server As Licensing.ActivationServer)
        ' AppSettings provide a way to overwrite the value of the activation URL
        ' if we ever need to change the hostname.

        Dim key As String = ConfigurationSettings.AppSettings("ActivationServerUrl")
        ' A missing or empty setting leaves the URL the server object already has.
        If Not IsNothing(key) AndAlso key.Length > 0 Then
            server.Url = key
        End If
    End Sub

End Class

End Namespace
