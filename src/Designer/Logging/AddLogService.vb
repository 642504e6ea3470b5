' Wraps one SOAP operation of a remote logging web service as a client proxy, with a synchronous
' call and a Begin/End pair for the asynchronous form. Each call packs the eighteen string
' arguments, in declared order, into an object array. The base protocol class sends that array as
' a wrapped document-literal request to the address set in the constructor. The reply's first
' element is the Boolean result. EndAddLogEntryService must be given the IAsyncResult returned by
' the matching BeginAddLogEntryService.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Designer.Logging
	
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AddLogServiceSoap", [Namespace]:="http://www.vendor.example/mktg/AddLogService")>  _
    Public Class AddLogService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol        
        
        Public Sub New()
            MyBase.New
            ' Every request goes to this address unless a caller overwrites Url after
            ' construction.
            Me.Url = "http://www.vendor.example/mktg/Reg/AddLogService.asmx"
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/mktg/AddLogService/AddLogEntryService", RequestNamespace:="http://www.vendor.example/mktg/AddLogService", ResponseNamespace:="http://www.vendor.example/mktg/AddLogService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddLogEntryService(ByVal cmt As String, ByVal ip As String, ByVal ver As String, ByVal mn As String, ByVal mac As String, ByVal os As String, ByVal mdac As String, ByVal net As String, ByVal c1 As String, ByVal c2 As String, ByVal c3 As String, ByVal c4 As String, ByVal c5 As String, ByVal e As String, ByVal src As String, ByVal dv As String, ByVal hk As String, ByVal dt As String) As Boolean
            ' Invoke maps the array onto the service parameters by position, so the order here
            ' must match the method's parameter order. The operation name must match this method,
            ' which carries the SOAP attribute.
            Dim results() As Object = Me.Invoke("AddLogEntryService", New Object() {cmt, ip, ver, mn, mac, os, mdac, net, c1, c2, c3, c4, c5, e, src, dv, hk, dt})
            ' The wrapped response holds the service's single return value at index 0.
            Return CType(results(0),Boolean)
        End Function 
        
        Public Function BeginAddLogEntryService(ByVal cmt As String, ByVal ip As String, ByVal ver As String, ByVal mn As String, ByVal mac As String, ByVal os As String, ByVal mdac As String, ByVal net As String, ByVal c1 As String, ByVal c2 As String, ByVal c3 As String, ByVal c4 As String, ByVal c5 As String, ByVal e As String, ByVal src As String, ByVal dv As String, ByVal hk As String, ByVal dt As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the request without blocking. The callback runs when the reply arrives and
            ' receives asyncState unchanged through the IAsyncResult.
            Return Me.BeginInvoke("AddLogEntryService", New Object() {cmt, ip, ver, mn, mac, os, mdac, net, c1, c2, c3, c4, c5, e, src, dv, hk, dt}, callback, asyncState)
        End Function 
        
        Public Function EndAddLogEntryService(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' EndInvoke waits for the call to finish and rethrows any SOAP fault or transport
            ' error raised during it.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function 
        
    End Class
    
End Namespace
