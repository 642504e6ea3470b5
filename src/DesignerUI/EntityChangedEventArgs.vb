' Carries one designer change notification: the kind of entity, what happened to it, its name and
' a defer flag, all set by the constructor. The read-only and settable properties share fields:
' Type and Entity read the same value, Name and EntityName another, and Defer and IsDefault a
' third. A handler that assigns Entity, EntityName or IsDefault therefore changes what Type, Name
' and Defer report. Action has only its settable form.
Namespace DesignerUI

	Public Class EntityChangeEventArgs
		Inherits EventArgs

		Friend EntityTypeValue As EntityType
		Friend EntityActionValue As EntityAction
		Friend EntityNameValue As String
		Friend IsDefaultValue As Boolean

		''' <summary>
		''' The defer argument is stored in IsDefaultValue, the field that both Defer and IsDefault
		''' read.
		''' </summary>
		Friend Sub New(ByVal type As EntityType, ByVal action As EntityAction, ByVal name As String, ByVal defer As Boolean)
			EntityTypeValue = type
			EntityActionValue = action
			EntityNameValue = name
			IsDefaultValue = defer
		End Sub

		Friend ReadOnly Property Type() As EntityType
			Get
				Return EntityTypeValue
			End Get
		End Property

		Friend ReadOnly Property Name() As String
			Get
				Return EntityNameValue
			End Get
		End Property

		''' <summary>
		''' The flag given as the fourth argument: the handler may put the work off.
		''' </summary>
		Friend ReadOnly Property Defer() As Boolean
			Get
				Return IsDefaultValue
			End Get
		End Property

		''' <summary>
		''' Assigning here also changes what Type returns, because both use EntityTypeValue.
		''' </summary>
		Friend Property Entity() As EntityType
			Get
				Return EntityTypeValue
			End Get
			Set(ByVal value As EntityType)
				EntityTypeValue = value
			End Set
		End Property

		Friend Property Action() As EntityAction
			Get
				Return EntityActionValue
			End Get
			Set(ByVal value As EntityAction)
				EntityActionValue = value
			End Set
		End Property

		Friend Property EntityName() As String
			Get
				Return EntityNameValue
			End Get
			Set(ByVal value As String)
				EntityNameValue = value
			End Set
		End Property

		Friend Property IsDefault() As Boolean
			Get
				Return IsDefaultValue
			End Get
			Set(ByVal value As Boolean)
				IsDefaultValue = value
			End Set
		End Property

		''' <summary>
		''' Each member has an explicit number, so the stored ordinal of a member does not depend on
		''' its position in the list.
		''' </summary>
		Public Enum EntityAction
			Added = 0
			Deleted = 1
			Changed = 2
			Renamed = 3
			Selected = 4
		End Enum

		Public Enum EntityType
			BuildOptions = 0
			DBServer = 1
			DBConnection = 2
			Table = 3
			ASPXFile = 4
			Menu = 5
			StartPage = 6
			PageBindings = 7
			PageLayout = 8
			Theme = 9
			All = 10
			Culture = 11
			SelectorControl = 12
		End Enum
	End Class
End Namespace
