Imports System.Text.RegularExpressions

Imports BaseClasses.Utils
Imports GalvaVik.Designer

Namespace DesignerUI

	Partial Friend Class WhereClauseEditor

		Friend ChangedFlag As Boolean
		Friend ClauseList As ArrayList
		Friend LastMouseLocation As Point
		Friend DragIndex As Integer
		Friend Const PanelWidth As Integer = 258
		Friend Const PanelHeight As Integer = 103
		Friend Const AddButtonText As String = "Add"
		Friend Const AddClauseButtonText As String = "&Add WHERE Clause..."
		Friend Const ButtonHeight As Integer = 30
		Friend Const BorderThickness As Integer = 2
		Friend Const ListWidth As Integer = 100
		Friend Const RowSpacing As Integer = 25
		Friend Const LabelWidthWide As Integer = 145
		Friend Const ControlHeight As Integer = 28
		Friend Const ShortControlWidth As Integer = 66
		Friend Const ExpandedWidth As Integer = 400
		Friend Const MediumControlWidth As Integer = 110
		Friend Const SmallGap As Integer = 4
		Friend Const MediumGap As Integer = 6
		Friend Const ComboHeight As Integer = 28
		Friend Const LargeGap As Integer = 8
		Friend Const NarrowWidth As Integer = 80
		Friend Const LabelOffset As Integer = 15
		Friend Const QueryStringParamNameControlName As String = "txtUrlQueryStringParamName"
		Friend Const AddButtonControlName As String = "btnAddButton"
		Friend Const AddButtonLabelControlName As String = "lblAddButtonLabel"
		Friend Const IndentOffset As Integer = 10
		Friend WhereClauseItems As ArrayList
		Friend SelectItems As ArrayList
		Friend SearchText As String
		Friend QueryName As String
		Friend QueryNameTextBox As TextBox
		Friend Const ValueBoxWidth As Integer = 73
		Friend Const ComboWidth As Integer = 105
		Friend Const SmallRowHeight As Integer = 21
		Friend Const LabelHeight As Integer = 21
		Friend Const TinyGap As Integer = 5
		Friend Const SelectorWidth As Integer = 139
		Friend Const ButtonWidth As Integer = 72
		Friend Const ItemHeight As Integer = 28
		''' <summary>
		''' Shadows hides the inherited Margin and Padding properties, so inside this class these
		''' names mean the integer constants, not the control's spacing.
		''' </summary>
		Friend Shadows Const Margin As Integer = 10
		Friend Shadows Const Padding As Integer = 5
		Friend Const TextBoxWidth As Integer = 74
		Friend Const IconSize As Integer = 36
		Friend Const GeneratedPrefix As String = "GENNED_"
		Friend SelectedIndex As Integer
		Friend ClauseCount As Integer
		Friend IsLoading As Boolean
		Friend IsBuilding As Boolean
		Friend IsDirty As Boolean
		Friend Const PleaseSelectText As String = "<Please Select>"
		Friend Const FieldReferenceKind As String = "FieldReference"
		Friend Const ConstantKind As String = "Constant"
		Friend Const QueryStringKind As String = "QueryString"
		Friend Const BuiltInFunctionKind As String = "BuiltInFunction"
		Friend Const CustomFunctionKind As String = "CustomFunction"
		Friend BindingModeValue As BindingType
		Friend ParameterTable As Hashtable
		Friend ClauseItems As ArrayList

		Friend Property Changed() As Boolean
			Get
				Return ChangedFlag
			End Get
			Set(ByVal value As Boolean)
				ChangedFlag = value
			End Set
		End Property

		Friend Property BindingMode() As BindingType
			Get
				Return BindingModeValue
			End Get
			Set(ByVal value As BindingType)
				BindingModeValue = value
			End Set
		End Property

		''' <summary>
		''' Has no Handles clause, so it runs only where AddHandler attaches it to a control.
		''' </summary>
		Private Sub WhereClause_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
			DisplayCriteria()
		End Sub

		Private Sub UpdateLayout()
		End Sub

		Friend Shared Function GetDisplayName(ByVal name As String) As String
			Return NameFormatter.j(name)
		End Function

		''' <summary>
		''' Takes the text between the first "." and "Access,". Example: "dbo.OrdersAccess, x" gives
		''' i1 = 3, i2 = 10 and length 6, so the result is "Orders". Without "Access," the length is
		''' negative and Substring throws.
		''' </summary>
		Friend Shared Function ExtractTableName(ByVal whereClause As String) As String
			Dim length As Integer
			Dim i1 As Integer = whereClause.IndexOf(".")
			Dim i2 As Integer = whereClause.IndexOf("Access,")
			length = i2 - i1 - 1
			Return whereClause.Substring(i1 + 1, length)
		End Function

		Friend Sub OnTextBoxChanged(ByVal sender As Object, ByVal e As EventArgs)
			SearchText = CType(sender, TextBox).Text
		End Sub

		''' <summary>
		''' Pair with UnlockBindingView, or the wait cursor stays on the control.
		''' </summary>
		Private Sub LockBindingView()
			Me.Cursor = Cursors.WaitCursor
		End Sub
		Private Sub UnlockBindingView()
			Me.Cursor = Cursors.Default
		End Sub
		''' <summary>
		''' Returns the digits captured at the end of the button name. A name with no trailing digit
		''' gives an empty string, because the failed match's group is empty.
		''' </summary>
		Private Function GetButtonNumber(ByVal b As Button) As String
			Dim exp As New System.Text.RegularExpressions.Regex("^.*(\d+)$")
			Dim name As String = b.Name
			Dim result As Text.RegularExpressions.Match = exp.Match(name)
			Dim group As System.Text.RegularExpressions.Group = result.Groups.Item(1)
			Return group.ToString()
		End Function

		Friend Property Parameters() As Hashtable
			Get
				Return ParameterTable
			End Get
			Set(ByVal value As Hashtable)
				ParameterTable = value
			End Set
		End Property

		Private Property ClauseItemList() As ArrayList
			Get
				Return ClauseItems
			End Get
			Set(ByVal value As ArrayList)
				ClauseItems = value
			End Set
		End Property

		Friend Event ClauseAdded As ClauseAddedHandler

		''' <summary>
		''' RaiseEvent does nothing when no handler is attached. An override that skips MyBase stops
		''' the event.
		''' </summary>
		Protected Overridable Sub OnClauseAdded(ByVal e As EventArgs)
			RaiseEvent ClauseAdded(Me, e)
		End Sub

		Friend Event ClauseRemoved As ClauseRemovedHandler

		Protected Overridable Sub OnClauseRemoved(ByVal e As EventArgs)
			RaiseEvent ClauseRemoved(Me, e)
		End Sub

		''' <summary>
		''' The dialog is modal and its result is not read.
		''' </summary>
		Private Sub VpkPromptButtonControl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VpkPromptButtonControl.Click
			Dim selectorDlg As New OrderedFieldSelectorDialog()
			selectorDlg.ShowDialog()
		End Sub
		''' <summary>
		''' Not bound by Handles. It uses the same help topic key as the picture box click below, so
		''' keep both in step.
		''' </summary>
		Private Sub ShowVirtualPrimaryKeysHelp(ByVal sender As Object, ByVal e As EventArgs)
			HelpLauncher.ShowHelpTopic(CType(sender, Control), StringUtils.InvariantUCase("VirtualPrimaryKeys"))
		End Sub
		Private Sub VpkHelpPictureBoxControl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VpkHelpPictureBoxControl.Click
			HelpLauncher.ShowHelpTopic(CType(sender, Control), StringUtils.InvariantUCase("VirtualPrimaryKeys"))
		End Sub

		''' <summary>
		''' Explicit values: reordering or inserting members would change the numbers that existing
		''' values hold.
		''' </summary>
		Friend Enum BindingType
			FieldValue = 0
			Record = 1
			Table = 2
		End Enum

		Private Enum ProcessPhase
			PhaseOne = 0
			PhaseTwo = 1
			PhaseThree = 2
		End Enum

		Friend Delegate Sub ClauseAddedHandler(ByVal sender As Object, ByVal e As EventArgs)
		Friend Delegate Sub ClauseRemovedHandler(ByVal sender As Object, ByVal e As EventArgs)
	End Class
End Namespace
