' Wraps a remote SOAP web service for trial registration, product-key activation, deactivation and
' activation checks. Each remote operation is exposed as a blocking call plus a Begin/End pair for
' asynchronous use. Every method packs its arguments into an object array in declaration order and
' hands it to the inherited Invoke or BeginInvoke, which serialises them as literal, wrapped XML
' and posts them to the endpoint set in the constructor. The first element of the reply array is
' cast to ActivationReturnCode, or to ActivationReturnCode2 for the highest-numbered variant of
' each operation family. The class declares no fields, so the only state shared between calls is
' what the base class holds, such as Url.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Designer.Licensing
    
    ''' <summary>
    ''' The binding attribute ties every operation below to the ActivationServerSoap binding in the
    ''' service namespace. DesignerCategory("code") makes the IDE open this Component subclass in
    ''' the code editor instead of a design surface. DebuggerStepThrough makes the debugger step
    ''' over these methods rather than into them. Connection settings such as Url, Timeout and
    ''' Credentials are all inherited from SoapHttpClientProtocol and are read on each call.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="ActivationServerSoap", [Namespace]:="http://www.galvavik.com/mktg/ActivationServer"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ActivationServer
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            ' VB requires the base constructor call to be the first statement, so the base client
            ' is fully set up before Url is assigned on the next line.
            MyBase.New
            ' Every new instance targets the same fixed HTTPS endpoint. A caller that needs a
            ' different server must set Url after construction and before the first request,
            ' because each Invoke or BeginInvoke builds its request from the current Url.
            Me.Url = "https://www.galvavik.com/mktg/Pages/ActivationServer.asmx"
        End Sub
        
        ''' <summary>
        ''' Literal use with Wrapped style sends the ten parameters as child elements of a single
        ''' TrialRequest element in the request namespace, each named after its VB parameter.
        ''' Renaming a parameter therefore changes the XML element the server receives. The server
        ''' picks the operation from the SOAPAction string given here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/TrialRequest", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TrialRequest(ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal vid As String) As ActivationReturnCode
            ' Invoke finds this method's SOAP attributes by the string name, so the literal must
            ' match the VB method name exactly. The array must list the ten values in parameter
            ' order. A server-side fault is thrown here as a SoapException, and a network failure
            ' as a WebException.
            Dim results() As Object = Me.Invoke("TrialRequest", New Object() {versionNumber, firstName, lastName, companyName, phoneNumber, emailAddress, id1, id2, id3, vid})
            ' results(0) is the deserialised return element. These operations have no out
            ' parameters, so the array carries nothing after it. CType converts the Object to the
            ' declared return type.
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Sends the same ten values as TrialRequest without blocking the caller. callback runs
        ''' when the reply has arrived, and asyncState comes back unchanged as the AsyncState of the
        ''' returned IAsyncResult.
        ''' </summary>
        Public Function BeginTrialRequest(ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal vid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TrialRequest", New Object() {versionNumber, firstName, lastName, companyName, phoneNumber, emailAddress, id1, id2, id3, vid}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Waits if the reply is not yet in, then rethrows any fault or transport error raised
        ''' during the asynchronous request. The argument must be the IAsyncResult that
        ''' BeginTrialRequest returned.
        ''' </summary>
        Public Function EndTrialRequest(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Same request shape as TrialRequest with one more element, source, appended last. The
        ''' server tells the two apart by the SOAPAction and the wrapper element name, both of which
        ''' are TrialRequest2 here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/TrialRequest2", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TrialRequest2(ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal vid As String, ByVal source As String) As ActivationReturnCode
            ' Eleven values: the ten TrialRequest values in the same order, with source at index
            ' 10.
            Dim results() As Object = Me.Invoke("TrialRequest2", New Object() {versionNumber, firstName, lastName, companyName, phoneNumber, emailAddress, id1, id2, id3, vid, source})
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Asynchronous counterpart of TrialRequest2. The object array must stay identical to the
        ''' one built in the synchronous method, or the two calls would send different requests.
        ''' </summary>
        Public Function BeginTrialRequest2(ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal vid As String, ByVal source As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TrialRequest2", New Object() {versionNumber, firstName, lastName, companyName, phoneNumber, emailAddress, id1, id2, id3, vid, source}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Finishes a BeginTrialRequest2 call and returns its ActivationReturnCode. Errors from the
        ''' request surface here rather than in the callback.
        ''' </summary>
        Public Function EndTrialRequest2(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Extends TrialRequest2 by appending NexusKey after source, giving twelve wrapped
        ''' elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/TrialRequest3", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TrialRequest3(ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal vid As String, ByVal source As String, ByVal NexusKey As String) As ActivationReturnCode
            ' NexusKey sits at index 11, last in the array, just as it is last in the parameter
            ' list.
            Dim results() As Object = Me.Invoke("TrialRequest3", New Object() {versionNumber, firstName, lastName, companyName, phoneNumber, emailAddress, id1, id2, id3, vid, source, NexusKey})
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Starts TrialRequest3 in the background with the same twelve values in the same order.
        ''' </summary>
        Public Function BeginTrialRequest3(ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal vid As String, ByVal source As String, ByVal NexusKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TrialRequest3", New Object() {versionNumber, firstName, lastName, companyName, phoneNumber, emailAddress, id1, id2, id3, vid, source, NexusKey}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes a BeginTrialRequest3 call. Passing an IAsyncResult from a different Begin
        ''' method would pull that other operation's reply.
        ''' </summary>
        Public Function EndTrialRequest3(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Unlike the earlier variants, this one inserts countryCode and areaCode between
        ''' companyName and phoneNumber instead of appending them. Every later value shifts two
        ''' places: phoneNumber moves from index 4 in TrialRequest3 to index 6 here, and NexusKey
        ''' from 11 to 13.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/TrialRequest4", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TrialRequest4(ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal countryCode As String, ByVal areaCode As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal vid As String, ByVal source As String, ByVal NexusKey As String) As ActivationReturnCode
            ' Fourteen values in total: versionNumber through companyName at indexes 0 to 3,
            ' countryCode 4, areaCode 5, phoneNumber 6, emailAddress 7, id1 to id3 at 8 to 10, vid
            ' 11, source 12, NexusKey 13.
            Dim results() As Object = Me.Invoke("TrialRequest4", New Object() {versionNumber, firstName, lastName, companyName, countryCode, areaCode, phoneNumber, emailAddress, id1, id2, id3, vid, source, NexusKey})
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of TrialRequest4. Its array must keep the same inserted country and
        ''' area positions as the synchronous call.
        ''' </summary>
        Public Function BeginTrialRequest4(ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal countryCode As String, ByVal areaCode As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal vid As String, ByVal source As String, ByVal NexusKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TrialRequest4", New Object() {versionNumber, firstName, lastName, companyName, countryCode, areaCode, phoneNumber, emailAddress, id1, id2, id3, vid, source, NexusKey}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes a BeginTrialRequest4 call and casts the reply as TrialRequest4 does.
        ''' </summary>
        Public Function EndTrialRequest4(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Adds mname and visitor directly after vid, ahead of source and NexusKey, for sixteen
        ''' elements. The server sees source at index 14 and NexusKey at 15, no longer at 12 and 13
        ''' as in TrialRequest4.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/TrialRequest5", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TrialRequest5(ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal countryCode As String, ByVal areaCode As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal vid As String, ByVal mname As String, ByVal visitor As String, ByVal source As String, ByVal NexusKey As String) As ActivationReturnCode
            ' Worked order: indexes 0 to 11 match TrialRequest4 up to vid, then mname 12, visitor
            ' 13, source 14, NexusKey 15.
            Dim results() As Object = Me.Invoke("TrialRequest5", New Object() {versionNumber, firstName, lastName, companyName, countryCode, areaCode, phoneNumber, emailAddress, id1, id2, id3, vid, mname, visitor, source, NexusKey})
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Asynchronous TrialRequest5, with the callback and asyncState parameters following the
        ''' sixteen request values.
        ''' </summary>
        Public Function BeginTrialRequest5(ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal countryCode As String, ByVal areaCode As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal vid As String, ByVal mname As String, ByVal visitor As String, ByVal source As String, ByVal NexusKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TrialRequest5", New Object() {versionNumber, firstName, lastName, companyName, countryCode, areaCode, phoneNumber, emailAddress, id1, id2, id3, vid, mname, visitor, source, NexusKey}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns ActivationReturnCode for a finished BeginTrialRequest5 call, blocking until the
        ''' reply has arrived.
        ''' </summary>
        Public Function EndTrialRequest5(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Takes exactly the sixteen parameters of TrialRequest5 in the same order. Only the
        ''' operation name and the result type, ActivationReturnCode2, differ.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/TrialRequest6", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TrialRequest6(ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal countryCode As String, ByVal areaCode As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal vid As String, ByVal mname As String, ByVal visitor As String, ByVal source As String, ByVal NexusKey As String) As ActivationReturnCode2
            ' The array is identical to TrialRequest5's, so a caller can switch between the two
            ' operations without reordering anything.
            Dim results() As Object = Me.Invoke("TrialRequest6", New Object() {versionNumber, firstName, lastName, companyName, countryCode, areaCode, phoneNumber, emailAddress, id1, id2, id3, vid, mname, visitor, source, NexusKey})
            ' The reply element is deserialised into ActivationReturnCode2, the type named by this
            ' method's signature, and cast to it.
            Return CType(results(0),ActivationReturnCode2)
        End Function
        
        ''' <summary>
        ''' Begins TrialRequest6 asynchronously. Its result must be finished with EndTrialRequest6,
        ''' the only End method in the trial family that casts to ActivationReturnCode2.
        ''' </summary>
        Public Function BeginTrialRequest6(ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal countryCode As String, ByVal areaCode As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal vid As String, ByVal mname As String, ByVal visitor As String, ByVal source As String, ByVal NexusKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TrialRequest6", New Object() {versionNumber, firstName, lastName, companyName, countryCode, areaCode, phoneNumber, emailAddress, id1, id2, id3, vid, mname, visitor, source, NexusKey}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Waits for and returns the TrialRequest6 reply as ActivationReturnCode2, rethrowing any
        ''' error from the request.
        ''' </summary>
        Public Function EndTrialRequest6(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode2
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode2)
        End Function
        
        ''' <summary>
        ''' The smallest activation request: a product key, the integer WR and the three id strings.
        ''' Because WR is an Integer passed ByVal, a number is sent for it on every call, while each
        ''' string argument may be Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/ActivationRequest", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivationRequest(ByVal productKey As String, ByVal WR As Integer, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String) As ActivationReturnCode
            ' Five values in order: productKey 0, WR 1, id1 2, id2 3, id3 4. WR is boxed into the
            ' Object array and serialised as a number, not text.
            Dim results() As Object = Me.Invoke("ActivationRequest", New Object() {productKey, WR, id1, id2, id3})
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Starts ActivationRequest without blocking, sending the same five values.
        ''' </summary>
        Public Function BeginActivationRequest(ByVal productKey As String, ByVal WR As Integer, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ActivationRequest", New Object() {productKey, WR, id1, id2, id3}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Finishes a BeginActivationRequest call and yields its ActivationReturnCode.
        ''' </summary>
        Public Function EndActivationRequest(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Combines the product key with the contact fields also sent by TrialRequest, then the two
        ''' integers minutes and WR, then the ids. Compared with ActivationRequest, WR moves from
        ''' index 1 to index 8.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/ActivationRequest2", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivationRequest2(ByVal productKey As String, ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal minutes As Integer, ByVal WR As Integer, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String) As ActivationReturnCode
            ' Twelve values: productKey 0, versionNumber 1, firstName 2, lastName 3, companyName
            ' 4, phoneNumber 5, emailAddress 6, minutes 7, WR 8, id1 9, id2 10, id3 11.
            Dim results() As Object = Me.Invoke("ActivationRequest2", New Object() {productKey, versionNumber, firstName, lastName, companyName, phoneNumber, emailAddress, minutes, WR, id1, id2, id3})
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Asynchronous ActivationRequest2, with both integers boxed into the array in the same
        ''' positions as the blocking call.
        ''' </summary>
        Public Function BeginActivationRequest2(ByVal productKey As String, ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal minutes As Integer, ByVal WR As Integer, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ActivationRequest2", New Object() {productKey, versionNumber, firstName, lastName, companyName, phoneNumber, emailAddress, minutes, WR, id1, id2, id3}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes a BeginActivationRequest2 call and casts the reply to ActivationReturnCode.
        ''' </summary>
        Public Function EndActivationRequest2(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' ActivationRequest2 plus NexusKey appended last, thirteen elements in all.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/ActivationRequest3", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivationRequest3(ByVal productKey As String, ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal minutes As Integer, ByVal WR As Integer, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal NexusKey As String) As ActivationReturnCode
            ' NexusKey lands at index 12, and every earlier index matches ActivationRequest2.
            Dim results() As Object = Me.Invoke("ActivationRequest3", New Object() {productKey, versionNumber, firstName, lastName, companyName, phoneNumber, emailAddress, minutes, WR, id1, id2, id3, NexusKey})
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Background form of ActivationRequest3, sending the same thirteen values.
        ''' </summary>
        Public Function BeginActivationRequest3(ByVal productKey As String, ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal minutes As Integer, ByVal WR As Integer, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal NexusKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ActivationRequest3", New Object() {productKey, versionNumber, firstName, lastName, companyName, phoneNumber, emailAddress, minutes, WR, id1, id2, id3, NexusKey}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the ActivationRequest3 result once the asynchronous request has finished.
        ''' </summary>
        Public Function EndActivationRequest3(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Inserts countryCode and areaCode after companyName, as TrialRequest4 does, giving
        ''' fifteen elements. minutes shifts from index 7 to 9, WR from 8 to 10, and NexusKey from
        ''' 12 to 14.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/ActivationRequest4", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivationRequest4(ByVal productKey As String, ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal countryCode As String, ByVal areaCode As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal minutes As Integer, ByVal WR As Integer, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal NexusKey As String) As ActivationReturnCode
            ' Fifteen values: productKey 0, versionNumber 1, firstName 2, lastName 3, companyName
            ' 4, countryCode 5, areaCode 6, phoneNumber 7, emailAddress 8, minutes 9, WR 10, id1
            ' to id3 at 11 to 13, NexusKey 14.
            Dim results() As Object = Me.Invoke("ActivationRequest4", New Object() {productKey, versionNumber, firstName, lastName, companyName, countryCode, areaCode, phoneNumber, emailAddress, minutes, WR, id1, id2, id3, NexusKey})
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Asynchronous ActivationRequest4. Its array must keep country and area ahead of
        ''' phoneNumber, exactly as the blocking call does.
        ''' </summary>
        Public Function BeginActivationRequest4(ByVal productKey As String, ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal countryCode As String, ByVal areaCode As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal minutes As Integer, ByVal WR As Integer, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal NexusKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ActivationRequest4", New Object() {productKey, versionNumber, firstName, lastName, companyName, countryCode, areaCode, phoneNumber, emailAddress, minutes, WR, id1, id2, id3, NexusKey}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Finishes a BeginActivationRequest4 call and returns ActivationReturnCode.
        ''' </summary>
        Public Function EndActivationRequest4(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Adds mname and visitor after id3, just before NexusKey, for seventeen elements. There is
        ''' no source argument here, unlike TrialRequest5, so NexusKey follows visitor directly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/ActivationRequest5", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivationRequest5(ByVal productKey As String, ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal countryCode As String, ByVal areaCode As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal minutes As Integer, ByVal WR As Integer, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal mname As String, ByVal visitor As String, ByVal NexusKey As String) As ActivationReturnCode
            ' Worked order: indexes 0 to 13 match ActivationRequest4 through id3, then mname 14,
            ' visitor 15, NexusKey 16.
            Dim results() As Object = Me.Invoke("ActivationRequest5", New Object() {productKey, versionNumber, firstName, lastName, companyName, countryCode, areaCode, phoneNumber, emailAddress, minutes, WR, id1, id2, id3, mname, visitor, NexusKey})
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Starts ActivationRequest5 asynchronously with the same seventeen values.
        ''' </summary>
        Public Function BeginActivationRequest5(ByVal productKey As String, ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal countryCode As String, ByVal areaCode As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal minutes As Integer, ByVal WR As Integer, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal mname As String, ByVal visitor As String, ByVal NexusKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ActivationRequest5", New Object() {productKey, versionNumber, firstName, lastName, companyName, countryCode, areaCode, phoneNumber, emailAddress, minutes, WR, id1, id2, id3, mname, visitor, NexusKey}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginActivationRequest5 and returns ActivationReturnCode.
        ''' </summary>
        Public Function EndActivationRequest5(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Same seventeen parameters as ActivationRequest5 in the same order. It calls a separately
        ''' named operation whose reply is read as ActivationReturnCode2.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/ActivationRequest6", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivationRequest6(ByVal productKey As String, ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal countryCode As String, ByVal areaCode As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal minutes As Integer, ByVal WR As Integer, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal mname As String, ByVal visitor As String, ByVal NexusKey As String) As ActivationReturnCode2
            ' The array matches ActivationRequest5 position for position. Only the operation name
            ' passed to Invoke differs.
            Dim results() As Object = Me.Invoke("ActivationRequest6", New Object() {productKey, versionNumber, firstName, lastName, companyName, countryCode, areaCode, phoneNumber, emailAddress, minutes, WR, id1, id2, id3, mname, visitor, NexusKey})
            ' Cast to ActivationReturnCode2, matching the signature and EndActivationRequest6.
            Return CType(results(0),ActivationReturnCode2)
        End Function
        
        ''' <summary>
        ''' Asynchronous ActivationRequest6. Pair it only with EndActivationRequest6, which casts to
        ''' the same ActivationReturnCode2 type.
        ''' </summary>
        Public Function BeginActivationRequest6(ByVal productKey As String, ByVal versionNumber As String, ByVal firstName As String, ByVal lastName As String, ByVal companyName As String, ByVal countryCode As String, ByVal areaCode As String, ByVal phoneNumber As String, ByVal emailAddress As String, ByVal minutes As Integer, ByVal WR As Integer, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal mname As String, ByVal visitor As String, ByVal NexusKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ActivationRequest6", New Object() {productKey, versionNumber, firstName, lastName, companyName, countryCode, areaCode, phoneNumber, emailAddress, minutes, WR, id1, id2, id3, mname, visitor, NexusKey}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Waits for the ActivationRequest6 reply and returns it as ActivationReturnCode2.
        ''' </summary>
        Public Function EndActivationRequest6(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode2
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode2)
        End Function
        
        ''' <summary>
        ''' Sends only the product key and the three ids, the same four strings in the same order as
        ''' ActivateVerify. The two requests differ only in their operation name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/DeActivationRequest", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeActivationRequest(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String) As ActivationReturnCode
            ' Four values: productKey 0, id1 1, id2 2, id3 3.
            Dim results() As Object = Me.Invoke("DeActivationRequest", New Object() {productKey, id1, id2, id3})
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Starts DeActivationRequest without blocking. Completion is reported through callback and
        ''' collected with EndDeActivationRequest.
        ''' </summary>
        Public Function BeginDeActivationRequest(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeActivationRequest", New Object() {productKey, id1, id2, id3}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the DeActivationRequest reply, rethrowing any fault raised while the request was
        ''' in flight.
        ''' </summary>
        Public Function EndDeActivationRequest(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' DeActivationRequest with NexusKey appended as the fifth element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/DeActivationRequest2", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeActivationRequest2(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal NexusKey As String) As ActivationReturnCode
            ' NexusKey is at index 4, after the three ids.
            Dim results() As Object = Me.Invoke("DeActivationRequest2", New Object() {productKey, id1, id2, id3, NexusKey})
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Asynchronous DeActivationRequest2 carrying the same five values.
        ''' </summary>
        Public Function BeginDeActivationRequest2(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal NexusKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeActivationRequest2", New Object() {productKey, id1, id2, id3, NexusKey}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes a BeginDeActivationRequest2 call and casts the reply to ActivationReturnCode.
        ''' </summary>
        Public Function EndDeActivationRequest2(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Inserts mname and visitor between id3 and NexusKey, giving seven elements and moving
        ''' NexusKey from index 4 to 6.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/DeActivationRequest3", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeActivationRequest3(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal mname As String, ByVal visitor As String, ByVal NexusKey As String) As ActivationReturnCode
            ' Seven values: productKey 0, id1 1, id2 2, id3 3, mname 4, visitor 5, NexusKey 6.
            Dim results() As Object = Me.Invoke("DeActivationRequest3", New Object() {productKey, id1, id2, id3, mname, visitor, NexusKey})
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Background form of DeActivationRequest3 with the same seven values.
        ''' </summary>
        Public Function BeginDeActivationRequest3(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal mname As String, ByVal visitor As String, ByVal NexusKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeActivationRequest3", New Object() {productKey, id1, id2, id3, mname, visitor, NexusKey}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the DeActivationRequest3 result after the asynchronous call ends.
        ''' </summary>
        Public Function EndDeActivationRequest3(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Same seven parameters as DeActivationRequest3 in the same order. The reply is read as
        ''' ActivationReturnCode2 instead.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/DeActivationRequest4", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeActivationRequest4(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal mname As String, ByVal visitor As String, ByVal NexusKey As String) As ActivationReturnCode2
            ' The array is identical to DeActivationRequest3's. Only the operation name differs.
            Dim results() As Object = Me.Invoke("DeActivationRequest4", New Object() {productKey, id1, id2, id3, mname, visitor, NexusKey})
            Return CType(results(0),ActivationReturnCode2)
        End Function
        
        ''' <summary>
        ''' Starts DeActivationRequest4 asynchronously. Finish it with EndDeActivationRequest4 so
        ''' the reply is cast to ActivationReturnCode2.
        ''' </summary>
        Public Function BeginDeActivationRequest4(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal mname As String, ByVal visitor As String, ByVal NexusKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeActivationRequest4", New Object() {productKey, id1, id2, id3, mname, visitor, NexusKey}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Waits for the DeActivationRequest4 reply and returns it as ActivationReturnCode2.
        ''' </summary>
        Public Function EndDeActivationRequest4(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode2
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode2)
        End Function
        
        ''' <summary>
        ''' Uses the same four-string argument list as DeActivationRequest. The ActivateVerify
        ''' operation name and SOAPAction are what make the server treat it as a separate request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/ActivateVerify", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateVerify(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String) As ActivationReturnCode
            ' Four values, productKey then id1, id2 and id3, at indexes 0 to 3.
            Dim results() As Object = Me.Invoke("ActivateVerify", New Object() {productKey, id1, id2, id3})
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Starts ActivateVerify without blocking the calling thread.
        ''' </summary>
        Public Function BeginActivateVerify(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ActivateVerify", New Object() {productKey, id1, id2, id3}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the ActivateVerify result and rethrows any error raised during the request.
        ''' </summary>
        Public Function EndActivateVerify(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' ActivateVerify with NexusKey appended, mirroring DeActivationRequest2's argument list.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/ActivateVerify2", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateVerify2(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal NexusKey As String) As ActivationReturnCode
            ' Five values, with NexusKey at index 4.
            Dim results() As Object = Me.Invoke("ActivateVerify2", New Object() {productKey, id1, id2, id3, NexusKey})
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Asynchronous ActivateVerify2 with the same five values.
        ''' </summary>
        Public Function BeginActivateVerify2(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal NexusKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ActivateVerify2", New Object() {productKey, id1, id2, id3, NexusKey}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginActivateVerify2 and returns ActivationReturnCode.
        ''' </summary>
        Public Function EndActivateVerify2(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Puts mname and visitor before NexusKey, the same seven-argument layout as
        ''' DeActivationRequest3.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/ActivateVerify3", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateVerify3(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal mname As String, ByVal visitor As String, ByVal NexusKey As String) As ActivationReturnCode
            ' Seven values: productKey 0, id1 to id3 at 1 to 3, mname 4, visitor 5, NexusKey 6.
            Dim results() As Object = Me.Invoke("ActivateVerify3", New Object() {productKey, id1, id2, id3, mname, visitor, NexusKey})
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Starts ActivateVerify3 in the background with the same seven values.
        ''' </summary>
        Public Function BeginActivateVerify3(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal mname As String, ByVal visitor As String, ByVal NexusKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ActivateVerify3", New Object() {productKey, id1, id2, id3, mname, visitor, NexusKey}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the ActivateVerify3 reply once the asynchronous request finishes.
        ''' </summary>
        Public Function EndActivateVerify3(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode)
        End Function
        
        ''' <summary>
        ''' Same seven parameters as ActivateVerify3, sent under its own operation name, with the
        ''' reply read as ActivationReturnCode2.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.galvavik.com/mktg/ActivationServer/ActivateVerify4", RequestNamespace:="http://www.galvavik.com/mktg/ActivationServer", ResponseNamespace:="http://www.galvavik.com/mktg/ActivationServer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateVerify4(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal mname As String, ByVal visitor As String, ByVal NexusKey As String) As ActivationReturnCode2
            ' Identical array to ActivateVerify3. Only the name passed to Invoke changes the
            ' request.
            Dim results() As Object = Me.Invoke("ActivateVerify4", New Object() {productKey, id1, id2, id3, mname, visitor, NexusKey})
            Return CType(results(0),ActivationReturnCode2)
        End Function
        
        ''' <summary>
        ''' Asynchronous ActivateVerify4. Pair it with EndActivateVerify4, which casts to
        ''' ActivationReturnCode2.
        ''' </summary>
        Public Function BeginActivateVerify4(ByVal productKey As String, ByVal id1 As String, ByVal id2 As String, ByVal id3 As String, ByVal mname As String, ByVal visitor As String, ByVal NexusKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ActivateVerify4", New Object() {productKey, id1, id2, id3, mname, visitor, NexusKey}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Waits for the ActivateVerify4 reply and returns it as ActivationReturnCode2, rethrowing
        ''' any fault from the request.
        ''' </summary>
        Public Function EndActivateVerify4(ByVal asyncResult As System.IAsyncResult) As ActivationReturnCode2
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationReturnCode2)
        End Function
    End Class
End Namespace
