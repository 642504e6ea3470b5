' Sends eighteen string values to one remote SOAP service operation and returns its Boolean reply.
' The constructor sets the endpoint. AddLogEntry makes the call synchronously. BeginAddLogEntry
' and EndAddLogEntry split the same call into a start and a finish, which must be paired through
' the returned IAsyncResult. Serialization and transport come from SoapHttpClientProtocol.
Option Strict On
Option Explicit On 

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Designer.U
	
	<WebServiceBindingAttribute(Name:="AddLogServiceSoap", [Namespace]:="http://www.vendor.example/mktg/AddLogService")>  _
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	System.ComponentModel.DesignerCategoryAttribute("code")>  _
	Friend Class AddLogService
		Inherits SoapHttpClientProtocol
		
		Friend Sub New()
			MyBase.New
			' Sets the default endpoint. Url can still be changed before a call, because each call
			' reads it when the request is sent.
			Me.Url = "http://www.vendor.example/mktg/Reg/AddLogService.asmx"
		End Sub
	
		''' <summary>
		''' Maps the call to a document/literal, wrapped SOAP message. The arguments become child
		''' elements of a single request element, and the reply is read from the matching response
		''' element in the same namespace.
		''' </summary>
		<SoapDocumentMethodAttribute("http://www.vendor.example/mktg/AddLogService/AddLogEntryService", _
			RequestElementName:="AddLogEntryService", _
			ResponseElementName:="AddLogEntryServiceResponse", _
			RequestNamespace:="http://www.vendor.example/mktg/AddLogService", _
			ResponseNamespace:="http://www.vendor.example/mktg/AddLogService", _
			Use:=System.Web.Services.Description.SoapBindingUse.Literal, _
			ParameterStyle:=SoapParameterStyle.Wrapped)> _
		Friend Function AddLogEntry(ByVal field1 As String, _
			ByVal field2 As String, _
			ByVal field3 As String, _
			ByVal field4 As String, _
			ByVal field5 As String, _
			ByVal field6 As String, _
			ByVal field7 As String, _
			ByVal field8 As String, _
			ByVal field9 As String, _
			ByVal field10 As String, _
			ByVal field11 As String, _
			ByVal field12 As String, _
			ByVal field13 As String, _
			ByVal field14 As String, _
			ByVal field15 As String, _
			ByVal field16 As String, _
			ByVal field17 As String, _
			ByVal field18 As String) As Boolean

			' Invoke finds this method's SOAP attribute by the name given and serializes the
			' eighteen arguments in order. Element 0 of the result holds the return value. A SOAP
			' fault or transport error is raised as an exception rather than returned as False.
			Dim results() As Object = Me.Invoke("AddLogEntry", New Object() {field1, field2, field3, field4, field5, field6, field7, field8, field9, field10, field11, field12, field13, field14, field15, field16, field17, field18})
			Return CType(results(0), Boolean)
		End Function
		
		Friend Function BeginAddLogEntry(ByVal field1 As String, _
			ByVal field2 As String, _
			ByVal field3 As String, _
			ByVal field4 As String, _
			ByVal field5 As String, _
			ByVal field6 As String, _
			ByVal field7 As String, _
			ByVal field8 As String, _
			ByVal field9 As String, _
			ByVal field10 As String, _
			ByVal field11 As String, _
			ByVal field12 As String, _
			ByVal field13 As String, _
			ByVal field14 As String, _
			ByVal field15 As String, _
			ByVal field16 As String, _
			ByVal field17 As String, _
			ByVal field18 As String, _
			ByVal callback As System.AsyncCallback, _
			ByVal asyncState As Object) As System.IAsyncResult
			' Starts the same request without blocking. The callback runs when the reply arrives,
			' and asyncState is handed back through the IAsyncResult.
			Return Me.BeginInvoke("AddLogEntry", New Object() {field1, field2, field3, field4, field5, field6, field7, field8, field9, field10, field11, field12, field13, field14, field15, field16, field17, field18}, callback, asyncState)
		End Function
		
		Friend Function EndAddLogEntry(ByVal asyncResult As System.IAsyncResult) As Boolean
			' EndInvoke waits for completion if needed and rethrows any error from the call, so it
			' needs the IAsyncResult returned by BeginAddLogEntry.
			Dim results() As Object = Me.EndInvoke(asyncResult)
			Return CType(results(0), Boolean)
			
		End Function
	End Class
End Namespace
