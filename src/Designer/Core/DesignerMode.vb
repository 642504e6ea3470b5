Imports System.IO
Imports System.Runtime.InteropServices

Namespace Designer

    ''' <summary>
    ''' How the open application is served while it is designed: by IIS (the default web site,
    ''' with ASP.NET registered through aspnet_regiis) or by the development web server the
    ''' designer starts on its own port.
    ''' </summary>
    Partial Friend Class DesignerMode

        Private Sub New()
        End Sub

        ''' <summary>The aspnet_regiis actions.</summary>
        Friend Enum AspNetRegIISOption
            InstallAndUpdateScriptmaps
            InstallRegisterOnly
            InstallScriptmaps
            InstallClientScripts
            Uninstall
        End Enum

        ''' <summary>The port of the development web server.</summary>
        Friend Const DevelopmentServerPort As String = "8080"
        Friend Const IisSiteRoot As String = "IIS://localhost/W3SVC/1/Root"

        Private Shared _webServer As Process
        ' The application folder the server serves.
        Private Shared _webServerFolder As String
        Private Shared _webServerStarting As Boolean
        Private Shared _endsWithDesigner As Boolean


#Region "Server"

        ''' <summary>True when the application runs on IIS's default web site.</summary>
        Friend Shared Function IsDefaultSite() As Boolean
            Return DesignerSettings.Current.RunUsingIIS
        End Function

        ''' <summary>ASP.NET under IIS is used (and must be registered) only when running on IIS.</summary>
        Friend Shared Function UseAspnet() As Boolean
            Return DesignerSettings.Current.RunUsingIIS
        End Function

        Friend Shared Function GetServerName() As String
            Return Environment.MachineName
        End Function

        ''' <summary>80 on IIS, else the port of the development web server.</summary>
        Friend Shared Function GetServerPortNumber(ByVal forDevelopmentServer As Boolean) As String
            If IsDefaultSite() AndAlso Not forDevelopmentServer Then Return "80"
            Return DevelopmentServerPort
        End Function

        ''' <summary>
        ''' True while the development web server started by the designer runs on the open
        ''' application's folder (not on that of an application open before).
        ''' </summary>
        Friend Shared Function IsWebServerRunning() As Boolean
            Return _webServer IsNot Nothing AndAlso Not _webServer.HasExited AndAlso _webServerFolder = SharedUtils.GetApplicationDirectory()
        End Function

        Friend Shared Function IsWebServerStarting() As Boolean
            Return _webServerStarting
        End Function

        ''' <summary>
        ''' WebDev.WebServer.exe of the .NET Framework, or else the one installed beside the
        ''' designer (Mono has none of its own); Nothing when neither is there.
        ''' </summary>
        Friend Shared Function DevelopmentServerPath() As String
            For Each folder As String In New String() {ASPNETDirectory(), SharedUtils.GetCodePath()}
                If File.Exists(Path.Combine(folder, "WebDev.WebServer.exe")) Then Return Path.Combine(folder, "WebDev.WebServer.exe")
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Starts the development web server on the open application's folder (WebDev.WebServer,
        ''' or xsp4 under Mono). With waitForStart it returns only once the server listens, and
        ''' says so when the server has ended at once.
        ''' </summary>
        Friend Shared Sub StartWebServer(ByVal waitForStart As Boolean)
            If IsWebServerRunning() Then Return
            Dim appDirectory As String = SharedUtils.GetApplicationDirectory()
            If appDirectory = "" Then Return
            ' A server still serving an application open before ends first: the port is the same.
            EndWebServer(Nothing, EventArgs.Empty)
            _webServerStarting = True
            Try
                Dim info As ProcessStartInfo
                Dim webDev As String = DevelopmentServerPath()
                If webDev IsNot Nothing Then
                    info = New ProcessStartInfo(webDev, String.Format("/port:{0} /path:""{1}"" /vpath:/", DevelopmentServerPort, appDirectory))
                    ' Under Mono the ASP.NET domain the server creates finds the server's assembly here.
                    info.EnvironmentVariables("MONO_PATH") = Path.GetDirectoryName(webDev)
                Else

                    info = New ProcessStartInfo("xsp4", String.Format("--port {0} --root ""{1}"" --nonstop", DevelopmentServerPort, appDirectory))
                End If
                info.UseShellExecute = False
                info.CreateNoWindow = True
                _webServer = Process.Start(info)
                _webServerFolder = appDirectory
                If Not _endsWithDesigner Then
                    AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf EndWebServer
                    _endsWithDesigner = True
                End If
                If waitForStart Then
                    ' A server that cannot start (its port taken, say) ends within the first second.
                    If Not _webServer.WaitForExit(1000) Then WaitForPort(Integer.Parse(DevelopmentServerPort), 20)

                    If _webServer.HasExited Then
                        MessageHub.PostMessage(MessageHub.MessageLevel.Warning, "The development web server (" & info.FileName & ") ended as soon as it was started, with exit code " & _webServer.ExitCode & ".", MessageHub.MessagePriority.High, False)
                    End If
                End If
            Catch ex As System.ComponentModel.Win32Exception
                _webServer = Nothing
                MessageHub.PostMessage(MessageHub.MessageLevel.Warning, "The development web server could not be started: " & ex.Message, MessageHub.MessagePriority.High, False)
            Finally
                _webServerStarting = False
            End Try
        End Sub

        ''' <summary>
        ''' The development web server the designer started ends with the designer, and before one
        ''' for another application starts.
        ''' </summary>
        Private Shared Sub EndWebServer(ByVal sender As Object, ByVal e As EventArgs)
            Try
                If _webServer IsNot Nothing AndAlso Not _webServer.HasExited Then
                    _webServer.Kill()
                    _webServer.WaitForExit()
                End If
            Catch ex As InvalidOperationException
                ' already ended
            End Try
        End Sub

        Private Shared Sub WaitForPort(ByVal port As Integer, ByVal seconds As Integer)
            Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
            While DateTime.Now < deadline AndAlso IsWebServerRunning()
                Try
                    Using client As New System.Net.Sockets.TcpClient("127.0.0.1", port)
                        Return
                    End Using
                Catch ex As System.Net.Sockets.SocketException
                    System.Threading.Thread.Sleep(250)
                End Try
            End While
        End Sub

#End Region

#Region "ASP.NET and IIS"

        ''' <summary>The folder of the .NET Framework in use, where aspnet_regiis is.</summary>
        Friend Shared Function ASPNETDirectory() As String
            Return RuntimeEnvironment.GetRuntimeDirectory().TrimEnd(Path.DirectorySeparatorChar)
        End Function

        ''' <summary>True when aspnet_regiis is present in the framework folder.</summary>
        Friend Shared Function IsAspNetRegIisPresent() As Boolean
            Return File.Exists(Path.Combine(ASPNETDirectory(), "aspnet_regiis.exe"))
        End Function

        ''' <summary>
        ''' True when ASP.NET of the framework in use is registered with IIS. keyExists tells
        ''' whether the ASP.NET registry key exists at all.
        ''' </summary>
        Friend Shared Function IsAspNetRegistered(ByRef keyExists As Boolean) As Boolean
            keyExists = False
            Try
                Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\ASP.NET")
                    If key Is Nothing Then Return False
                    keyExists = True
                    Dim root As Object = key.GetValue("RootVer")
                    Return root IsNot Nothing AndAlso key.GetSubKeyNames().Length > 0
                End Using
            Catch ex As System.Security.SecurityException
                Return False
            End Try
        End Function

        ''' <summary>IIS 7 and later take the register-only form of aspnet_regiis.</summary>
        Friend Shared Function IsRegisterOnlyRequired() As Boolean
            Try
                Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\InetStp")
                    Return key IsNot Nothing AndAlso CInt(key.GetValue("MajorVersion", 0)) >= 7
                End Using
            Catch ex As System.Security.SecurityException
                Return False
            End Try
        End Function

        ''' <summary>
        ''' True when the ASP.NET client script files of this framework version are installed in
        ''' the default web site (aspnet_client\system_web\version).
        ''' </summary>
        Friend Shared Function IsVersionCorrect(ByVal version As DesignerSettings.WhichFrameworkVersion) As Boolean
            Dim runtimeVersion As String = Path.GetFileName(ASPNETDirectory()).TrimStart("v"c).Replace("."c, "_"c)
            Dim clientFolder As String = Path.Combine(Path.GetPathRoot(Environment.SystemDirectory), Path.Combine("inetpub\wwwroot\aspnet_client\system_web", runtimeVersion))
            Return Directory.Exists(clientFolder)
        End Function

        ''' <summary>
        ''' Runs aspnet_regiis: -i, -ir, -c, -u, or -sn / -s (with noRecurseDropped) on the
        ''' metabase path. With wait it waits for the end and returns the exit code in returnCode
        ''' (-1 when the tool cannot be run).
        ''' </summary>
        Friend Shared Sub RegisterASPNET(ByVal regOption As AspNetRegIISOption, ByVal metabasePath As String, ByVal wait As Boolean, ByRef returnCode As Integer, ByVal noRecurseDropped As Boolean)
            Dim arguments As String
            Select Case regOption
                Case AspNetRegIISOption.InstallRegisterOnly
                    arguments = "-ir"
                Case AspNetRegIISOption.InstallClientScripts
                    arguments = "-c"
                Case AspNetRegIISOption.Uninstall
                    arguments = "-u"
                Case AspNetRegIISOption.InstallScriptmaps
                    arguments = If(noRecurseDropped, "-s ", "-sn ") & metabasePath
                Case Else
                    arguments = "-i"
            End Select
            returnCode = -1
            Try
                Dim info As New ProcessStartInfo(Path.Combine(ASPNETDirectory(), "aspnet_regiis.exe"), arguments)
                info.UseShellExecute = False
                info.CreateNoWindow = True
                Using regiis As Process = Process.Start(info)
                    If wait Then
                        regiis.WaitForExit()
                        returnCode = regiis.ExitCode
                    Else
                        returnCode = 0
                    End If
                End Using
            Catch ex As System.ComponentModel.Win32Exception
                returnCode = -1
                MessageHub.PostMessage(MessageHub.MessageLevel.Warning, "aspnet_regiis.exe could not be run from " & ASPNETDirectory() & ": " & ex.Message, MessageHub.MessagePriority.High, False)
            End Try

        End Sub

        ''' <summary>
        ''' True when the virtual directory on the default web site exists, points at appDirectory
        ''' and maps .aspx to ASP.NET of the framework in use.
        ''' </summary>
        Friend Shared Function CheckScriptmapConsistency(ByVal virtualDirectory As String, ByVal appDirectory As String) As Boolean
            Try
                Using entry As New System.DirectoryServices.DirectoryEntry(IisSiteRoot & "/" & virtualDirectory)
                    Dim maps As Object = entry.Properties("ScriptMaps").Value
                    If maps Is Nothing Then Return False
                    For Each map As Object In CType(maps, IEnumerable)
                        Dim text As String = CStr(map)
                        If text.StartsWith(".aspx,", StringComparison.OrdinalIgnoreCase) Then
                            Return text.IndexOf(ASPNETDirectory(), StringComparison.OrdinalIgnoreCase) >= 0
                        End If
                    Next
                End Using
            Catch ex As Exception
                Return False
            End Try
            Return False
        End Function

        Friend Shared Function VirtualDirectoryExists(ByVal virtualDirectory As String, ByVal appDirectory As String) As Boolean
            Try
                Return System.DirectoryServices.DirectoryEntry.Exists(IisSiteRoot & "/" & virtualDirectory)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Makes virtualDirectory on the default web site an application rooted at appDirectory.
        ''' The remaining arguments (default document, user, password) are used when given.
        ''' </summary>
        Friend Shared Sub CreateVirtualDirectory(ByVal virtualDirectory As String, ByVal appDirectory As String, ByVal defaultDocument As String, ByVal userName As String, ByVal password As String)
            Using root As New System.DirectoryServices.DirectoryEntry(IisSiteRoot)
                Using folder As System.DirectoryServices.DirectoryEntry = root.Children.Add(virtualDirectory, "IIsWebVirtualDir")
                    folder.Properties("Path").Value = appDirectory
                    folder.Properties("AccessRead").Value = True
                    folder.Properties("AccessScript").Value = True
                    If defaultDocument <> "" Then folder.Properties("DefaultDoc").Value = defaultDocument
                    If userName <> "" Then
                        folder.Properties("UNCUserName").Value = userName
                        folder.Properties("UNCPassword").Value = password
                    End If
                    folder.CommitChanges()
                    folder.Invoke("AppCreate", True)
                    folder.Properties("AppFriendlyName").Value = virtualDirectory
                    folder.CommitChanges()
                End Using
            End Using
        End Sub

#End Region

    End Class

    ''' <summary>Paths of the IIS metabase.</summary>
    Friend NotInheritable Class VirtualDirectoryManager

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The metabase path of a virtual directory of a web site: /LM/W3SVC/site/ROOT/directory.
        ''' </summary>
        Friend Shared Function GetIISPath(ByVal aspnetDirectory As String, ByVal siteId As String, ByVal virtualDirectory As String) As String
            Return "/LM/W3SVC/" & siteId & "/ROOT/" & virtualDirectory
        End Function

    End Class

End Namespace
