' Lets the user choose how records are selected. InitializeBindings restores the data source kind
' and argument from the owner. The select-records radio rebuilds a query-string parameter box with
' an Add button, and that button makes the typed text the URL source. Each where clause of Query
' gets a row with a Remove button whose name ends in the clause position, and GetIndex reads that
' position back. Both the Add button and a removal rebuild the rows through PopulateFields, then
' run ConfigureUI, which reads the ClauseList that PopulateFields refills. CheckDBDup and
' GetAssociatedTableFromCD check connections and filter attribute groups by table.
#Region " Imports "

Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports BaseClasses.Configuration
Imports BaseClasses.Utils
Imports GalvaVik.Designer

#End Region

Namespace DesignerUI

#Region " DataBindingEditor Class "

	Partial Class DataBindingEditor

		Inherits ComponentEditorPanel

#Region "Constants and fields"

		Friend Const ParentIdFieldName As String = "ParentIdField"
		Friend Const PleaseSelectText As String = "<Please Select>"
		Friend Const EditRecordValue As String = "EditRecord"
		Friend Const UrlValue As String = "URL"
		Friend Const ParentForeignKeyInternal As String = "InternalUse:ParentFK"
		Friend Const ParentControlNameKey As String = "ParentControlName"
		Friend Const ConstantValue As String = "Constant"
		Friend Const QueryStringValue As String = "QueryString"
		Friend Const FieldReferenceValue As String = "FieldReference"
		Friend Const ChildControlNameKey As String = "ChildControlName"
		Friend Const ChildIdFieldName As String = "ChildIdField"
		Friend IsUnresolved As Boolean
		Friend ClauseIndex As Integer
		Friend IsPopulated As Boolean
		''' <summary>
		''' Holds either an empty string or a value constant such as UrlValue. It is cleared by the
		''' select-records radio, and by removing a clause while the source is a URL.
		''' </summary>
		Friend DataSourceKind As String
		Friend DataSourceArgument As String
		Friend IsChanged As Boolean
		Friend Const ParentValue As String = "Parent"
		Friend Const TableOrQueryValue As String = "TableOrQuery"
		Friend Const CustomValue As String = "Custom"
		''' <summary>
		''' Keys under which the owner stores the data source kind and its argument;
		''' InitializeBindings reads both.
		''' </summary>
		Friend Const DataSourceInternal As String = "InternalUse:DataSource"
		Friend Const DataSourceArgInternal As String = "InternalUse:DataSourceArg"
		Friend Const AddRecordValue As String = "AddRecord"
		Friend Const BuiltInFunctionValue As String = "BuiltInFunction"
		Friend ConnectionTable As Hashtable
		Friend ClauseItems As ArrayList
		Friend BindingMode As BindingType
		Friend Const CustomFunctionValue As String = "CustomFunction"
		Friend Const LoggedInUserIdValue As String = "LoggedInUserID"
		Friend PageState As Integer
		''' <summary>
		''' Layout sizes in pixels, used when rows and buttons are built in code.
		''' </summary>
		Friend Const RowHeight As Integer = 30
		Friend Const PanelWidth As Integer = 400
		Friend Const Gap As Integer = 8
		Friend Const SelectRecordsPanelTop As Integer = 66
		Friend Const AddRecordPanelTop As Integer = 110
		Friend Const OriginX As Integer = 0
		Friend Const AddButtonControlName As String = "btnAddButton"
		Friend Const AddButtonLabelControlName As String = "lblAddButtonLabel"
		Friend Const InnerPadding As Integer = 10
		Friend Const WideButtonWidth As Integer = 80
		Friend Const LabelOffset As Integer = 15
		Friend Const UrlParamControlName As String = "txtUrlQueryStringParamName"
		Friend Const SettingsWidth As Integer = 291
		Friend Const AddCaption As String = "Add"
		Friend Const AddWhereClauseCaption As String = "Add WHERE Clause..."
		Friend WhereLocation As Point
		Friend WhereOffset As Integer
		Friend Const ListWidth As Integer = 366
		Friend Const ListTop As Integer = 145
		Friend Const SmallGap As Integer = 25
		Friend Const LineHeight As Integer = 28
		Friend Const ButtonHeight As Integer = 30
		Friend Const BorderWidth As Integer = 2
		Friend Const WideControlWidth As Integer = 100
		Friend Const TinyGap As Integer = 5
		Friend Const ConsumersTop As Integer = 139
		Friend Const ConsumersHeight As Integer = 112
		Friend Const LabelTop As Integer = 105
		Friend Const IconSize As Integer = 21
		Friend Const IconHeight As Integer = 21
		Friend Const ConsumersLeft As Integer = 115
		Friend Const ButtonSpacing As Integer = 36
		Friend Const GeneratedPrefix As String = "GENNED_"
		Friend Const RowSpacing As Integer = 28
		Friend Const SectionPadding As Integer = 10
		Friend Const SmallPadding As Integer = 5
		Friend Const ControlSpacing As Integer = 36
		''' <summary>
		''' Clause positions shown in the panel, refilled on each PopulateFields call; ConfigureUI
		''' shows the where label only when this list has entries.
		''' </summary>
		Friend ClauseList As ArrayList
		Friend PendingClauses As ArrayList
		Friend Const ColumnWidth As Integer = 59
		Friend Const ColumnSpacing As Integer = 36
		Friend Const ColumnHeight As Integer = 59
		Friend ComponentRef As GalvaVik.Designer.Schema.TableDefinition2
		''' <summary>
		''' Supplies the where clauses. While it is Nothing, the clause panel stays empty and
		''' BuildClauseString returns an empty string.
		''' </summary>
		Friend Query As GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition
		Friend Const FooterTop As Integer = 73
		''' <summary>
		''' Follows the parameter box through OnUrlTextChanged, and starts from the stored argument
		''' when the restored source is a URL.
		''' </summary>
		Friend UrlText As String
		Friend ClauseText As String
		Friend ClauseLabelText As String

#End Region

#Region "Properties"

		Friend Property SelectedBindingType() As BindingType
			Get
				Return BindingMode
			End Get
			Set(ByVal value As BindingType)
				BindingMode = value
			End Set
		End Property

#End Region

#Region "Private instance methods"

		''' <summary>
		''' A failed load is swallowed and returns Nothing, so callers must check the result before
		''' use.
		''' </summary>
		Private Function GetTable(ByVal prefix As String) As GalvaVik.Designer.Schema.TableDefinition2
			Dim tv As GalvaVik.Designer.Schema.TableDefinition2
			Try
				tv = DesignerContext.LoadApplicationDefinition(prefix, False)
			Catch ex As Exception
				tv = Nothing
			End Try
			Return tv
		End Function

		Private Function DoTablAndCField() As Boolean
			Return False

		End Function

		''' <summary>
		''' Clearing the kind first makes the rebuilt parameter box start empty, because
		''' PopulateSelectRecordsPanel copies UrlText into it only for a URL source.
		''' </summary>
		Private Sub linkIfPending(ByVal sender As Object, ByVal e As EventArgs) Handles SelectRecordsRadioControl.Click

			DataSourceKind = ""

			Me.PopulateSelectRecordsPanel()
			Me.UpdateSelectRecordsUI()

		End Sub

		''' <summary>
		''' Pairs with EnableControl: it shows a wait cursor and holds layout while controls are
		''' added, so every call needs a matching EnableControl.
		''' </summary>
		Private Sub DisableControl()
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			Me.SuspendLayout()
		End Sub

		Private Sub EnableControl()
			Me.ResumeLayout()
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Me.Select()
		End Sub

#End Region

#Region "Private methods"

		Friend Shared Function ResolveDisplayName(ByVal panelName As String) As String
			Return NameFormatter.ToDisplayName(panelName)

		End Function

		''' <summary>
		''' Takes the text between the first "." and "Access,". For "Db.OrdersAccess,x" the dot is
		''' at 2 and "Access," at 9, giving Substring(3, 6) = "Orders". Without "Access," the length
		''' turns negative and Substring throws ArgumentOutOfRangeException. Without a dot, the text
		''' is taken from the start.
		''' </summary>
		Friend Shared Function ExtractTableName(ByVal panelName As String) As String
			Dim openParenIndex As Integer
			Dim commaIndex As Integer
			openParenIndex = panelName.IndexOf(".")
			commaIndex = panelName.IndexOf("Access,")

			Return panelName.Substring(openParenIndex + 1, commaIndex - openParenIndex - 1)

		End Function

#End Region

		''' <summary>
		''' Keeps UrlText current so the Add button reads the latest typed value.
		''' </summary>
		Friend Sub OnUrlTextChanged(ByVal sender As Object, ByVal e As EventArgs)
			Me.UrlText = CType(sender, TextBox).Text
		End Sub

		''' <summary>
		''' Takes the typed text as a URL source, then rebuilds the clause rows and refreshes which
		''' panels are enabled.
		''' </summary>
		Friend Sub OnUrlButtonClick(ByVal sender As Object, ByVal e As EventArgs)
			Dim idxString As String = GetIndex(CType(sender, System.Windows.Forms.Button))
			Me.DataSourceKind = UrlValue
			Me.DataSourceArgument = Me.UrlText
			Me.PopulateFields()
			Me.ConfigureUI()
		End Sub

		Friend Sub OnRemoveClauseClick(ByVal sender As Object, ByVal e As EventArgs)
			Dim RemoveButton As System.Windows.Forms.Button = CType(sender, System.Windows.Forms.Button)
			Dim idxString As String = GetIndex(RemoveButton)
			' Remove buttons are named "btnRemove" plus the clause position, so the parsed number
			' is the key that RemoveWhereClause receives.
			Dim idx As Integer = Integer.Parse(idxString)

			' The text is built before the clause is removed, so the confirmation can show it.
			Dim removedClause As String = BuildClauseString(idx)

			If (MessageBox.Show("Remove """ + removedClause + """ clause?", _
				"Remove ""Where"" Clause", _
				MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
				Me.Query.RemoveWhereClause(idx)
				' Any removal drops a URL source, so the user must press Add again to restore it.
				If Me.DataSourceKind = UrlValue Then
					DataSourceKind = ""
				End If
				Me.PopulateFields()
				Me.ConfigureUI()
			End If
		End Sub

		''' <summary>
		''' The lazy prefix lets the group take every trailing digit: "btnRemove12" yields "12",
		''' whereas a greedy prefix would leave only "2". A name with no trailing digits, such as
		''' the Add button's, yields an empty string.
		''' </summary>
		Private Function GetIndex(ByVal button As Button) As String
			Dim regExp As _
				New Regex("^.*?(\d+)$")
			Dim buttonName As String = button.Name
			Dim match As Match = regExp.Match(buttonName)
			Dim g As Group = match.Groups.Item(1)

			Return g.ToString
		End Function

#Region "Select records and where clauses"

		''' <summary>
		''' Rebuilds the URL choice: a query-string parameter box (showing the stored URL text when
		''' the source is a URL) and the button that takes it as the source.
		''' </summary>
		Private Sub PopulateSelectRecordsPanel()
			Me.DisableControl()
			Try
				' Clearing first stops repeated calls from stacking a second box and button.
				SelectRecordsPanelControl.Controls.Clear()

				Dim urlBox As New TextBox()
				urlBox.Name = UrlParamControlName
				urlBox.Location = New Point(OriginX, Gap)
				urlBox.Width = SettingsWidth
				If Me.DataSourceKind = UrlValue Then urlBox.Text = Me.UrlText
				AddHandler urlBox.TextChanged, AddressOf OnUrlTextChanged
				SelectRecordsPanelControl.Controls.Add(urlBox)

				Dim urlButton As New Button()
				urlButton.Name = AddButtonControlName
				urlButton.Text = AddCaption
				' The button follows the box at x = 0 + 291 + 8 = 299, leaving one Gap between
				' them.
				urlButton.Location = New Point(OriginX + SettingsWidth + Gap, Gap)
				urlButton.Width = WideButtonWidth
				AddHandler urlButton.Click, AddressOf OnUrlButtonClick
				SelectRecordsPanelControl.Controls.Add(urlButton)
			Finally
				Me.EnableControl()
			End Try
		End Sub

		''' <summary>The select-records and add-record parts follow their radio buttons.</summary>
		Private Sub UpdateSelectRecordsUI()
			SelectRecordsPanelControl.Enabled = SelectRecordsRadioControl.Checked
			WhereClausesPanelControl.Enabled = SelectRecordsRadioControl.Checked
			AddRecordPanelControl.Enabled = AddRecordRadioControl.Checked
		End Sub

		''' <summary>
		''' "TableAlias.Field Operator Operand.Value" of the query's clause at that position; ""
		''' when there is no query or no such clause.
		''' </summary>
		Private Function BuildClauseString(ByVal position As Integer) As String
			' The position key is checked first, so an unknown position gives an empty string
			' instead of reaching GetWhereClause.
			If Me.Query Is Nothing OrElse Not Me.Query.whereClauses.ContainsKey(position) Then Return ""
			Dim clause As IDictionary = Me.Query.GetWhereClause(position)
			Return CStr(clause("TableAlias")) & "." & CStr(clause("Field")) & " " & CStr(clause("Operator")) & " " & CStr(clause("Operand.Value"))
		End Function

		''' <summary>
		''' One row per where clause of the query, in position order: its text and a Remove button
		''' whose name ends in the clause position.
		''' </summary>
		Private Sub PopulateFields()
			WhereClausesPanelControl.Controls.Clear()
			Me.ClauseList = New ArrayList
			If Me.Query Is Nothing Then Return

			Dim row As Integer = 0
			' Rows follow key order and use a running row count rather than the position.
			' Positions 2 and 5 therefore land at y = 0 and y = 28, with no empty row between
			' them.
			For Each key As Object In Me.Query.whereClauses.Keys
				Dim position As Integer = CInt(key)
				Me.ClauseList.Add(position)

				Dim clauseLabel As New Label()
				clauseLabel.Text = BuildClauseString(position)
				clauseLabel.Location = New Point(OriginX, row * RowSpacing)
				' A width of 366 - 80 - 8 = 278 ends the label 8 pixels before the Remove button
				' at x = 286.
				clauseLabel.Width = ListWidth - WideButtonWidth - Gap
				WhereClausesPanelControl.Controls.Add(clauseLabel)

				Dim removeButton As New Button()
				' The name carries the position, not the row, so OnRemoveClauseClick can read it
				' back.
				removeButton.Name = "btnRemove" & position
				removeButton.Text = "Remove"
				removeButton.Location = New Point(OriginX + ListWidth - WideButtonWidth, row * RowSpacing)
				removeButton.Width = WideButtonWidth
				AddHandler removeButton.Click, AddressOf OnRemoveClauseClick
				WhereClausesPanelControl.Controls.Add(removeButton)

				row += 1
			Next
		End Sub

		''' <summary>The where label shows only with clauses; then the parts follow the radio buttons.</summary>
		Private Sub ConfigureUI()
			' The Nothing check covers calls made before ClauseList is first created.
			WhereLabelControl.Visible = Me.ClauseList IsNot Nothing AndAlso Me.ClauseList.Count > 0
			Me.UpdateSelectRecordsUI()
		End Sub

#End Region

#Region "InitializeBindings"

		Private Property TableInfoHashtable() As Hashtable
			Get
				Return ConnectionTable
			End Get
			Set(ByVal value As Hashtable)
				ConnectionTable = value
			End Set
		End Property

		Protected Overrides Sub InitializeBindings()

			MyBase.InitializeBindings()

			' Restores the stored source kind and argument, and seeds UrlText only for a URL
			' source. The change flags are then reset and all three lists start empty.
			Me.PageState = 1
			Me.DataSourceKind = _owner.GetValueString(DataSourceInternal)
			Me.DataSourceArgument = _owner.GetValueString(DataSourceArgInternal)

			If (Me.DataSourceKind = UrlValue) Then
				Me.UrlText = Me.DataSourceArgument
			End If


			Me.IsChanged = False
			Me.IsUnresolved = False

			Me.PendingClauses = Nothing
			Me.PendingClauses = New ArrayList
			Me.ClauseList = Nothing
			Me.ClauseList = New ArrayList
			Me.ClauseItems = New ArrayList

		End Sub

#End Region

#Region "DoneImpl"

		''' <summary>
		''' Goes through each table name and its connection, and validates only connections that are
		''' not already defined. The first error message is shown and the function returns False. An
		''' empty table, or a validation that leaves the list Nothing or empty, counts as success.
		''' </summary>
		Private Function CheckDBDup(ByVal tInfoHash As Hashtable) As Boolean
			Dim pTableName As String
			Dim pTableInfo As DatabaseConnection

			'check against existing project
			For Each pTableName In tInfoHash.Keys
				pTableInfo = CType(tInfoHash(pTableName), DatabaseConnection)
				If Not DesignerContext.IsConnectionDefined(pTableName, pTableInfo) Then
					Dim errorMessages As ArrayList = Nothing
					DesignerContext.ValidateConnectionLink(pTableName, pTableInfo, False, errorMessages)
					If Not IsNothing(errorMessages) AndAlso errorMessages.Count > 0 Then
						MessageBox.Show(errorMessages.Item(0).ToString, "Unable to link", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
						Return False
					End If
				End If
			Next
			Return True
		End Function

#End Region

#Region "GetAssociatedTableFromCD"

		Private Function GetAssociatedTableFromCD(ByVal tableName As String) As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup()
			Dim attrGrpList As New List(Of GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup)

			' Every item in ClauseItems must be an attribute group, or the cast in the loop fails.
			' Table names are compared case-insensitively through invariant lower-casing. With no
			' match, or right after InitializeBindings empties the list, the result is an empty
			' array.
			For Each attrGroup As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup In ClauseItems
				If attrGroup.IsAttributePresent("Table") AndAlso _
				StringUtils.InvariantLCase(attrGroup.GetAttribute("Table")) = StringUtils.InvariantLCase(tableName) Then
					attrGrpList.Add(attrGroup)
				End If
			Next

			Return attrGrpList.ToArray()

		End Function

#End Region

#Region "Events"

		Friend Event SelectionChanged As SelectionHandler

		Protected Overridable Sub OnSelectionChanged(ByVal e As EventArgs)
			RaiseEvent SelectionChanged(Me, e)
		End Sub

		Friend Event ClauseChanged As ClauseHandler

		''' <summary>
		''' Raises ClauseChanged with this panel as sender; derived classes can override it to act
		''' before or instead of raising.
		''' </summary>
		Protected Overridable Sub AddRecordText2Label(ByVal e As EventArgs)
			RaiseEvent ClauseChanged(Me, e)
		End Sub

#End Region

#Region "Nested types"

		''' <summary>
		''' Backing type for SelectedBindingType.
		''' </summary>
		Friend Enum BindingType As Integer
			FieldValue = 0
			Record = 1
			Table = 2
		End Enum

		Private Enum SourceKind As Integer
			Unspecified = 0
			Primary = 1
			Secondary = 2
		End Enum

		Friend Delegate Sub SelectionHandler(ByVal sender As Object, ByVal e As EventArgs)

		Friend Delegate Sub ClauseHandler(ByVal sender As Object, ByVal e As EventArgs)

#End Region

	End Class

#End Region

End Namespace
