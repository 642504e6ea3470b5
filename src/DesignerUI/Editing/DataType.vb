' Holds one editable record tied to an editor item, with its name, its position and the flags that
' decide whether it must be inserted. A subclass adds a table alias and field name. The
' constructor copies the starting index into OriginalIndex and records whether an item was
' supplied. MarkAsNew raises the created, forced-binding and moved flags together, and
' ShouldInsert reads those flags before falling back to the action type. Most setters first call
' CheckCallAllowed and do nothing when it returns False, while Owner and Item are assigned
' directly.
Namespace DesignerUI.Editing
	Partial Friend Class RecordItem

#Region "Member Variables"

		'=========================
		' Fields
		'=========================

		Friend InitializingFlag As Boolean
		Friend OwnerValue As QueryPanel
		Friend NameValue As String
		Friend WasCreated As Boolean
		Friend ForceBindingFlag As Boolean = False
		Friend BoundItemValue As HtmlEditor.EditorItem
		Friend IndexValue As Long
		Friend OriginalIndexValue As Long
		Friend ChangedFlag As Boolean
		Friend WasShownFlag As Boolean
		Friend Shared DebugTracing As Boolean = False

#End Region

#Region "Constructors"

		Protected Sub New(ByVal name As String, ByRef item As HtmlEditor.EditorItem, ByVal index As Long)
			MyBase.New()
			' The current flag is saved and restored in Finally, so Initializing is True only
			' while the fields are assigned, and the earlier value returns even if an assignment
			' throws.
			Dim localInitializing As Boolean = Me.InitializingFlag
			Try
				Me.InitializingFlag = True
				Me.NameValue = name
				Me.BoundItemValue = item
				Me.IndexValue = index
				' A record built with Nothing as its item starts as not shown, and any supplied
				' item marks it shown.
				Me.WasShownFlag = Not IsNothing(item)
				Me.ChangedFlag = False

				' OriginalIndex keeps the starting position, while Index may later change through
				' its setter.
				Me.OriginalIndexValue = index
				Me.OwnerValue = Nothing
			Finally
				Me.InitializingFlag = localInitializing
			End Try
		End Sub 'New

#End Region

#Region "Properties"

		'=========================
		' Properties
		'=========================

		Friend Property Initializing() As Boolean
			Get
				Return Me.InitializingFlag
			End Get
			Set(ByVal Value As Boolean)
				If (Not Me.CheckCallAllowed("Set Initializing")) Then
					Return
				End If
				' Only a change from True to False is applied. Setting True, or setting False when
				' already False, leaves the flag as it is, so initialization can end through this
				' property but never restart.
				If ((Me.InitializingFlag) AndAlso (Not Value)) Then
					Me.InitializingFlag = Value
				End If
			End Set
		End Property 'Initializing		

		''' <summary>
		''' Sets the flag that Moved reports; MarkAsNew passes True here.
		''' </summary>
		Friend Sub BoundItem(ByVal value As Boolean)
			Me.ChangedFlag = value
		End Sub

		Friend Overridable Function CanEdit() As Boolean
			Return True
		End Function 'CanEdit

		Friend Property Owner() As QueryPanel
			Get
				Return Me.OwnerValue
			End Get
			Set(ByVal Value As QueryPanel)
				Me.OwnerValue = Value
			End Set
		End Property 'Owner


		Friend Property Name() As String
			Get
				Return Me.NameValue
			End Get
			Set(ByVal Value As String)
				If (Not Me.CheckCallAllowed("Set Name")) Then
					Return
				End If
				Me.NameValue = Value
			End Set
		End Property 'Name

		''' <summary>
		''' Reports WasCreated, which in this class only MarkAsNew sets, and not ChangedFlag.
		''' </summary>
		Friend ReadOnly Property Changed() As Boolean
			Get
				Return Me.WasCreated
			End Get
		End Property 'Changed

		Friend Overridable Function IsReadOnly() As Boolean
			Return False
		End Function 'IsReadOnly

		Friend Overridable Function HasChanges() As Boolean
			Return False
		End Function 'HasChanges

		Friend Overridable Function IsSystemRecord() As Boolean
			Return False
		End Function

		Friend Sub MarkAsNew()
			' Uses the same save-and-restore as the constructor, so the three steps below run with
			' Initializing True and the earlier state returns afterwards.
			Dim localInitializing As Boolean = Me.InitializingFlag
			Try
				Me.InitializingFlag = True
				Me.WasCreated = True
				' This goes through the ForceBinding setter, so it takes effect only when
				' CheckCallAllowed accepts it. When it does, ShouldInsert then returns True,
				' because Moved is set on the next line.
				Me.ForceBinding = True
				Me.BoundItem(True)
			Finally
				Me.InitializingFlag = localInitializing
			End Try
		End Sub 'MarkAsNew

		Friend Property ForceBinding() As Boolean
			Get
				Return Me.ForceBindingFlag
			End Get
			Set(ByVal Value As Boolean)
				If (Not Me.CheckCallAllowed("Set ForceBinding")) Then
					Return
				End If
				Me.ForceBindingFlag = Value
			End Set
		End Property 'ForceBinding

		Friend Property Item() As HtmlEditor.EditorItem
			Get
				Return Me.BoundItemValue
			End Get
			Set(ByVal Value As HtmlEditor.EditorItem)
				Me.BoundItemValue = Value
			End Set
		End Property 'Item


		Friend Property Index() As Long
			Get
				Return Me.IndexValue
			End Get
			Set(ByVal Value As Long)
				If (Not Me.CheckCallAllowed("Set Index")) Then
					Return
				End If
				Me.IndexValue = Value
			End Set
		End Property 'Index

		Friend Property OriginalIndex() As Long
			Get
				Return Me.OriginalIndexValue
			End Get
			Set(ByVal Value As Long)
				If (Not Me.CheckCallAllowed("Set OriginalIndex")) Then
					Return
				End If
				Me.OriginalIndexValue = Value
			End Set
		End Property 'OriginalIndex

		Friend ReadOnly Property Moved() As Boolean
			Get
				Return Me.ChangedFlag
			End Get
		End Property 'Moved

		Friend Property WasOriginallyShown() As Boolean
			Get
				Return Me.WasShownFlag
			End Get
			Set(ByVal Value As Boolean)
				If (Not Me.CheckCallAllowed("Set WasOriginallyShown")) Then
					Return
				End If
				Me.WasShownFlag = Value
			End Set
		End Property 'WasOriginallyShown

#End Region

#Region "Static Methods"

		''' <summary>
		''' Any position at or past the end gives Nothing; for example, position 5 in a 5-element
		''' list. CInt is reached only for positions below Count, so it cannot overflow. A negative
		''' position goes on to the ArrayList indexer, which throws. Each element must cast to
		''' RecordItem.
		''' </summary>
		Friend Shared Function RecordAt(ByVal tables As ArrayList, ByVal position As Long) As RecordItem

			If (position >= tables.Count) Then Return Nothing

			Return CType(tables.Item(CInt(position)), RecordItem)
		End Function 'RecordAt


		Private Overloads Sub SwapIndices(ByVal first As Integer, ByVal second As Integer)
			Dim dummy As Integer = 0
			first = -1
			second = -1
		End Sub

#End Region

#Region "Public Methods"

		Friend Function ShouldInsert() As Boolean
			' A forced, moved record is inserted whatever its action type. Otherwise only Create
			' yields True, and None or any other value falls through to False.
			If Me.ForceBinding AndAlso Me.Moved Then
				Return True
			End If

			Select Case Me.GetActionType()
				Case ActionType.Create
					Return True
				Case ActionType.Delete
					Return False
				Case ActionType.Move
					Return False
			End Select
			Return False
		End Function
#End Region

		Friend Enum ActionType
			None = 0
			Create = 1
			Delete = 2
			Move = 3
		End Enum 'ActionType
	End Class

	Partial Friend Class FieldRecord
		Inherits RecordItem

#Region "Member Variables"

		Friend TableAliasValue As String
		Friend FieldNameValue As String

#End Region

#Region "Constructors"

		Friend Sub New(ByVal name As String, ByRef item As HtmlEditor.EditorItem, ByVal index As Long)
			MyBase.New(name, item, index)
		End Sub 'New

#End Region

#Region "Properties"

		Friend Property TableAlias() As String
			Get
				Return Me.TableAliasValue
			End Get
			Set(ByVal Value As String)
				If (Not Me.CheckCallAllowed("Set TableAlias")) Then
					Return
				End If
				Me.TableAliasValue = Value
			End Set
		End Property 'TableAlias

		Friend Property FieldName() As String
			Get
				Return Me.FieldNameValue
			End Get
			Set(ByVal Value As String)
				If (Not Me.CheckCallAllowed("Set FieldName")) Then
					Return
				End If
				Me.FieldNameValue = Value
			End Set
		End Property 'FieldName

#End Region

#Region "Static Methods"
		''' <summary>
		''' Returns the first record that matches both alias and field name, or Nothing. The loop
		''' variable is typed FieldRecord, so any other element type in the list raises an
		''' InvalidCastException. In VB string comparison a Nothing value equals an empty string.
		''' </summary>
		Friend Shared Function FindField(ByVal items As ArrayList, ByVal searchAlias As String, ByVal searchField As String) As FieldRecord
			For Each record As FieldRecord In items
				If record.TableAlias = searchAlias AndAlso record.FieldName = searchField Then Return record
			Next
			Return Nothing
		End Function 'FindField
#End Region

	End Class

End Namespace
