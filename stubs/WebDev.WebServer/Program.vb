' Stands in for WebDev.WebServer.exe, the ASP.NET Development Server of the .NET Framework, which
' Mono does not ship (and Debian's xsp4 4.2 does not start on Mono 6.8). It takes the same
' arguments, /port:<port> /path:"<folder>" [/vpath:/], and serves the folder's pages through
' ASP.NET (System.Web.Hosting) on this machine's loopback address until it is ended.
' Under Mono the ASP.NET domain it creates finds this assembly through MONO_PATH, which its
' starter sets to this folder.
Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Web
Imports System.Web.Hosting
Imports System.Xml

Public Module Program

    Public Function Main(ByVal args As String()) As Integer
        Dim port As Integer = 8080
        Dim physicalPath As String = Nothing
        Dim virtualPath As String = "/"
        For Each arg As String In args
            If arg.StartsWith("/port:", StringComparison.OrdinalIgnoreCase) Then port = Integer.Parse(arg.Substring(6))
            If arg.StartsWith("/path:", StringComparison.OrdinalIgnoreCase) Then physicalPath = arg.Substring(6).Trim(""""c)
            If arg.StartsWith("/vpath:", StringComparison.OrdinalIgnoreCase) Then virtualPath = arg.Substring(7).Trim(""""c)
        Next
        If physicalPath Is Nothing OrElse Not Directory.Exists(physicalPath) Then
            Console.Error.WriteLine("Usage: WebDev.WebServer /port:<port> /path:""<folder>"" [/vpath:/]")
            Return 1
        End If
        physicalPath = Path.GetFullPath(physicalPath).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            ' The links are made by the system, which reads no Windows separators.
            _followed = physicalPath.Replace("\"c, Path.DirectorySeparatorChar)
            Dim served As String = WithVisualBasicCompiler(_followed)
            ' Mono's inotify watcher sees no change behind the links; its managed one does, so a
            ' page edited while the server runs is compiled again.
            Environment.SetEnvironmentVariable("MONO_MANAGED_WATCHER", "1")
            physicalPath = served
        End If

        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://localhost:" & port & "/")
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        _host = CType(ApplicationHost.CreateApplicationHost(GetType(RequestHost), virtualPath, physicalPath), RequestHost)
        Console.WriteLine("Serving " & physicalPath & " at http://localhost:" & port & virtualPath)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            ThreadPool.QueueUserWorkItem(Sub(state) Serve(context, virtualPath, physicalPath))
        Loop
    End Function

    ''' <summary>
    ''' Mono's ASP.NET compiles Visual Basic (pages, their code files, App_Code) with vbnc, which
    ''' Mono on this machine does not have. Any folder may hold Visual Basic pages (the designer's
    ''' Live Preview page is one, in an application of either language): it is served through a new folder
    ''' (under the temp folder) of links to its folders and copies of its files, which Follow keeps as the
    ''' folder is.
    ''' </summary>
    Private Function WithVisualBasicCompiler(ByVal folder As String) As String
        Dim served As String = Path.Combine(Path.GetTempPath(), "WebDev.WebServer." & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(served, "bin"))
        Follow(folder, served)
        Return served & Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' Makes the served folder what the folder is now, as the real server serves the live folder.
    ''' Each folder of the folder is linked, each file copied (again when it has changed: Mono's
    ''' ASP.NET would serve a linked file cut to the length of the link); the served Web.config, the
    ''' folder's own or else a plain one, registers RoslynVBCodeProvider for Visual Basic in
    ''' system.web/compilation, where ASP.NET looks first for a page's compiler. App_Code ASP.NET compiles with the machine's
    ''' provider all the same: where the application's build has compiled App_Code (the /out:
    ''' assembly of its CompileApplication.rsp), the served folder has that assembly in bin (with
    ''' the files of the folder's Bin) and no App_Code. True when the served Web.config or bin has
    ''' changed, which ASP.NET reads only as the application starts.
    ''' </summary>
    Private Function Follow(ByVal folder As String, ByVal served As String) As Boolean
        Dim changed As Boolean = False
        Dim compiled As String = Nothing
        Dim rsp As String = Path.Combine(folder, "CompileApplication.rsp")
        If File.Exists(rsp) Then
            For Each line As String In File.ReadAllLines(rsp)
                If line.Trim().StartsWith("/out:", StringComparison.OrdinalIgnoreCase) Then compiled = Path.Combine(folder, line.Trim().Substring(5).Trim(""""c).Replace("\"c, "/"c))
            Next
            If compiled IsNot Nothing AndAlso Not File.Exists(compiled) Then compiled = Nothing
        End If
        Dim webConfig As String = Path.Combine(served, "Web.config")
        Dim config As New XmlDocument()
        config.LoadXml("<configuration />")
        For Each entry As String In Directory.GetFileSystemEntries(folder)
            Dim name As String = Path.GetFileName(entry)
            If name.Equals("bin", StringComparison.OrdinalIgnoreCase) Then
                For Each file As String In Directory.GetFiles(entry)
                    If CopyNewer(file, Path.Combine(served, "bin", Path.GetFileName(file))) Then changed = True
                Next
            ElseIf name.Equals("web.config", StringComparison.OrdinalIgnoreCase) Then
                config.Load(entry)
                webConfig = Path.Combine(served, name)
            ElseIf compiled Is Nothing OrElse Not name.Equals("App_Code", StringComparison.OrdinalIgnoreCase) Then
                ' A folder linked before keeps its link.
                If Directory.Exists(entry) Then symlink(entry, Path.Combine(served, name)) Else CopyNewer(entry, Path.Combine(served, name))
            ElseIf unlink(Path.Combine(served, name)) = 0 Then
                ' App_Code was linked before the application was built.
                changed = True
            End If
        Next
        If compiled IsNot Nothing AndAlso CopyNewer(compiled, Path.Combine(served, "bin", Path.GetFileName(compiled))) Then changed = True
        ' A file gone from the folder goes from the served folder too.
        For Each copy As String In Directory.GetFiles(served)
            If Not Path.GetFileName(copy).Equals("web.config", StringComparison.OrdinalIgnoreCase) AndAlso Not File.Exists(Path.Combine(folder, Path.GetFileName(copy))) Then File.Delete(copy)
        Next

        ' <system.web><compilation><compilers><compiler language="vb;..." type="RoslynVBCodeProvider, WebDev.WebServer" />
        Dim compilers As XmlElement = ChildElement(ChildElement(ChildElement(config.DocumentElement, "system.web"), "compilation"), "compilers")
        Dim registered As Boolean = False
        For Each compiler As XmlElement In compilers.SelectNodes("*[local-name()='compiler']")
            If Array.IndexOf(compiler.GetAttribute("language").ToLowerInvariant().Split(";"c), "vb") >= 0 Then
                compiler.SetAttribute("type", GetType(RoslynVBCodeProvider).AssemblyQualifiedName)
                registered = True
            End If
        Next
        If Not registered Then
            Dim compiler As XmlElement = CType(compilers.AppendChild(config.CreateElement("compiler", compilers.NamespaceURI)), XmlElement)
            compiler.SetAttribute("language", "vb;vbs;visualbasic;vbscript")
            compiler.SetAttribute("extension", ".vb")
            compiler.SetAttribute("type", GetType(RoslynVBCodeProvider).AssemblyQualifiedName)
        End If
        If Not File.Exists(webConfig) OrElse File.ReadAllText(webConfig) <> config.OuterXml Then
            File.WriteAllText(webConfig, config.OuterXml)
            changed = True
        End If
        Return changed
    End Function

    ''' <summary>Copies source over copy when it is newer than copy (or copy is not there); true when copied.</summary>
    Private Function CopyNewer(ByVal source As String, ByVal copy As String) As Boolean
        If File.GetLastWriteTimeUtc(source) <= File.GetLastWriteTimeUtc(copy) Then Return False
        File.Copy(source, copy, True)
        Return True
    End Function

    ''' <summary>The first child element of parent with the name, added when it has none.</summary>
    Private Function ChildElement(ByVal parent As XmlElement, ByVal name As String) As XmlElement
        For Each child As XmlNode In parent.ChildNodes
            If child.NodeType = XmlNodeType.Element AndAlso child.LocalName = name Then Return CType(child, XmlElement)
        Next
        Return CType(parent.AppendChild(parent.OwnerDocument.CreateElement(name, parent.NamespaceURI)), XmlElement)
    End Function

    <System.Runtime.InteropServices.DllImport("libc")>
    Private Function symlink(ByVal target As String, ByVal linkPath As String) As Integer
    End Function

    <System.Runtime.InteropServices.DllImport("libc")>
    Private Function unlink(ByVal linkPath As String) As Integer
    End Function

    ''' <summary>The ASP.NET domain's host of the requests.</summary>
    Private _host As RequestHost
    Private ReadOnly _hostLock As New Object()
    ''' <summary>Under Mono, the folder the served folder of links follows.</summary>
    Private _followed As String

    Private Sub Serve(ByVal context As HttpListenerContext, ByVal virtualPath As String, ByVal physicalPath As String)
        Dim request As New RequestData()
        request.Verb = context.Request.HttpMethod
        request.Path = context.Request.Url.AbsolutePath
        request.Query = context.Request.Url.Query.TrimStart("?"c)
        request.RawUrl = context.Request.RawUrl
        request.RemoteAddress = context.Request.RemoteEndPoint.Address.ToString()
        request.RemotePort = context.Request.RemoteEndPoint.Port
        request.LocalPort = context.Request.LocalEndPoint.Port
        request.AppPath = virtualPath
        request.AppPathTranslated = physicalPath
        For Each name As String In context.Request.Headers.AllKeys
            request.Headers.Add(name, context.Request.Headers(name))
        Next
        Using body As New MemoryStream()
            context.Request.InputStream.CopyTo(body)
            request.Body = body.ToArray()
        End Using
        Dim response As New ResponseChannel(context.Response)
        Try
            SyncLock _hostLock
                If _followed IsNot Nothing AndAlso Follow(_followed, physicalPath) Then
                    ' The application's Web.config or bin has changed: a new domain reads them.
                    Try
                        AppDomain.Unload(_host.Domain)
                    Catch ex As Exception When TypeOf ex Is AppDomainUnloadedException OrElse TypeOf ex Is CannotUnloadAppDomainException
                        ' ASP.NET has ended it itself, having seen the change.
                    End Try
                    _host = CType(ApplicationHost.CreateApplicationHost(GetType(RequestHost), virtualPath, physicalPath), RequestHost)
                End If
            End SyncLock
            Dim host As RequestHost = _host
            Try
                host.ProcessRequest(request, response)
            Catch ex As AppDomainUnloadedException
                ' ASP.NET has ended the application's domain (as it does after compiling pages
                ' again a number of times): a new one serves the request.
                SyncLock _hostLock
                    If _host Is host Then _host = CType(ApplicationHost.CreateApplicationHost(GetType(RequestHost), virtualPath, physicalPath), RequestHost)
                    host = _host
                End SyncLock
                host.ProcessRequest(request, response)
            End Try
            response.WaitForEnd()
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
            response.Abort()
        End Try
    End Sub

End Module

''' <summary>One request, handed from the listener to the ASP.NET domain.</summary>
<Serializable()>
Public Class RequestData
    Public Verb As String
    Public Path As String
    Public Query As String
    Public RawUrl As String
    Public RemoteAddress As String
    Public RemotePort As Integer
    Public LocalPort As Integer
    Public AppPath As String
    Public AppPathTranslated As String
    Public Headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Body As Byte()
End Class

''' <summary>The listener's response, written from the ASP.NET domain.</summary>
Public Class ResponseChannel
    Inherits MarshalByRefObject

    Private ReadOnly _response As HttpListenerResponse
    Private ReadOnly _ended As New ManualResetEvent(False)

    Public Sub New(ByVal response As HttpListenerResponse)
        _response = response
    End Sub

    Public Sub SendStatus(ByVal code As Integer, ByVal description As String)
        _response.StatusCode = code
        _response.StatusDescription = description
    End Sub

    Public Sub SendHeader(ByVal name As String, ByVal value As String)
        If String.Equals(name, "Content-Length", StringComparison.OrdinalIgnoreCase) Then
            _response.ContentLength64 = Long.Parse(value)
        ElseIf String.Equals(name, "Content-Type", StringComparison.OrdinalIgnoreCase) Then
            _response.ContentType = value
        ElseIf Not String.Equals(name, "Transfer-Encoding", StringComparison.OrdinalIgnoreCase) AndAlso Not String.Equals(name, "Connection", StringComparison.OrdinalIgnoreCase) Then
            _response.AddHeader(name, value)
        End If
    End Sub

    Public Sub SendBody(ByVal data As Byte(), ByVal length As Integer)
        _response.OutputStream.Write(data, 0, length)
    End Sub

    Public Sub EndResponse()
        _response.Close()
        _ended.Set()
    End Sub

    Public Sub Abort()
        _response.Abort()
        _ended.Set()
    End Sub

    Public Sub WaitForEnd()
        _ended.WaitOne()
    End Sub

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class

''' <summary>Lives in the ASP.NET domain of the folder and runs each request there.</summary>
Public Class RequestHost
    Inherits MarshalByRefObject

    Public Sub ProcessRequest(ByVal request As RequestData, ByVal response As ResponseChannel)
        HttpRuntime.ProcessRequest(New WorkerRequest(request, response))
    End Sub

    ''' <summary>The ASP.NET domain, ended when the application's Web.config or bin changes.</summary>
    Public ReadOnly Property Domain() As AppDomain
        Get
            Return AppDomain.CurrentDomain
        End Get
    End Property

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class

''' <summary>The request as ASP.NET reads it, and its answer.</summary>
Friend Class WorkerRequest
    Inherits HttpWorkerRequest

    Private ReadOnly _request As RequestData
    Private ReadOnly _response As ResponseChannel
    Private _headersSent As Boolean

    Friend Sub New(ByVal request As RequestData, ByVal response As ResponseChannel)
        _request = request
        _response = response
    End Sub

    Public Overrides Function GetUriPath() As String
        Return _request.Path
    End Function

    Public Overrides Function GetQueryString() As String
        Return _request.Query
    End Function

    Public Overrides Function GetRawUrl() As String
        Return _request.RawUrl
    End Function

    Public Overrides Function GetHttpVerbName() As String
        Return _request.Verb
    End Function

    Public Overrides Function GetHttpVersion() As String
        Return "HTTP/1.1"
    End Function

    Public Overrides Function GetRemoteAddress() As String
        Return _request.RemoteAddress
    End Function

    Public Overrides Function GetRemotePort() As Integer
        Return _request.RemotePort
    End Function

    Public Overrides Function GetLocalAddress() As String
        Return "127.0.0.1"
    End Function

    Public Overrides Function GetLocalPort() As Integer
        Return _request.LocalPort
    End Function

    Public Overrides Function GetServerName() As String
        Return "localhost"
    End Function

    Public Overrides Function GetAppPath() As String
        Return _request.AppPath
    End Function

    Public Overrides Function GetAppPathTranslated() As String
        Return _request.AppPathTranslated
    End Function

    Public Overrides Function GetFilePath() As String
        Return _request.Path
    End Function

    Public Overrides Function GetFilePathTranslated() As String
        Return MapPath(_request.Path)
    End Function

    Public Overrides Function GetPathInfo() As String
        Return ""
    End Function

    Public Overrides Function MapPath(ByVal virtualPath As String) As String
        Dim relative As String = virtualPath
        If relative.StartsWith(_request.AppPath, StringComparison.OrdinalIgnoreCase) Then relative = relative.Substring(_request.AppPath.Length)
        Return Path.Combine(_request.AppPathTranslated, relative.TrimStart("/"c).Replace("/"c, Path.DirectorySeparatorChar))
    End Function

    Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
        Return GetUnknownRequestHeader(GetKnownRequestHeaderName(index))
    End Function

    Public Overrides Function GetUnknownRequestHeader(ByVal name As String) As String
        Dim value As String = Nothing
        _request.Headers.TryGetValue(name, value)
        Return value
    End Function

    Public Overrides Function GetUnknownRequestHeaders() As String()()
        Dim headers As New List(Of String())
        For Each header As KeyValuePair(Of String, String) In _request.Headers
            If GetKnownRequestHeaderIndex(header.Key) < 0 Then headers.Add(New String() {header.Key, header.Value})
        Next
        Return headers.ToArray()
    End Function

    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return _request.Body
    End Function

    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function

    Public Overrides Sub SendStatus(ByVal statusCode As Integer, ByVal statusDescription As String)
        _response.SendStatus(statusCode, statusDescription)
    End Sub

    Public Overrides Sub SendKnownResponseHeader(ByVal index As Integer, ByVal value As String)
        _response.SendHeader(GetKnownResponseHeaderName(index), value)
    End Sub

    Public Overrides Sub SendUnknownResponseHeader(ByVal name As String, ByVal value As String)
        _response.SendHeader(name, value)
    End Sub

    Public Overrides Sub SendResponseFromMemory(ByVal data As Byte(), ByVal length As Integer)
        If length > 0 Then _response.SendBody(data, length)
    End Sub

    Public Overrides Sub SendResponseFromFile(ByVal filename As String, ByVal offset As Long, ByVal length As Long)
        Using stream As New FileStream(filename, FileMode.Open, FileAccess.Read)
            Dim data(CInt(length) - 1) As Byte
            stream.Seek(offset, SeekOrigin.Begin)
            Dim read As Integer = stream.Read(data, 0, data.Length)
            SendResponseFromMemory(data, read)
        End Using
    End Sub

    Public Overrides Sub SendResponseFromFile(ByVal handle As IntPtr, ByVal offset As Long, ByVal length As Long)
        Throw New NotSupportedException("Responses from file handles are not sent.")
    End Sub

    Public Overrides Sub FlushResponse(ByVal finalFlush As Boolean)
    End Sub

    Public Overrides Sub EndOfRequest()
        _response.EndResponse()
    End Sub

End Class
