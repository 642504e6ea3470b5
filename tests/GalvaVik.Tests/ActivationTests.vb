Imports System.Configuration
Imports System.Net
Imports System.Net.Sockets
Imports System.Web.Services.Protocols

Public Class ActivationTests

    ' The trial request of the activation dialog (ActivationClient.ActivateTrial → TrialRequest6) goes
    ' to the exe config's appSettings "ActivationServerUrl" (WebServiceUtils.SetServerUrl). The shipped
    ' config points it at the stand-in server on this machine; moved to a free port, the request is refused.
    <Fact>
    Public Sub ShippedActivationUrlIsThisMachineAndTheTrialRequestIsRefusedThere()
        Dim map As New ExeConfigurationFileMap()
        map.ExeConfigFilename = GetType(GalvaVik.Designer.WebServiceUtils).Assembly.Location & ".config"
        Dim shipped As String = ConfigurationManager.OpenMappedExeConfiguration(map, ConfigurationUserLevel.None) _
            .AppSettings.Settings("ActivationServerUrl").Value
        Assert.StartsWith("http://127.0.0.1:8765/", shipped)

        Dim port As Integer = FreePort()
        Dim server As New Global.ActivationServer.RefusingActivationServer("http://127.0.0.1:" & port & "/")
        server.Start()
        Try
            Dim proxy As New GalvaVik.Designer.Licensing.ActivationServer()
            proxy.Url = shipped.Replace(":8765/", ":" & port & "/")
            Dim ex As SoapException = Assert.Throws(Of SoapException)(Function() proxy.TrialRequest6("1.0", "Ada", "Lovelace", _
                "Analytical Ltd", "44", "20", "5550100", "ada@example.org", "UNKNOWN", "127.0.0.1", "", "", "host", Nothing, "GalvaVik", ""))
            Assert.Contains("refused", ex.Message)
            Assert.Contains("TrialRequest6", ex.Message)
            Assert.Equal(1, server.RequestCount)
        Finally
            server.Stop()
        End Try
    End Sub

    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

End Class
