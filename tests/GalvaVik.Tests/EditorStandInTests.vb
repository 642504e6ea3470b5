Imports System.ComponentModel
Imports System.Net
Imports System.Net.Sockets
Imports System.Web.Services.Protocols
Imports ActivationServer
Imports GalvaVik.Tools

Public Class EditorStandInTests

    <Fact>
    Public Sub BrowserHostFollowsTheBrowsersSizeAndPlace()
        Using browser As New AxSHDocVw.AxWebBrowser()
            browser.Size = New System.Drawing.Size(300, 200)
            browser.Location = New System.Drawing.Point(10, 20)
            ' The host takes the browser's size when it is built, and it still matches after the
            ' browser is resized and moved later.
            Using host As New BrowserHostControl(browser)
                Assert.Equal(New System.Drawing.Size(300, 200), host.Size)
                browser.Size = New System.Drawing.Size(320, 240)
                browser.Location = New System.Drawing.Point(30, 40)
                Assert.Equal(New System.Drawing.Size(320, 240), host.Size)
                Assert.Equal(New System.Drawing.Point(30, 40), host.Location)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LicensedComponentGetsNoLicence()
        ' Constructing the component alone is expected to raise LicenseException.
        Assert.Throws(Of LicenseException)(Function() New LicensedComponent())
    End Sub

    <Fact>
    Public Sub ActivationRequestIsRefusedByTheStandInServer()
        Dim port As Integer = FreePort()
        ' The proxy is pointed at a path on this local server. The call is expected to fail with a
        ' SoapException mentioning "refused", after exactly one request. Finally stops the server
        ' even when an assertion fails.
        Dim server As New RefusingActivationServer("http://127.0.0.1:" & port & "/")
        server.Start()
        Try
            Dim proxy As New GalvaVik.Tools.ActivationServer()
            proxy.Url = "http://127.0.0.1:" & port & "/AcS/Activate/ActivationServer.asmx"
            Dim ex As SoapException = Assert.Throws(Of SoapException)(Function() proxy.A(New LicenseRequest()))
            Assert.Contains("refused", ex.Message)
            Assert.Equal(1, server.RequestCount)
        Finally
            server.Stop()
        End Try
    End Sub

    Private Shared Function FreePort() As Integer
        ' Binding to port 0 makes the system choose a free port. The listener is stopped at once
        ' so the port is released for the server.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

End Class
