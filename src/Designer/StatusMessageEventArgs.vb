' Carries a status message with its MessageHub level and priority as event data, with the values
' set in the constructor and exposed read-only.
Namespace Designer

Public Class StatusMessageEventArgs
	Inherits System.EventArgs

	Friend _message As String
	Friend _level As MessageHub.MessageLevel
	Friend _priority As MessageHub.MessagePriority

	''' <summary>
	''' Friend constructor, so only code in this assembly can create instances.
	''' </summary>
	Friend Sub New(ByVal message As String, ByVal level As MessageHub.MessageLevel, ByVal priority As MessageHub.MessagePriority)
		_message = message
		_level = level
		_priority = priority
	End Sub

	Friend ReadOnly Property Message() As String
		Get
			Return _message
		End Get
	End Property

	Friend ReadOnly Property Level() As MessageHub.MessageLevel
		Get
			Return _level
		End Get
	End Property

	Friend ReadOnly Property Priority() As MessageHub.MessagePriority
		Get
			Return _priority
		End Get
	End Property

End Class

End Namespace
