' Stand-in for the program's activation web service (the SOAP service behind the proxies
' Tools/Reference.vb and Designer/Licensing/ActivationServer.vb). It grants nothing: every request,
' whatever its operation, is answered with a SOAP fault that refuses it, so each proxy call throws a
' SoapException whose message says the activation was refused.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Xml

''' <summary>
''' Start opens the listener and then serves requests one at a time on a background thread; Stop
''' closes the listener, and Serve's loop ends through the exception that GetContext then throws.
''' Refuse reads the body to name the operation, picks a SOAP 1.2 fault when the content type is
''' application/soap+xml and a SOAP 1.1 fault otherwise, and sends it with status 500.
''' </summary>
Public Class RefusingActivationServer

    Private ReadOnly _listener As New HttpListener()
    Private _thread As Thread
    Private _requestCount As Integer

    ''' <summary>prefix: the URL prefix to answer, e.g. http://127.0.0.1:8765/ (every path under it).</summary>
    Public Sub New(ByVal prefix As String)
        _listener.Prefixes.Add(prefix)
    End Sub

    Public ReadOnly Property RequestCount() As Integer
        Get
            Return _requestCount
        End Get
    End Property

    Public Sub Start()
        _listener.Start()
        _thread = New Thread(AddressOf Serve)
        _thread.IsBackground = True
        _thread.Start()
    End Sub

    Public Sub [Stop]()
        _listener.Close()
    End Sub

    Private Sub Serve()
        While _listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = _listener.GetContext()
            Catch ex As HttpListenerException
                Return
            Catch ex As ObjectDisposedException
                Return
            End Try
            Try
                Refuse(context)
            Catch ex As IOException
                ' The client went away; nothing to answer.
            End Try
        End While
    End Sub

    Private Sub Refuse(ByVal context As HttpListenerContext)
        Interlocked.Increment(_requestCount)
        Dim request As HttpListenerRequest = context.Request
        Dim body As String
        Using reader As New StreamReader(request.InputStream, If(request.ContentEncoding, Encoding.UTF8))
            body = reader.ReadToEnd()
        End Using
        Dim soap12 As Boolean = request.ContentType IsNot Nothing AndAlso request.ContentType.StartsWith("application/soap+xml", StringComparison.OrdinalIgnoreCase)
        Dim operation As String = OperationName(body, request.Headers("SOAPAction"))
        Dim reason As String = "Activation refused: the activation server grants no licence (" & operation & ")."
        Console.WriteLine("{0:u} refused {1} from {2}", DateTime.UtcNow, operation, request.RemoteEndPoint)

        Dim envelope As String
        If soap12 Then
            envelope = "<?xml version=""1.0"" encoding=""utf-8""?>" &
                "<soap:Envelope xmlns:soap=""http://www.w3.org/2003/05/soap-envelope""><soap:Body><soap:Fault>" &
                "<soap:Code><soap:Value>soap:Sender</soap:Value></soap:Code>" &
                "<soap:Reason><soap:Text xml:lang=""en"">" & SecurityElementEscape(reason) & "</soap:Text></soap:Reason><soap:Detail />" &
                "</soap:Fault></soap:Body></soap:Envelope>"
        Else
            envelope = "<?xml version=""1.0"" encoding=""utf-8""?>" &
                "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><soap:Fault>" &
                "<faultcode>soap:Client</faultcode><faultstring>" & SecurityElementEscape(reason) & "</faultstring><detail />" &
                "</soap:Fault></soap:Body></soap:Envelope>"
        End If
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(envelope)
        context.Response.StatusCode = 500
        context.Response.ContentType = If(soap12, "application/soap+xml; charset=utf-8", "text/xml; charset=utf-8")
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.OutputStream.Close()
    End Sub

    ' The operation is the first element inside the SOAP Body; else the SOAPAction's last part.
    Private Shared Function OperationName(ByVal body As String, ByVal soapAction As String) As String
        Try
            Dim doc As New XmlDocument()
            doc.LoadXml(body)
            For Each node As XmlNode In doc.DocumentElement.ChildNodes
                If node.LocalName = "Body" AndAlso node.FirstChild IsNot Nothing Then Return node.FirstChild.LocalName
            Next
        Catch ex As XmlException
        End Try
        If Not String.IsNullOrEmpty(soapAction) Then Return soapAction.Trim(""""c).Substring(soapAction.Trim(""""c).LastIndexOf("/"c) + 1)
        Return "request"
    End Function

    Private Shared Function SecurityElementEscape(ByVal text As String) As String
        Return System.Security.SecurityElement.Escape(text)
    End Function

End Class
