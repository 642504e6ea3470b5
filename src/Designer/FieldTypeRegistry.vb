' Holds the designer's catalogue of column field types and what each one supports. String
' constants name each type and serve as keys. Three shared hashtables hold default sizes, .NET
' display formats and display labels, and they are filled the first time an instance is
' constructed, so a FieldTypeRegistry must be created before any of them is read. Predicates and
' option builders sort types into input, trim and letter-case groups. The two render methods read
' a column's stored function and type from a TableDefinition2, reduce the function text to one
' option value, build the matching options and pass them to HtmlControls.RenderSelectList with a
' tab index from ComputeTabIndex.
#Region " Imports "

Imports System.Runtime.InteropServices


#End Region

Namespace Designer
Partial Friend Class FieldTypeRegistry

#Region "Constants"

	''' <summary>
	''' Spacing between tab-index slots in ComputeTabIndex. Column 5 in slot 6 gets 6 * 400 + 5 =
	''' 2405. The case selector adds 200 to its slot-6 index, so it stays below slot 7 (2800 and up)
	''' only for column numbers under 200.
	''' </summary>
	Friend Const CodeMultiplier As Integer = 400

	''' <summary>
	''' These texts are both hashtable keys in the constructor and Select Case labels in the methods
	''' below, so renaming one changes every lookup keyed on it.
	''' </summary>
	Friend Const BinaryType As String = "Binary"
	Friend Const ImageType As String = "Image"
	Friend Const BooleanType As String = "Boolean"
	Friend Const CreditCardDateType As String = "Credit Card Date"
	Friend Const CreditCardNumberType As String = "Credit Card Number"
	Friend Const CountryType As String = "Country"
	Friend Const CurrencyType As String = "Currency"
	Friend Const DateType As String = "Date"
	Friend Const EmailType As String = "Email"
	Friend Const EmailAddressType As String = "EmailAddress"
	Friend Const FileType As String = "File"
	Friend Const IdType As String = "ID"
	Friend Const NumberType As String = "Number"
	Friend Const PasswordType As String = "Password"
	Friend Const PercentageType As String = "Percentage"
	Friend Const StringType As String = "String"
	Friend Const UniqueIdentifierType As String = "Unique Identifier"
	Friend Const UsaPhoneNumberType As String = "USA Phone Number"
	Friend Const UsaStateType As String = "USA State"
	Friend Const UsaZipCodeType As String = "USA Zip Code"
	Friend Const UserIdType As String = "User ID"
	Friend Const VeryLargeStringType As String = "Very Large String"
	Friend Const WebUrlType As String = "Web Url"
	Friend Const WorkflowIdType As String = "Workflow ID"

	''' <summary>
	''' Has the same text as StringType, so it selects the same entries in the shared tables.
	''' </summary>
	Friend Const DefaultStringType As String = "String"
	Friend Const EmptyValue As String = ""
	''' <summary>
	''' Option value written when trimming is turned off; RenderTrimSelector selects it when the
	''' stored function text contains NOTRIM.
	''' </summary>
	Friend Const NoTrimOption As String = "notrim"
	Friend Const EmptyFormat As String = ""
	''' <summary>
	''' Option values for the letter-case selector; GetCaseOptions offers lower, upper and title,
	''' plus an empty value labelled "None".
	''' </summary>
	Friend Const LowerOption As String = "lower"
	Friend Const UpperOption As String = "upper"
	Friend Const TitleOption As String = "title"
	Friend Const CapitalizeSentenceOption As String = "capitalize_sentence"
	Friend Const CreateDateColumn As String = "createdate"
	Friend Const UpdateDateColumn As String = "updatedate"
	Friend Const WildcardSelector As String = "*"

	Friend Const MaxItems As Integer = 100

#End Region

#Region " Enumerations "

	''' <summary>
	''' Multiplier for ComputeTabIndex; each slot owns a band of 400 tab indices.
	''' </summary>
	Private Enum ColumnSlot As Integer
		Slot1 = 1
		Slot2 = 2
		Slot3 = 3
		Slot4 = 4
		Slot5 = 5
		Slot6 = 6
		Slot7 = 7
		Slot8 = 8
		Slot9 = 9
		Slot10 = 10
		Slot11 = 11
		Slot12 = 12
		Slot13 = 13
		Slot14 = 14
		Slot15 = 15
		Slot16 = 16
	End Enum

	Friend Enum rowType As Integer
		NEW_ROW = 1
		ROW_IN_NEW_TABLE = 2
		ROW_EXISTING_TABLE = 3
	End Enum

#End Region

#Region " State "

	Friend DefaultState As Integer = 1
	Friend Const EmptyText As String = ""
	''' <summary>
	''' Maps a type key to its default size as text; an empty string means the type gets no size
	''' value.
	''' </summary>
	Friend Shared DefaultSizes As Hashtable
	''' <summary>
	''' Maps a type key to a .NET format string used to display values of that type.
	''' </summary>
	Friend Shared DisplayFormats As Hashtable

	''' <summary>
	''' Maps a type key to the label shown for it; most labels are the key itself.
	''' </summary>
	Friend Shared DisplayNames As Hashtable
	Friend Caption As String = ""

	Friend Const NoneHtml As String = "<i>None</i>"
	Friend Const NotApplicableHtml As String = "<i>N/A</i>"

#End Region

#Region " Constructors "

	''' <summary>
	''' Fills each shared table only while it is still Nothing, so the first instance pays the setup
	''' cost and later instances reuse the same tables. Each key is added once, because
	''' Hashtable.Add throws on a duplicate key.
	''' </summary>
	Friend Sub New()
		If IsNothing(DefaultSizes) Then
			DefaultSizes = New Hashtable			' HI: default insert just means default length
			DefaultSizes.Add(FieldTypeRegistry.NumberType, "")
			DefaultSizes.Add(FieldTypeRegistry.StringType, "40")
			DefaultSizes.Add(FieldTypeRegistry.DateType, "")
			DefaultSizes.Add(FieldTypeRegistry.UserIdType, "")
			DefaultSizes.Add(FieldTypeRegistry.IdType, "")
			DefaultSizes.Add(FieldTypeRegistry.CurrencyType, "28.10")
			DefaultSizes.Add(FieldTypeRegistry.EmailType, "40")
			DefaultSizes.Add(FieldTypeRegistry.CreditCardNumberType, "40")
			DefaultSizes.Add(FieldTypeRegistry.CreditCardDateType, "")
			DefaultSizes.Add(FieldTypeRegistry.WebUrlType, "500")
			DefaultSizes.Add(FieldTypeRegistry.PercentageType, "28.10")
			DefaultSizes.Add(FieldTypeRegistry.PasswordType, "25")
			DefaultSizes.Add(FieldTypeRegistry.BooleanType, "1")
			DefaultSizes.Add(FieldTypeRegistry.FileType, "500")
			DefaultSizes.Add(FieldTypeRegistry.WorkflowIdType, "")
			DefaultSizes.Add(FieldTypeRegistry.CountryType, "50")
			DefaultSizes.Add(FieldTypeRegistry.UsaStateType, "50")
			DefaultSizes.Add(FieldTypeRegistry.UsaPhoneNumberType, "25")
			DefaultSizes.Add(FieldTypeRegistry.VeryLargeStringType, "")
			DefaultSizes.Add(FieldTypeRegistry.UsaZipCodeType, "15")
			DefaultSizes.Add(FieldTypeRegistry.BinaryType, "") ' used only for "Add" page where binary column is hidden
			DefaultSizes.Add(FieldTypeRegistry.ImageType, "") ' used only for "Add" page where image column is hidden
			DefaultSizes.Add(FieldTypeRegistry.UniqueIdentifierType, "") ' used only for "Add" page where GUID column is hidden
		End If

		If IsNothing(DisplayFormats) Then
			DisplayFormats = New Hashtable
			' Number, ID and User ID all share NumberColumn's default format.
			DisplayFormats.Add(FieldTypeRegistry.NumberType, BaseClasses.Data.NumberColumn.DEFAULT_FORMAT)
			DisplayFormats.Add(FieldTypeRegistry.DateType, "G")	' standard date (long date, short time)
			DisplayFormats.Add(FieldTypeRegistry.StringType, FieldTypeRegistry.EmptyFormat)
			DisplayFormats.Add(FieldTypeRegistry.IdType, BaseClasses.Data.NumberColumn.DEFAULT_FORMAT)
			DisplayFormats.Add(FieldTypeRegistry.UserIdType, BaseClasses.Data.NumberColumn.DEFAULT_FORMAT)
			DisplayFormats.Add(FieldTypeRegistry.CurrencyType, FieldTypeRegistry.EmptyFormat)
			DisplayFormats.Add(FieldTypeRegistry.EmailType, FieldTypeRegistry.EmptyFormat)
			DisplayFormats.Add(FieldTypeRegistry.CreditCardNumberType, FieldTypeRegistry.EmptyFormat)
			' "d" is the .NET short date pattern, so only the date part is shown.
			DisplayFormats.Add(FieldTypeRegistry.CreditCardDateType, "d")
			DisplayFormats.Add(FieldTypeRegistry.WebUrlType, FieldTypeRegistry.EmptyFormat)
			' Shows up to ten decimals with trailing zeros dropped. The backslash escapes the
			' percent sign, so the value is not multiplied by 100: 12.5 displays as "12.5%".
			DisplayFormats.Add(FieldTypeRegistry.PercentageType, "0.##########\%")
			DisplayFormats.Add(FieldTypeRegistry.PasswordType, FieldTypeRegistry.EmptyFormat)
			DisplayFormats.Add(FieldTypeRegistry.BooleanType, FieldTypeRegistry.EmptyFormat)
			DisplayFormats.Add(FieldTypeRegistry.FileType, FieldTypeRegistry.EmptyFormat)
			DisplayFormats.Add(FieldTypeRegistry.CountryType, FieldTypeRegistry.EmptyFormat)
			DisplayFormats.Add(FieldTypeRegistry.UsaStateType, FieldTypeRegistry.EmptyFormat)
			DisplayFormats.Add(FieldTypeRegistry.UsaPhoneNumberType, FieldTypeRegistry.EmptyFormat)
			DisplayFormats.Add(FieldTypeRegistry.UsaZipCodeType, FieldTypeRegistry.EmptyFormat)
			DisplayFormats.Add(FieldTypeRegistry.VeryLargeStringType, FieldTypeRegistry.EmptyFormat)
			DisplayFormats.Add(FieldTypeRegistry.BinaryType, FieldTypeRegistry.EmptyFormat)
			DisplayFormats.Add(FieldTypeRegistry.ImageType, FieldTypeRegistry.EmptyFormat)
			DisplayFormats.Add(FieldTypeRegistry.UniqueIdentifierType, FieldTypeRegistry.EmptyFormat)
		End If

		If IsNothing(DisplayNames) Then
			DisplayNames = New Hashtable
			' Every type constant listed here maps to a label, and most map to their own text.
			' Email, Credit Card Date, Unique Identifier, the U.S. types and Web Url get longer or
			' friendlier labels.
			DisplayNames.Add(FieldTypeRegistry.BinaryType, FieldTypeRegistry.BinaryType)
			DisplayNames.Add(FieldTypeRegistry.ImageType, FieldTypeRegistry.ImageType)
			DisplayNames.Add(FieldTypeRegistry.BooleanType, FieldTypeRegistry.BooleanType)
			DisplayNames.Add(FieldTypeRegistry.CreditCardDateType, "Credit Card Expiration Date")
			DisplayNames.Add(FieldTypeRegistry.CreditCardNumberType, FieldTypeRegistry.CreditCardNumberType)
			DisplayNames.Add(FieldTypeRegistry.CountryType, FieldTypeRegistry.CountryType)
			DisplayNames.Add(FieldTypeRegistry.CurrencyType, FieldTypeRegistry.CurrencyType)
			DisplayNames.Add(FieldTypeRegistry.DateType, FieldTypeRegistry.DateType)
			DisplayNames.Add(FieldTypeRegistry.EmailType, "Email Address")
			DisplayNames.Add(FieldTypeRegistry.FileType, FieldTypeRegistry.FileType)
			DisplayNames.Add(FieldTypeRegistry.IdType, FieldTypeRegistry.IdType)
			DisplayNames.Add(FieldTypeRegistry.NumberType, FieldTypeRegistry.NumberType)
			DisplayNames.Add(FieldTypeRegistry.PasswordType, FieldTypeRegistry.PasswordType)
			DisplayNames.Add(FieldTypeRegistry.PercentageType, FieldTypeRegistry.PercentageType)
			DisplayNames.Add(FieldTypeRegistry.StringType, FieldTypeRegistry.StringType)
			DisplayNames.Add(FieldTypeRegistry.UniqueIdentifierType, "Unique Identifier (GUID)")
			DisplayNames.Add(FieldTypeRegistry.UsaPhoneNumberType, "U.S. Phone Number")
			DisplayNames.Add(FieldTypeRegistry.UsaStateType, "U.S. State")
			DisplayNames.Add(FieldTypeRegistry.UsaZipCodeType, "U.S. ZIP Code")
			DisplayNames.Add(FieldTypeRegistry.UserIdType, FieldTypeRegistry.UserIdType)
			DisplayNames.Add(FieldTypeRegistry.VeryLargeStringType, FieldTypeRegistry.VeryLargeStringType)
			DisplayNames.Add(FieldTypeRegistry.WebUrlType, "URL")
			DisplayNames.Add(FieldTypeRegistry.WorkflowIdType, FieldTypeRegistry.WorkflowIdType)
		End If

	End Sub


	''' <summary>
	''' Tab index = slot * CodeMultiplier + column; for example column 3 in Slot6 gives 2403. The
	''' result is returned as Object, and callers convert it with CInt.
	''' </summary>
	Private Function ComputeTabIndex(ByVal column As Integer, ByVal slot As ColumnSlot) As Object
		Return (CType(slot, Integer) * CodeMultiplier) + column
	End Function

#End Region


	''' <summary>
	''' True for thirteen types: Credit Card Number, Country, Currency, Email, File, Number,
	''' Password, Percentage, String and the four U.S. or URL types. Boolean, Date, the ID types and
	''' the binary kinds fall to Case Else.
	''' </summary>
	Friend Shared Function IsInputType(ByVal colType As String) As Boolean
		Select Case colType
			' Booleans don't need a function.  :-)  I think this may be due to the underlying 
			' radio buttonlist control type that generates the error if it's selected.  
			' We "solved" the problem originally, by not including a function to select, so
			' this should apply to all list-ish field types.
			Case FieldTypeRegistry.CreditCardNumberType, FieldTypeRegistry.CountryType, FieldTypeRegistry.CurrencyType, FieldTypeRegistry.EmailType, FieldTypeRegistry.FileType, FieldTypeRegistry.NumberType, FieldTypeRegistry.PasswordType, FieldTypeRegistry.PercentageType, FieldTypeRegistry.StringType, FieldTypeRegistry.UsaPhoneNumberType, FieldTypeRegistry.UsaStateType, FieldTypeRegistry.UsaZipCodeType, FieldTypeRegistry.WebUrlType
				Return True

			' Unknown names and Nothing also end up here, since neither matches any non-empty
			' constant.
			Case Else
				Return False
		End Select
	End Function


#Region " Show Field Data Type Functions in Designer "

	''' <summary>
	''' The result comes entirely from HasCaseOptions for the given column definition.
	''' </summary>
	Friend Shared Function IsCaseApplicable(ByVal column As GalvaVik.Designer.Schema.ColumnDefinition) As Boolean
		Return HasCaseOptions(column)
	End Function

	''' <summary>
	''' True for seventeen types: every type except Binary, Image, Boolean, ID, User ID and Workflow
	''' ID. This set is wider than the one for which GetTrimOptions returns options; Date, for
	''' example, is True here but gets an empty list there.
	''' </summary>
	Friend Shared Function SupportsTrimming(ByVal colType As String) As Boolean
		Select Case colType
			' Strings and Numbers don't need a function as they both start with a default value.
			' Booleans don't need a function.  :-)  I think this may be due to the underlying
			' radio buttonlist control type that generates the error if it's selected.
			' We "solved" the problem originally, by not including a function to select, so
			' this should apply to all list-ish field types.
			Case FieldTypeRegistry.CreditCardDateType, FieldTypeRegistry.CreditCardNumberType, FieldTypeRegistry.CountryType, FieldTypeRegistry.CurrencyType, FieldTypeRegistry.DateType, FieldTypeRegistry.EmailType, FieldTypeRegistry.FileType, FieldTypeRegistry.NumberType, FieldTypeRegistry.PasswordType, FieldTypeRegistry.PercentageType, FieldTypeRegistry.StringType, FieldTypeRegistry.UniqueIdentifierType, FieldTypeRegistry.UsaPhoneNumberType, FieldTypeRegistry.UsaStateType, FieldTypeRegistry.UsaZipCodeType, FieldTypeRegistry.VeryLargeStringType, FieldTypeRegistry.WebUrlType
				Return True

			Case Else
				Return False
		End Select
	End Function

	''' <summary>
	''' Appends a SelectOption whose value is the type key and whose label is looked up in
	''' DisplayNames, so the constructor must have filled that table first. list is late-bound and
	''' only needs an Add method; the function returns True in every case.
	''' </summary>
	Private Function AddDisplayOption(ByVal list As Object, ByVal dotNetType As Object, ByVal string2 As Object) As Boolean
		Dim suffix As String
		list.Add(New SelectOption(dotNetType, DisplayNames(dotNetType) & suffix))
		Return True
	End Function


	' NOTE TO DEVELOPER: If you add data types to this list, you will need to check
	' for how this will effect the Search page, add page, and edit pages.
	' The code generator uses this function to show where and how to add things in the
	' field HTML generation method "showFieldStringWEB".
	Friend Shared Function GetTrimOptions(ByVal dotNetType As String) As ArrayList

		' Returns either two options or none. Ten types get options: Boolean, Country, Email,
		' File, Password, String, U.S. Phone, State and Zip, and Web Url. Any other type name
		' leaves the flag False and produces an empty list, which callers treat as "render
		' nothing".
		Dim arrayTrimOptions As New ArrayList(2)
		Dim addTrimOptions As Boolean = False

		' Types with no Case here, such as EmailAddress, keep the initial False.
		Select Case dotNetType
			Case FieldTypeRegistry.BinaryType
				addTrimOptions = False

			Case FieldTypeRegistry.ImageType
				addTrimOptions = False

			Case FieldTypeRegistry.BooleanType
				addTrimOptions = True

			Case FieldTypeRegistry.CreditCardDateType
				addTrimOptions = False

			Case FieldTypeRegistry.CreditCardNumberType
				addTrimOptions = False

			Case FieldTypeRegistry.CountryType
				addTrimOptions = True

			Case FieldTypeRegistry.CurrencyType
				addTrimOptions = False

			Case FieldTypeRegistry.DateType
				addTrimOptions = False

			Case FieldTypeRegistry.EmailType
				addTrimOptions = True

			Case FieldTypeRegistry.FileType
				addTrimOptions = True

			Case FieldTypeRegistry.IdType
				addTrimOptions = False

			Case FieldTypeRegistry.NumberType
				addTrimOptions = False

			Case FieldTypeRegistry.PasswordType
				addTrimOptions = True

			Case FieldTypeRegistry.PercentageType
				addTrimOptions = False

			Case FieldTypeRegistry.StringType
				addTrimOptions = True

			Case FieldTypeRegistry.UniqueIdentifierType
				addTrimOptions = False

			Case FieldTypeRegistry.UsaPhoneNumberType
				addTrimOptions = True

			Case FieldTypeRegistry.UsaStateType
				addTrimOptions = True

			Case FieldTypeRegistry.UsaZipCodeType
				addTrimOptions = True

			Case FieldTypeRegistry.UserIdType
				addTrimOptions = False

			Case FieldTypeRegistry.VeryLargeStringType
				addTrimOptions = False

			Case FieldTypeRegistry.WebUrlType
				addTrimOptions = True

			Case FieldTypeRegistry.WorkflowIdType
				addTrimOptions = False

		End Select
		' Order matters: "Yes" (value "trim") is listed first and "No" (NoTrimOption) second.
		If addTrimOptions Then
			arrayTrimOptions.Add(New SelectOption("trim", "Yes"))
			arrayTrimOptions.Add(New SelectOption(FieldTypeRegistry.NoTrimOption, "No"))
		End If
		' Otherwise, return empty array list

		Return arrayTrimOptions

	End Function


	' The code generator uses this function to show where and how to add things in the
	' field's HTML generation method "showFieldStringWEB".
	Private Function RenderTrimSelector(ByVal column As Integer, ByVal info As TableDefinition2, ByVal enabledFlag As HtmlControls.controlState) As Object
		' The control name is the FUNCTION_ tag name plus the column number, so every column posts
		' its own field.
		Dim functionColumnName As String = TableDefinition2.GetColumnTagName(TableDefinition2.columnTags.FUNCTION_) & CStr(column)

		' GetColumnValue must return a string here, because ToUpper is called on it without a
		' check.
		Dim sFunctionName As String = info.GetColumnValue(column, TableDefinition2.columnTags.FUNCTION_)
		Dim dotNetType As String = info.GetColumnValue(column, TableDefinition2.columnTags.TYPE)
		' Shares slot 6 with the case selector, which adds 200; for column 3 this one gets 2403
		' and the case selector 2603, so trim comes first in the tab order.
		Dim tabIndex As Integer = CInt(ComputeTabIndex(column, ColumnSlot.Slot6))

		' Get Function name
		If sFunctionName.ToUpper(System.Globalization.CultureInfo.InvariantCulture).IndexOf("NOTRIM", System.StringComparison.InvariantCulture) >= 0 Then
			' The match is case-insensitive and anywhere in the text, so any stored function
			' containing "notrim" selects the No option; everything else selects the empty value.
			sFunctionName = NoTrimOption
		Else
			sFunctionName = EmptyValue
		End If

		' Eliminate disabled field if set to default
		If sFunctionName <> EmptyValue _
			OrElse enabledFlag = HtmlControls.controlState.ENABLED _
			OrElse enabledFlag = HtmlControls.controlState.DISABLED Then
			' The selector is drawn when a no-trim setting exists or the control is enabled or
			' disabled. Other control states with no setting take the default path below.
			Dim arrTrimOptions As ArrayList = GetTrimOptions(dotNetType)

			If arrTrimOptions.Count > 0 Then
				' The ArrayList is turned into a SelectOption array for RenderSelectList, and the
				' tab index is passed as a TABINDEX attribute string.
				Return HtmlControls.RenderSelectList(sFunctionName, functionColumnName, 1, False, CType(arrTrimOptions.ToArray(GetType(SelectOption)), SelectOption()), "TABINDEX=" & CStr(tabIndex), enabledFlag)
			Else
				' Types without trim options produce an empty string rather than an empty select.
				Return ""
			End If
		End If
		' Otherwise, default, so return default value
	End Function


	''' <summary>
	''' Uses the same ten-type choice as GetTrimOptions. Qualifying types get four options in a
	''' fixed order, and all other types get an empty list.
	''' </summary>
	Friend Shared Function GetCaseOptions(ByVal sColType As String) As ArrayList

		Dim sDefault As String
		Dim arrFaultOptions As New ArrayList(5)
		Dim addTrimOptions As Boolean = False

		' Names not matched here keep addTrimOptions False and return the empty list.
		Select Case sColType
			Case FieldTypeRegistry.BinaryType
				addTrimOptions = False
			Case FieldTypeRegistry.ImageType
				addTrimOptions = False
			Case FieldTypeRegistry.BooleanType
				addTrimOptions = True
			Case FieldTypeRegistry.CreditCardDateType
				addTrimOptions = False
			Case FieldTypeRegistry.CreditCardNumberType
				addTrimOptions = False
			Case FieldTypeRegistry.CountryType
				addTrimOptions = True
			Case FieldTypeRegistry.CurrencyType
				addTrimOptions = False
			Case FieldTypeRegistry.DateType
				addTrimOptions = False
			Case FieldTypeRegistry.EmailType
				addTrimOptions = True
			Case FieldTypeRegistry.FileType
				addTrimOptions = True
			Case FieldTypeRegistry.IdType
				addTrimOptions = False
			Case FieldTypeRegistry.NumberType
				addTrimOptions = False
			Case FieldTypeRegistry.PasswordType
				addTrimOptions = True
			Case FieldTypeRegistry.PercentageType
				addTrimOptions = False
			Case FieldTypeRegistry.StringType
				addTrimOptions = True
			Case FieldTypeRegistry.UniqueIdentifierType
				addTrimOptions = False
			Case FieldTypeRegistry.UsaPhoneNumberType
				addTrimOptions = True
			Case FieldTypeRegistry.UsaStateType
				addTrimOptions = True
			Case FieldTypeRegistry.UsaZipCodeType
				addTrimOptions = True
			Case FieldTypeRegistry.UserIdType
				addTrimOptions = False
			Case FieldTypeRegistry.VeryLargeStringType
				addTrimOptions = False
			Case FieldTypeRegistry.WebUrlType
				addTrimOptions = True
			Case FieldTypeRegistry.WorkflowIdType
				addTrimOptions = False
		End Select

		' Inside this branch addTrimOptions is True, so every one of the four values below is
		' added.
		If addTrimOptions Then
			Dim sDefaults() As String
			' ReDim with upper bound 3 gives four elements, indexes 0 to 3.
			ReDim sDefaults(3)
			sDefaults(0) = FieldTypeRegistry.EmptyValue
			sDefaults(1) = FieldTypeRegistry.LowerOption
			sDefaults(2) = FieldTypeRegistry.UpperOption
			sDefaults(3) = FieldTypeRegistry.TitleOption

			' The loop order sets the option order: None, lowercase, uppercase, then title case.
			For Each sDefault In sDefaults
				Dim defaultDisabled As Boolean = False
				Dim sRealDescription As String
				Select Case sDefault
					Case FieldTypeRegistry.EmptyValue
						defaultDisabled = Not addTrimOptions
						sRealDescription = "None"
					Case FieldTypeRegistry.LowerOption
						defaultDisabled = Not addTrimOptions
						sRealDescription = "all lowercase"
					Case FieldTypeRegistry.UpperOption
						defaultDisabled = Not addTrimOptions
						sRealDescription = "ALL UPPERCASE"
					Case FieldTypeRegistry.TitleOption
						defaultDisabled = Not addTrimOptions
						sRealDescription = "Capitalize All Words"
					Case Else
						sRealDescription = "ERROR!!!!!!!!"
				End Select

				If Not defaultDisabled Then
					' The option value is the stored setting (for example "lower"), and
					' sRealDescription is the text the user sees.
					arrFaultOptions.Add(New SelectOption(sDefault, sRealDescription))
				End If
			Next
		End If

		' Holds four items when the type qualifies and none otherwise.
		Return arrFaultOptions
	End Function


	' The code generator uses this function to show where and how to add things in the
	' field's HTML generation method "showFieldStringWEB".
	Private Function RenderCaseSelector(ByVal column As Integer, ByVal databaseContext As TableDefinition2, ByVal enabledFlag As HtmlControls.controlState) As Object

		' Works like RenderTrimSelector but for letter case. The stored function text is reduced
		' to one option value, and the list comes from GetCaseOptions. The tab index is the slot-6
		' index plus 200, so column 3 gets 2603.
		Dim functionColumnName As String = TableDefinition2.GetColumnTagName(TableDefinition2.columnTags.FUNCTION_) & CStr(column)

		Dim s As String = databaseContext.GetColumnValue(column, TableDefinition2.columnTags.FUNCTION_)
		' The TYPE value is the type key, the same text as the constants above, so it can be
		' passed straight to GetCaseOptions.
		Dim columnType As String = databaseContext.GetColumnValue(column, TableDefinition2.columnTags.TYPE)

		' columnType is TypeDescription, not label
		Dim tabIndex As Integer = CInt(ComputeTabIndex(column, ColumnSlot.Slot6) + 200.0)

		' Get Function name
		If s.ToUpper(System.Globalization.CultureInfo.InvariantCulture).IndexOf("LOWER", System.StringComparison.InvariantCulture) >= 0 Then
			' The tests run in order and the first match wins. A value containing both UPPER and
			' TITLE becomes "upper", and LOWER is checked before all the others.
			s = FieldTypeRegistry.LowerOption
		ElseIf s.ToUpper(System.Globalization.CultureInfo.InvariantCulture).IndexOf("UPPER", System.StringComparison.InvariantCulture) >= 0 Then
			s = FieldTypeRegistry.UpperOption
		ElseIf s.ToUpper(System.Globalization.CultureInfo.InvariantCulture).IndexOf("CAPITALIZE_ALL", System.StringComparison.InvariantCulture) >= 0 Then
			s = "capitalize_all"
		ElseIf s.ToUpper(System.Globalization.CultureInfo.InvariantCulture).IndexOf("CAPITALIZE_SENTENCE", System.StringComparison.InvariantCulture) >= 0 Then
			s = FieldTypeRegistry.CapitalizeSentenceOption
		ElseIf s.ToUpper(System.Globalization.CultureInfo.InvariantCulture).IndexOf("TITLE", System.StringComparison.InvariantCulture) >= 0 Then
			s = FieldTypeRegistry.TitleOption
		ElseIf s.ToUpper(System.Globalization.CultureInfo.InvariantCulture).IndexOf("NONE", System.StringComparison.InvariantCulture) >= 0 Then
			' NONE and unmatched text both end as the empty value, which selects the "None"
			' option.
			s = FieldTypeRegistry.EmptyValue
		Else
			s = FieldTypeRegistry.EmptyValue
		End If

		' Show only enabled non-default functions and also enabled (but disabled)
		If Not (s = FieldTypeRegistry.EmptyValue) OrElse enabledFlag = HtmlControls.controlState.ENABLED OrElse enabledFlag = HtmlControls.controlState.DISABLED Then
			' Reached when a non-empty case setting exists or the control is enabled or disabled.
			Dim arrFunctionOptions As ArrayList = GetCaseOptions(columnType)
			' Types without case options render nothing.
			If arrFunctionOptions.Count = 0 Then Return ""

			' The reduced value s is passed as the selected option, and the column's FUNCTION_
			' name is used as the control name.
			Return HtmlControls.RenderSelectList(s, functionColumnName, 1, False, CType(arrFunctionOptions.ToArray(GetType(SelectOption)), SelectOption()), "TABINDEX=" & CStr(tabIndex), enabledFlag)
		End If

		' Otherwise, default, so return default value
	End Function


#End Region

End Class
End Namespace
