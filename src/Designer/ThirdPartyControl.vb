' Holds the settings of one third-party control as four strings and a Boolean. Each property is a
' plain get/set over a private backing field, with no checks. Instances are marked Serializable.
Option Strict On
Option Explicit On 

Imports System.ComponentModel

Namespace Designer

<Serializable()> _
<System.Diagnostics.DebuggerStepThrough()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class ThirdPartyControl

	''' <summary>
	''' The string fields start empty rather than Nothing, so reading a never-set property returns
	''' an empty string.
	''' </summary>
	Private nameField As String = ""
	Private groupField As String = ""
	Private templateField As String = ""
	Private idMapField As String = ""
	''' <summary>
	''' Defaults to True, so IsVisible reads True unless it is explicitly set to False.
	''' </summary>
	Private isVisibleField As Boolean = True

	Public Property Name() As String
		Get
			Return nameField
		End Get
		Set(ByVal value As String)
			nameField = value
		End Set
	End Property

	Public Property Group() As String
		Get
			Return groupField
		End Get
		Set(ByVal value As String)
			groupField = value
		End Set
	End Property

	Public Property Template() As String
		Get
			Return templateField
		End Get
		Set(ByVal value As String)
			templateField = value
		End Set
	End Property

	Public Property IdMap() As String
		Get
			Return idMapField
		End Get
		Set(ByVal value As String)
			idMapField = value
		End Set
	End Property

	Public Property IsVisible() As Boolean
		Get
			Return isVisibleField
		End Get
		Set(ByVal value As Boolean)
			isVisibleField = value
		End Set
	End Property
End Class
End Namespace
