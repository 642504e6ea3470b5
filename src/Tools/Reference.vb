' Wraps a remote SOAP web service as a client class with five operations, each offered three ways:
' a blocking call, a Begin/End pair built on IAsyncResult, and an event-based Async call that
' reports back through a Completed event. TR, A, D and AV each send one LicenseRequest and return
' an ActivationResult, while CV sends nothing and returns a string. In the event style, an Async
' method stores a SendOrPostCallback in a Friend field on first use. The base class calls that
' handler when the reply arrives, and the handler wraps the raw results in an event-args object
' before raising the matching event. AVCompletedEventArgs and CVCompletedEventArgs keep the raw
' result array and unpack its first element only after rethrowing any stored error or
' cancellation.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Tools
    
    ''' <summary>
    ''' The binding name here and the SoapDocumentMethod attribute on each call set the SOAPAction,
    ''' the namespaces, literal use and wrapped parameters. With wrapped style, the method name
    ''' passed to Invoke and the parameter name ActInfo become XML element names, so renaming either
    ''' changes the message on the wire.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ActivationServerSoap", [Namespace]:="http://www.galvavik.example/AcS")>  _
    Public Class ActivationServer
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each of these five delegates is created by its Async method the first time that method
        ''' runs, then reused, so repeated calls do not build a new delegate each time.
        ''' </summary>
        Friend _trCallback As System.Threading.SendOrPostCallback
        
        Friend _aCallback As System.Threading.SendOrPostCallback
        
        Friend _dCallback As System.Threading.SendOrPostCallback
        
        Friend _avCallback As System.Threading.SendOrPostCallback
        
        Friend _cvCallback As System.Threading.SendOrPostCallback
        
        Public Sub New()
            MyBase.New
            ' This is only a default endpoint. Invoke, BeginInvoke and InvokeAsync read Url when
            ' they are called, so assigning Url after construction sends later calls elsewhere.
            Me.Url = "http://acs.galvavik.example/AcS/Activate/ActivationServer.asmx"
        End Sub
        
        ''' <summary>
        ''' These events are raised from the private On...OperationCompleted handlers, and only if a
        ''' subscriber is attached at the moment the reply arrives.
        ''' </summary>
        Public Event TRCompleted As ProgressHandler
        
        Public Event ACompleted As CompletedHandler
        
        Public Event DCompleted As ErrorHandler
        
        Public Event AVCompleted As ValidationHandler
        
        Public Event CVCompleted As ChangedHandler
        
        ''' <summary>
        ''' The blocking call sends ActInfo and waits. Invoke returns the deserialized response
        ''' parts as an array whose element 0 is the return value, and a SOAP fault surfaces as an
        ''' exception from Invoke rather than as a result.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.example/AcS/TR", RequestNamespace:="http://www.galvavik.example/AcS", ResponseNamespace:="http://www.galvavik.example/AcS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TR(ByVal ActInfo As LicenseRequest) As ActivationResult
            Dim results() As Object = Me.Invoke("TR", New Object() {ActInfo})
            Return CType(results(0),ActivationResult)
        End Function
        
        ''' <summary>
        ''' The IAsyncResult returned here must later be passed to EndTR, which waits for the reply
        ''' and rethrows any error from the call.
        ''' </summary>
        Public Function BeginTR(ByVal ActInfo As LicenseRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TR", New Object() {ActInfo}, callback, asyncState)
        End Function
        
        Public Function EndTR(ByVal asyncResult As System.IAsyncResult) As ActivationResult
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationResult)
        End Function
        
        ''' <summary>
        ''' Passing Nothing as userState means the caller cannot tell this call apart from others in
        ''' the completion event or in CancelAsync.
        ''' </summary>
        Public Overloads Sub TRAsync(ByVal ActInfo As LicenseRequest)
            Me.TRAsync(ActInfo, Nothing)
        End Sub
        
        Public Overloads Sub TRAsync(ByVal ActInfo As LicenseRequest, ByVal userState As Object)
            ' This lazy assignment keeps one delegate per instance for the TR operation, shared by
            ' every TRAsync call.
            If (Me._trCallback Is Nothing) Then
                Me._trCallback = AddressOf Me.OnTROperationCompleted
            End If
            ' The base class keeps userState with the pending call and hands it back in the
            ' completion args, and CancelAsync locates the call by the same value.
            Me.InvokeAsync("TR", New Object() {ActInfo}, Me._trCallback, userState)
        End Sub
        
        Private Sub OnTROperationCompleted(ByVal arg As Object)
            ' TRCompletedEvent is the hidden backing delegate that Visual Basic creates for the
            ' TRCompleted event. Testing it for Nothing skips the cast and the args allocation
            ' when there are no listeners.
            If (Not (Me.TRCompletedEvent) Is Nothing) Then
                ' The base class always passes an InvokeCompletedEventArgs here, so this cast
                ' relies on InvokeAsync being the only caller.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TRCompleted(Me, New ActivateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This has the same request and response shape as TR. Only the operation name and
        ''' SOAPAction differ, so each of the three calling styles below mirrors its TR counterpart.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.example/AcS/A", RequestNamespace:="http://www.galvavik.example/AcS", ResponseNamespace:="http://www.galvavik.example/AcS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function A(ByVal ActInfo As LicenseRequest) As ActivationResult
            Dim results() As Object = Me.Invoke("A", New Object() {ActInfo})
            Return CType(results(0),ActivationResult)
        End Function
        
        Public Function BeginA(ByVal ActInfo As LicenseRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("A", New Object() {ActInfo}, callback, asyncState)
        End Function
        
        Public Function EndA(ByVal asyncResult As System.IAsyncResult) As ActivationResult
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationResult)
        End Function
        
        Public Overloads Sub AAsync(ByVal ActInfo As LicenseRequest)
            Me.AAsync(ActInfo, Nothing)
        End Sub
        
        Public Overloads Sub AAsync(ByVal ActInfo As LicenseRequest, ByVal userState As Object)
            ' The A operation gets its own cached delegate, so the completion of an A call raises
            ' ACompleted and never TRCompleted.
            If (Me._aCallback Is Nothing) Then
                Me._aCallback = AddressOf Me.OnAOperationCompleted
            End If
            Me.InvokeAsync("A", New Object() {ActInfo}, Me._aCallback, userState)
        End Sub
        
        Private Sub OnAOperationCompleted(ByVal arg As Object)
            If (Not (Me.ACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ACompleted(Me, New DeactivateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' D is another single-request operation in the same pattern, returning an ActivationResult
        ''' in element 0 of the response array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.example/AcS/D", RequestNamespace:="http://www.galvavik.example/AcS", ResponseNamespace:="http://www.galvavik.example/AcS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function D(ByVal ActInfo As LicenseRequest) As ActivationResult
            Dim results() As Object = Me.Invoke("D", New Object() {ActInfo})
            Return CType(results(0),ActivationResult)
        End Function
        
        Public Function BeginD(ByVal ActInfo As LicenseRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("D", New Object() {ActInfo}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' EndInvoke must receive the IAsyncResult returned by BeginD. It waits if the reply has
        ''' not arrived yet and rethrows any failure instead of returning a value.
        ''' </summary>
        Public Function EndD(ByVal asyncResult As System.IAsyncResult) As ActivationResult
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationResult)
        End Function
        
        Public Overloads Sub DAsync(ByVal ActInfo As LicenseRequest)
            Me.DAsync(ActInfo, Nothing)
        End Sub
        
        Public Overloads Sub DAsync(ByVal ActInfo As LicenseRequest, ByVal userState As Object)
            If (Me._dCallback Is Nothing) Then
                Me._dCallback = AddressOf Me.OnDOperationCompleted
            End If
            Me.InvokeAsync("D", New Object() {ActInfo}, Me._dCallback, userState)
        End Sub
        
        Private Sub OnDOperationCompleted(ByVal arg As Object)
            If (Not (Me.DCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DCompleted(Me, New ValidateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' AV is the one operation here whose completion args type, AVCompletedEventArgs, is
        ''' defined in this file.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.example/AcS/AV", RequestNamespace:="http://www.galvavik.example/AcS", ResponseNamespace:="http://www.galvavik.example/AcS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AV(ByVal ActInfo As LicenseRequest) As ActivationResult
            Dim results() As Object = Me.Invoke("AV", New Object() {ActInfo})
            Return CType(results(0),ActivationResult)
        End Function
        
        Public Function BeginAV(ByVal ActInfo As LicenseRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("AV", New Object() {ActInfo}, callback, asyncState)
        End Function
        
        Public Function EndAV(ByVal asyncResult As System.IAsyncResult) As ActivationResult
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationResult)
        End Function
        
        Public Overloads Sub AVAsync(ByVal ActInfo As LicenseRequest)
            Me.AVAsync(ActInfo, Nothing)
        End Sub
        
        Public Overloads Sub AVAsync(ByVal ActInfo As LicenseRequest, ByVal userState As Object)
            If (Me._avCallback Is Nothing) Then
                Me._avCallback = AddressOf Me.OnAVOperationCompleted
            End If
            Me.InvokeAsync("AV", New Object() {ActInfo}, Me._avCallback, userState)
        End Sub
        
        Private Sub OnAVOperationCompleted(ByVal arg As Object)
            ' A subscriber reads the outcome through AVCompletedEventArgs.Result, which rethrows
            ' invokeArgs.Error if the call failed.
            If (Not (Me.AVCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AVCompleted(Me, New AVCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.example/AcS/CV", RequestNamespace:="http://www.galvavik.example/AcS", ResponseNamespace:="http://www.galvavik.example/AcS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CV() As String
            ' An upper bound of -1 creates an array of length 0, so the CV request carries no
            ' parameter elements.
            Dim results() As Object = Me.Invoke("CV", New Object(-1) {})
            ' Element 0 holds the returned string. If the reply's return element is absent, the
            ' cast yields Nothing rather than an empty string.
            Return CType(results(0),String)
        End Function
        
        Public Function BeginCV(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CV", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndCV(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CVAsync()
            Me.CVAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' CV's Async form takes only userState, since the operation itself takes no input.
        ''' </summary>
        Public Overloads Sub CVAsync(ByVal userState As Object)
            If (Me._cvCallback Is Nothing) Then
                Me._cvCallback = AddressOf Me.OnCVOperationCompleted
            End If
            Me.InvokeAsync("CV", New Object(-1) {}, Me._cvCallback, userState)
        End Sub
        
        Private Sub OnCVOperationCompleted(ByVal arg As Object)
            If (Not (Me.CVCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CVCompleted(Me, New CVCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base member by name, and the body simply forwards userState to the
        ''' base class. Passing the same object given to an Async call targets that pending call.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
    End Class
    
    ''' <summary>
    ''' This class carries the outcome of an AVAsync call. The base AsyncCompletedEventArgs holds
    ''' the error, the cancelled flag and userState, and this class adds only the raw result array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AVCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend _avResults() As Object
        
        ''' <summary>
        ''' The constructor is Friend, so only code in this assembly, such as
        ''' OnAVOperationCompleted, can build these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me._avResults = results
        End Sub
        
        Public ReadOnly Property Result() As ActivationResult
            Get
                ' RaiseExceptionIfNecessary throws an InvalidOperationException if the call was
                ' cancelled. If it failed, it throws a TargetInvocationException that wraps Error,
                ' so Result never returns a value from a failed call.
                Me.RaiseExceptionIfNecessary
                ' This unpacks element 0 of the response array, the ActivationResult.
                Return CType(Me._avResults(0),ActivationResult)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' This class carries the outcome of a CVAsync call, with the string return value kept as
    ''' element 0 of the raw result array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CVCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Friend _cvResults() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me._cvResults = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' As with AV, reading Result after a cancelled or failed call throws instead of
                ' returning Nothing.
                Me.RaiseExceptionIfNecessary
                Return CType(Me._cvResults(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' ActivationDetails is a plain holder of fourteen string fields. Being Friend, it is visible
    ''' only inside this assembly.
    ''' </summary>
    Friend Class ActivationDetails
        
        Friend Field01 As String
        
        Friend Field02 As String
        
        Friend Field03 As String
        
        Friend Field04 As String
        
        Friend Field05 As String
        
        Friend Field06 As String
        
        Friend Field07 As String
        
        Friend Field08 As String
        
        Friend Field09 As String
        
        Friend Field10 As String
        
        Friend Field11 As String
        
        Friend Field12 As String
        
        Friend Field13 As String
        
        Friend Field14 As String
        
        ''' <summary>
        ''' The empty constructor leaves every field Nothing until code in the assembly assigns it.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class
End Namespace
