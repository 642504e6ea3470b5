' Shows and edits the WHERE clauses of the query that the page builder wizard is building. It
' works on the shared PageBuilderWizardDialog.Instance rather than on a copy of its own.
' Initialize fills the name and table labels, and for a new query over several tables it seeds
' join clauses from foreign keys through AddFKClauses and AddJoinClause. DisplayCriteria rebuilds
' one label per clause from the query's whereClauses and tags each label with its position key, so
' a double-click can reopen that clause in QueryWhereClauseEditor. Adding clauses, by hand or from
' foreign keys, raises ClauseAdded after the list is redrawn.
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
		''' Shadows hides the inherited Margin and Padding properties. Inside this class Margin is
		''' the constant 10, which DisplayCriteria uses as the top offset of the first clause line.
		''' </summary>
		Friend Shadows Const Margin As Integer = 10
		Friend Shadows Const Padding As Integer = 5
		Friend Const TextBoxWidth As Integer = 74
		Friend Const IconSize As Integer = 36
		''' <summary>
		''' Prefix for the names of labels built at run time: clause labels are named
		''' GENNED_Clause0, GENNED_Clause1 and so on.
		''' </summary>
		Friend Const GeneratedPrefix As String = "GENNED_"
		Friend SelectedIndex As Integer
		Friend ClauseCount As Integer
		Friend IsLoading As Boolean
		Friend IsBuilding As Boolean
		Friend IsDirty As Boolean
		Friend Const PleaseSelectText As String = "<Please Select>"
		''' <summary>
		''' These are the values of a clause's "Operand.Type" entry. DisplayCriteria quotes Constant
		''' values, wraps QueryString values in QueryString("..."), and writes every other kind as
		''' it is. AddJoinClause always writes FieldReference.
		''' </summary>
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
		''' When hooked to a LostFocus event, this redraws the clause lines from the wizard's
		''' current query.
		''' </summary>
		Private Sub WhereClause_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
			DisplayCriteria()
		End Sub

		Private Sub UpdateLayout()
		End Sub

		Friend Shared Function GetDisplayName(ByVal name As String) As String
			Return NameFormatter.ToDisplayName(name)
		End Function

		''' <summary>
		''' Takes the text between the first "." and the first "Access,". For "x.OrdersAccess, y",
		''' i1 is 1 and i2 is 8, so the length is 8 - 1 - 1 = 6 and the result is "Orders".
		''' </summary>
		Friend Shared Function ExtractTableName(ByVal whereClause As String) As String
			Dim length As Integer
			Dim i1 As Integer = whereClause.IndexOf(".")
			Dim i2 As Integer = whereClause.IndexOf("Access,")
			length = i2 - i1 - 1
			Return whereClause.Substring(i1 + 1, length)
		End Function

		''' <summary>
		''' Keeps the latest text of whichever TextBox raised the event. The sender must be a
		''' TextBox.
		''' </summary>
		Friend Sub OnTextBoxChanged(ByVal sender As Object, ByVal e As EventArgs)
			SearchText = CType(sender, TextBox).Text
		End Sub

		''' <summary>
		''' Initialize calls this before loading and calls UnlockBindingView in its Finally block,
		''' so the wait cursor is reset even when loading throws.
		''' </summary>
		Private Sub LockBindingView()
			Me.Cursor = Cursors.WaitCursor
		End Sub
		Private Sub UnlockBindingView()
			Me.Cursor = Cursors.Default
		End Sub
		''' <summary>
		''' Returns the trailing digits of the button's name. The lazy prefix leaves all trailing
		''' digits to the group, so "btnRemove12" gives "12". A name without trailing digits gives
		''' an empty string, because the group of a failed match is empty.
		''' </summary>
		Private Function GetButtonNumber(ByVal b As Button) As String
			Dim exp As New System.Text.RegularExpressions.Regex("^.*?(\d+)$")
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

		''' <summary>
		''' Raised after AddFKClauses and after a clause is added in the dialog, each time once the
		''' list has been redrawn. Editing an existing clause does not raise it.
		''' </summary>
		Friend Event ClauseAdded As ClauseAddedHandler

		Protected Overridable Sub OnClauseAdded(ByVal e As EventArgs)
			RaiseEvent ClauseAdded(Me, e)
		End Sub

		Friend Event ClauseRemoved As ClauseRemovedHandler

		Protected Overridable Sub OnClauseRemoved(ByVal e As EventArgs)
			RaiseEvent ClauseRemoved(Me, e)
		End Sub

		Private Sub VpkPromptButtonControl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VpkPromptButtonControl.Click
			Using selectorDlg As New OrderedFieldSelectorDialog()
				selectorDlg.ShowDialog()
			End Using
		End Sub
		''' <summary>
		''' Opens the same help topic as VpkHelpPictureBoxControl_Click. The sender must be a
		''' Control.
		''' </summary>
		Private Sub ShowVirtualPrimaryKeysHelp(ByVal sender As Object, ByVal e As EventArgs)
			HelpLauncher.ShowHelpTopic(CType(sender, Control), StringUtils.InvariantUCase("VirtualPrimaryKeys"))
		End Sub
		Private Sub VpkHelpPictureBoxControl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VpkHelpPictureBoxControl.Click
			HelpLauncher.ShowHelpTopic(CType(sender, Control), StringUtils.InvariantUCase("VirtualPrimaryKeys"))
		End Sub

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

		''' <summary>
		''' Both delegates take the EventArgs signature, and OnClauseAdded and OnClauseRemoved pass
		''' the panel itself as sender.
		''' </summary>
		Friend Delegate Sub ClauseAddedHandler(ByVal sender As Object, ByVal e As EventArgs)
		Friend Delegate Sub ClauseRemovedHandler(ByVal sender As Object, ByVal e As EventArgs)

		Private _fkClausesAdded As Boolean

		''' <summary>Set once AddFKClauses has put the join clauses of the panel's tables into its query.</summary>
		Friend Property FKClausesAdded() As Boolean
			Get
				Return _fkClausesAdded
			End Get
			Set(ByVal value As Boolean)
				_fkClausesAdded = value
			End Set
		End Property

		''' <summary>Shows the page builder's query: its name, its tables and its WHERE clauses.</summary>
		Friend Sub Initialize()
			' The Try/Finally pairs the wait cursor and IsLoading with their reset, so both are
			' restored even if reading the wizard or AddFKClauses throws.
			LockBindingView()
			Try
				IsLoading = True
				Dim wizard As PageBuilderWizardDialog = PageBuilderWizardDialog.Instance
				QueryName = wizard.QueryName
				QueryNameLabel.Text = "Query name: " & If(QueryName = "", "(generated when the query is saved)", QueryName)
				Dim tables As New ArrayList
				' The keys of DBTables are table aliases, the same ones AddTableAliases registers.
				' With aliases O and C the label shows "O, C".
				For Each aliasName As String In wizard.DBTables.Keys
					tables.Add(aliasName)
				Next
				SelectRecordsTableNameControl.Text = String.Join(", ", CType(tables.ToArray(GetType(String)), String()))
				' A new query over several tables starts with the joins its foreign keys give.
				If wizard.QueryDef Is Nothing AndAlso wizard.MultipleTablesUsed() Then
					AddFKClauses()
				End If
				DisplayCriteria()
			Finally
				IsLoading = False
				UnlockBindingView()
			End Try
		End Sub

		''' <summary>
		''' Adds to the wizard's query (made when it has none) one "child.column = parent.column"
		''' clause for each column of each foreign key that joins two tables of the panel, then shows
		''' the clauses again.
		''' </summary>
		Friend Sub AddFKClauses()
			Dim wizard As PageBuilderWizardDialog = PageBuilderWizardDialog.Instance
			' Creates the query when the wizard has none, so the join clauses have a place to go.
			If wizard.QueryDef Is Nothing Then
				wizard.QueryDef = New ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition()
			End If
			' Every ordered pair of distinct tables is tried, so a key in either direction between
			' two tables is found. Each direction is looked up in the child's own schema
			' definition.
			For Each child As Global.GalvaVik.Designer.DatabaseTable In wizard.DBTables.Values
				Dim childDef As SchemaManagement.XmlTableDefinition = PageBuilderBaseWizardStep.GetLinkedOrUnlinkedTableDef(child.TableName, wizard.CurrentDBConnection)
				' A table with no schema definition on the current connection adds no joins as a
				' child, though it can still be the parent of another table.
				If childDef Is Nothing Then
					Continue For
				End If
				For Each parent As Global.GalvaVik.Designer.DatabaseTable In wizard.DBTables.Values
					' The comparison is by reference, so one entry never joins with itself, while
					' two aliases of the same table can.
					If parent Is child Then
						Continue For
					End If
					' Explicit keys are read before implicit ones. A column pair found in both is
					' added once, because AddJoinClause skips duplicates.
					For Each keyType As SchemaManagement.ForeignKey.ForeignKeyType In New SchemaManagement.ForeignKey.ForeignKeyType() {SchemaManagement.ForeignKey.ForeignKeyType.Explicit, SchemaManagement.ForeignKey.ForeignKeyType.Implicit}
						For Each key As SchemaManagement.ForeignKey In childDef.GetForeignKeys(True, keyType)
							' Parent tables are matched by table name, ignoring case, but the
							' clause is written with aliases. A key from Orders (alias O), column
							' CustomerID, to Customers (alias C), column ID, becomes
							' "[O].[CustomerID] = [C].[ID]".
							If String.Equals(key.ParentTable, parent.TableName, StringComparison.OrdinalIgnoreCase) Then
								For Each column As SchemaManagement.ForeignKeyColumn In key.Columns
									AddJoinClause(wizard.QueryDef, child.TableAlias, column.Name, parent.TableAlias, column.ParentColumn)
								Next
							End If
						Next
					Next
				Next
			Next
			' This flag is set even when no key matched and no clause was added, and ClauseAdded
			' below is raised in that case too.
			FKClausesAdded = True
			DisplayCriteria()
			OnClauseAdded(EventArgs.Empty)
		End Sub

		''' <summary>
		''' Add WHERE Clause: the clause editor adds a clause over the query's tables to the wizard's
		''' query (made when it has none), then the clauses are shown again.
		''' </summary>
		Private Sub AddClauseButtonControl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddClauseButtonControl.Click
			Dim wizard As PageBuilderWizardDialog = PageBuilderWizardDialog.Instance
			' Creates the query lazily, the same way AddFKClauses does, because the editor is
			' handed wizard.QueryDef to add to.
			If wizard.QueryDef Is Nothing Then
				wizard.QueryDef = New ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition()
			End If
			' This runs before each dialog, so tables added to the wizard after the query was made
			' also have their aliases in the query.
			AddTableAliases(wizard)
			Using editor As New Dialogs.QueryWhereClauseEditor(wizard.QueryDef, Nothing, Nothing, wizard.CurrentDBConnection.ConnectionName, QueryName, Dialogs.QueryWhereClauseEditor.AddMode, 0, "Add WHERE Clause")
				' Cancel leaves the display and the listeners untouched. OK redraws the list and
				' raises ClauseAdded.
				If editor.ShowDialog(Me) = DialogResult.OK Then
					DisplayCriteria()
					OnClauseAdded(EventArgs.Empty)
				End If
			End Using
		End Sub

		''' <summary>The clause editor offers the query's tables by the aliases its query knows.</summary>
		Private Shared Sub AddTableAliases(ByVal wizard As PageBuilderWizardDialog)
			For Each aliasName As String In wizard.DBTables.Keys
				' Existing aliases are skipped, so calling this before every dialog does not
				' duplicate them. Each DBTables value must be a DatabaseTable.
				If Not wizard.QueryDef.TableAliasExists(aliasName) Then
					wizard.QueryDef.AddTableAlias(aliasName, CType(wizard.DBTables(aliasName), Global.GalvaVik.Designer.DatabaseTable).TableName)
				End If
			Next
		End Sub

		''' <summary>A double-click on a clause opens it in the clause editor.</summary>
		Private Sub ClauseLine_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
			Dim wizard As PageBuilderWizardDialog = PageBuilderWizardDialog.Instance
			AddTableAliases(wizard)
			' The label's Tag holds the clause's position key, set by DisplayCriteria, which tells
			' the editor which clause to open. Labels exist only when a query exists, so QueryDef
			' is set here.
			Using editor As New Dialogs.QueryWhereClauseEditor(wizard.QueryDef, Nothing, Nothing, wizard.CurrentDBConnection.ConnectionName, QueryName, Dialogs.QueryWhereClauseEditor.EditMode, CInt(CType(sender, Control).Tag), "Edit WHERE Clause")
				If editor.ShowDialog(Me) = DialogResult.OK Then
					DisplayCriteria()
				End If
			End Using
		End Sub

		''' <summary>Rename: the query takes the name the user gives (an empty one is not taken).</summary>
		Private Sub RenameQueryButtonControl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RenameQueryButtonControl.Click
			Using nameDialog As New NewQueryNameDialog()
				nameDialog.Text = "Rename Custom Query"
				nameDialog.lblPrompt.Text = "New name of the custom query:"
				nameDialog.txtNewQueryName.Text = QueryName
				' A blank or whitespace-only name is ignored. The trimmed name goes to the wizard,
				' and Initialize runs again so the label shows the new name.
				If nameDialog.ShowDialog(Me) = DialogResult.OK AndAlso nameDialog.txtNewQueryName.Text.Trim() <> "" Then
					PageBuilderWizardDialog.Instance.QueryName = nameDialog.txtNewQueryName.Text.Trim()
					Initialize()
				End If
			End Using
		End Sub

		''' <summary>Adds the clause at the next position unless the query already has it.</summary>
		Private Shared Sub AddJoinClause(ByVal query As ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition, ByVal childAlias As String, ByVal childColumn As String, ByVal parentAlias As String, ByVal parentColumn As String)
			Dim field As String = "[" & childAlias & "].[" & childColumn & "]"
			Dim operand As String = "[" & parentAlias & "].[" & parentColumn & "]"
			' One pass over the existing clauses does two things. An identical Field and
			' Operand.Value pair ends the call, and the largest position key is kept so the new
			' clause goes one past it. With keys 1, 2 and 5 the new key is 6; with no clauses it
			' is 1.
			Dim lastPosition As Integer = 0
			For Each entry As DictionaryEntry In query.whereClauses
				Dim clause As IDictionary = CType(entry.Value, IDictionary)
				If CStr(clause("Field")) = field AndAlso CStr(clause("Operand.Value")) = operand Then
					Return
				End If
				' CInt requires every key of whereClauses to be numeric.
				lastPosition = Math.Max(lastPosition, CInt(entry.Key))
			Next
			' The clause holds the entries DisplayCriteria reads. TableAlias names the child side
			' of the join.
			Dim fields As New SortedList
			fields("TableAlias") = childAlias
			fields("Field") = field
			fields("Operator") = "="
			fields("Operand.Type") = FieldReferenceKind
			fields("Operand.Value") = operand
			query.whereClauses(lastPosition + 1) = fields
		End Sub

		''' <summary>One line for each WHERE clause of the wizard's query, in position order, joined by AND.</summary>
		Private Sub DisplayCriteria()
			' Layout is suspended while every label is rebuilt from scratch, then resumed with a
			' layout pass at the end.
			WhereClausesPanelControl.SuspendLayout()
			WhereClausesPanelControl.Controls.Clear()
			ClauseCount = 0
			' With no wizard instance or no query, the panel is left empty and ClauseCount stays
			' 0.
			Dim query As ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition = Nothing
			If PageBuilderWizardDialog.Instance IsNot Nothing Then
				query = PageBuilderWizardDialog.Instance.QueryDef
			End If
			If query IsNot Nothing Then
				For Each entry As DictionaryEntry In query.whereClauses
					Dim clause As IDictionary = CType(entry.Value, IDictionary)
					Dim text As String = CStr(clause("Field")) & " " & CStr(clause("Operator"))
					Select Case CStr(clause("Operand.Type"))
						Case ConstantKind
							text &= " '" & CStr(clause("Operand.Value")) & "'"
						Case QueryStringKind
							text &= " QueryString(""" & CStr(clause("Operand.Value")) & """)"
						Case Else
							text &= " " & CStr(clause("Operand.Value"))
					End Select
					' Every line but the last ends with AND. With three clauses, only ClauseCount
					' 0 and 1 are below 2, so only the first two lines get it.
					If ClauseCount < query.whereClauses.Count - 1 Then
						text &= " AND"
					End If
					Dim line As New Label()
					line.Name = GeneratedPrefix & "Clause" & ClauseCount.ToString()
					line.AutoSize = True
					line.Text = text.Trim()
					' Lines are stacked RowSpacing apart, starting from the top Margin. The third
					' clause (ClauseCount 2) sits at x 10, y 10 + 2 × 25 = 60.
					line.Location = New Point(IndentOffset, Margin + ClauseCount * RowSpacing)
					' The key, not the row number, is stored here, so ClauseLine_DoubleClick opens
					' the right clause even when the keys have gaps.
					line.Tag = entry.Key
					ToolTipControl.SetToolTip(line, "Double-click to edit this clause.")
					AddHandler line.DoubleClick, AddressOf ClauseLine_DoubleClick
					WhereClausesPanelControl.Controls.Add(line)
					ClauseCount += 1
				Next
			End If
			WhereClausesPanelControl.ResumeLayout(True)
		End Sub

	End Class
End Namespace
