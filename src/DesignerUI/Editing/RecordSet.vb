' Keeps the list of panel records for one page file, together with two hashtables of counts, and
' passes mutating calls through CheckCallAllowed. Records are found by table alias, removed by
' name through FieldLookup, and read by position through RecordItem.RecordAt. Alias counts are
' read by upper-casing the key. Initializing starts True and can only be switched off.
Namespace DesignerUI.Editing

	Partial Friend Class RecordSet

#Region "Member Variables"

		'=========================
		' Fields
		'=========================

		Friend RecordList As New ArrayList(3)
		''' <summary>
		''' Starts True, so CheckCallAllowed shows no warning until Initializing has been set to
		''' False.
		''' </summary>
		Friend InitializingState As Boolean = True
		Friend AliasIndex As New Hashtable(100)
		Friend FieldIndex As New Hashtable(100)
		Friend FilePathValue As String
		Friend Shared TestMode As Boolean = False
		Friend Shared CallErrorDismissed As Boolean = False

#End Region

#Region "Constructors"

		'=========================
		' Constructors
		'=========================

		Friend Sub New(ByVal fullFilePath As String)
			MyBase.New()
			Me.FilePathValue = fullFilePath
		End Sub 'New

#End Region

#Region "Properties"

		'=========================
		' Properties
		'=========================

		''' <summary>
		''' Return the number of tables defined in the authority.
		''' </summary>
		Friend ReadOnly Property TableCount() As Integer
			Get
				Return Me.RecordList.Count
			End Get
		End Property 'TableCount

#End Region

#Region "Public Methods"

		Friend Function CheckCallAllowed(ByVal functionName As String) As Boolean
			' The warning shows only when test mode is off, no earlier warning was cancelled and
			' initialization has ended. Pressing Cancel sets the shared flag, which silences the
			' warning for every instance from then on. Either way the function returns True, so
			' callers that return on False always carry on.
			If Not (TestMode OrElse CallErrorDismissed OrElse Me.InitializingState) Then
				If MessageBox.Show("You cannot and should not call the " & functionName & " function/property from your area of code.", "Invalid Function Call", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then
					CallErrorDismissed = True
				End If
			End If
			' Return True to indicate that it's OK
			Return True
		End Function 'CheckCallAllowed

		''' <summary>
		''' Returns whether the page is currently being initialized or not.
		''' </summary>
		Friend Property Initializing() As Boolean
			Get
				Return Me.InitializingState
			End Get
			Set(ByVal Value As Boolean)
				If (Not Me.CheckCallAllowed("Set Initializing")) Then
					Return
				End If
				If ((Me.InitializingState) AndAlso (Not Value)) Then
					Me.InitializingState = Value
				End If
			End Set
		End Property 'Initializing		

		''' <summary>
		''' Removes the first record whose TableAlias equals the name; an unknown name changes
		''' nothing.
		''' </summary>
		Friend Sub FieldLookup(ByVal recordName As String)
			If Not Me.CheckCallAllowed("RemoveRecord") Then Return
			Dim record As QueryPanel = Me.FindByName(recordName)
			If Not IsNothing(record) Then
				RecordList.Remove(record)
			End If
		End Sub 'FieldLookup

		''' <summary>
		''' Return the record whose table alias equals the given argument.
		''' </summary>
		Friend Function FindByName(ByVal recordName As String) As QueryPanel
			Dim table As QueryPanel
			' Each element is read as a QueryPanel, so the list must hold only that type.
			For Each table In RecordList
				If table.TableAlias = recordName Then Return table
			Next
			Return Nothing
		End Function 'FindByName

		Friend Function RecordAt(ByVal position As Long) As QueryPanel
			' A position past the end yields Nothing; otherwise the element is cast first to
			' RecordItem and then to QueryPanel.
			Return CType(RecordItem.RecordAt(Me.RecordList, position), QueryPanel)
		End Function 'RecordAt

		Friend Function GetFilterButtonName(ByVal uniqueId As String) As String
			' Example: the id "7" is passed to NormalizeName as "7FilterButton".
			Return Me.NormalizeName(uniqueId & "FilterButton")
		End Function 'GetFilterButtonName

		Friend Property BindingTableIDs() As Hashtable
			Get
				Return Me.AliasIndex
			End Get
			Set(ByVal Value As Hashtable)
				' Replacing the table also changes what GetAliasCount and HasAlias read.
				Me.AliasIndex = Value
			End Set
		End Property 'BindingTableIDs

		Private ReadOnly Property BindingPrimaryKey() As Hashtable
			Get
				Return Me.FieldIndex
			End Get
		End Property 'BindingPrimaryKey

		Friend ReadOnly Property PageName() As String
			Get
				Return Me.FilePathValue
			End Get
		End Property

		Friend Sub RemoveMatching(ByVal value As String, ByVal navNameRegex As System.Text.RegularExpressions.Regex, ByVal groupName As String)
			' Values shorter than 11 characters are skipped without being matched.
			If value.Length < 11 Then
				Return
			End If

			Dim nameMatch As System.Text.RegularExpressions.Match
			nameMatch = navNameRegex.Match(value)
			If nameMatch.Success Then
				' Takes the first capture of the named group and passes that value on with False.
				Dim tableValue As String = nameMatch.Groups(groupName).Captures(0).Value
				Me.IncrementCountOfValue(tableValue, False)
			End If
		End Sub

		Friend Function HasAlias(ByVal value As String) As Boolean
			Return GetAliasCount(value) > 0
		End Function
		Friend Function GetAliasCount(ByVal value As String) As Integer
			' Keys are upper-cased with the invariant culture, so "orders" finds an entry stored
			' as "ORDERS". Counts must therefore be stored under upper-case keys to be found, and
			' a missing key gives 0.
			Dim upperValue As String = value.ToUpper(Globalization.CultureInfo.InvariantCulture)
			If Me.AliasIndex.ContainsKey(upperValue) Then
				Return CInt(Me.AliasIndex.Item(upperValue))
			Else
				Return 0
			End If
		End Function

		Friend Function GetRecords() As ArrayList
			' Returns the list itself, so changes made through it alter this set and TableCount.
			Return Me.RecordList
		End Function

#End Region

	End Class

End Namespace
