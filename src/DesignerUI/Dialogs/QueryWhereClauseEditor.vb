Imports System.Runtime.InteropServices
Imports System.Web.UI.WebControls

Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes
Imports GalvaVik.Designer.AccessMDB
Imports GalvaVik.DesignerUI.Dialogs

Namespace DesignerUI.Dialogs
Partial Friend Class QueryWhereClauseEditor
    Inherits Form

    ''' <summary>
    ''' Only the value "Edit" changes behaviour: Load and OK_Click compare this field with EditMode,
    ''' so any other string, AddMode included, acts as adding a new clause.
    ''' </summary>
    Friend ModeField As String
    ''' <summary>
    ''' Key of the clause in the query's whereClauses. In Add mode OK_Click replaces it with the
    ''' next free key, so after OK it names the stored clause.
    ''' </summary>
    Friend ClauseIdField As Integer
    Friend IsNewClause As Boolean

    ''' <summary>
    ''' Supplies the table aliases and the existing clause, and OK_Click writes the finished clause
    ''' back into its whereClauses.
    ''' </summary>
    Friend QueryDefinitionField As QueryDefinition
    Friend TableInfo As GalvaVik.Designer.DesignerOptions
    Friend Schema As GalvaVik.Designer.Schema.TableDefinition2
    ''' <summary>
    ''' Passed to DatabaseConnectionManager when PopulateFieldDropDown looks up a table's columns.
    ''' </summary>
    Friend ConnectionName As String
    ''' <summary>
    ''' PopulateTableDropDown leaves out the alias equal to this name, so the query cannot be picked
    ''' as one of its own tables.
    ''' </summary>
    Friend QueryNameField As String

    Friend AliasesField As System.Collections.IDictionary

    Friend Const AddMode As String = "Add"
    Friend Const EditMode As String = "Edit"


    ''' <summary>
    ''' The value, not the displayed text, identifies the operator; several values, such as "LIKE
    ''' START_WITH" and "contains", are not SQL syntax on their own.
    ''' </summary>
    Friend EqualsItem As New System.Web.UI.WebControls.ListItem("is equal to", "=")
    Friend NotEqualItem As New System.Web.UI.WebControls.ListItem("is not equal to", "!=")
    Friend LessThanItem As New System.Web.UI.WebControls.ListItem("is less than", "<")
    Friend GreaterThanItem As New System.Web.UI.WebControls.ListItem("is greater than", ">")
    Friend LessThanOrEqualItem As New System.Web.UI.WebControls.ListItem("is less than or equal to", "<=")
    Friend GreaterThanOrEqualItem As New System.Web.UI.WebControls.ListItem("is greater than or equal to", ">=")
    ''' <summary>
    ''' OperatorTakesOperand recognises these two items by their values, and so disables every
    ''' operand input and stores no operand.
    ''' </summary>
    Friend IsNullItem As New System.Web.UI.WebControls.ListItem("is NULL", "IS NULL")
    Friend IsNotNullItem As New System.Web.UI.WebControls.ListItem("is not NULL", "IS NOT NULL")
    Friend LikeItem As New System.Web.UI.WebControls.ListItem("is like", "LIKE")
    Friend NotLikeItem As New System.Web.UI.WebControls.ListItem("is not like", "NOT LIKE")
    ''' <summary>
    ''' These values are stored unchanged as the clause's Operator. Turning them into SQL is left to
    ''' whatever reads the clause.
    ''' </summary>
    Friend StartsWithItem As New System.Web.UI.WebControls.ListItem("starts with", "LIKE START_WITH")
    Friend EndsWithItem As New System.Web.UI.WebControls.ListItem("ends with", "LIKE END_WITH")
    Friend ContainsItem As New System.Web.UI.WebControls.ListItem("contains", "contains")
    Friend DoesNotContainItem As New System.Web.UI.WebControls.ListItem("does not contain", "does not contain")

    ''' <summary>
    ''' Stays False unless something sets it, so a dialog closed without setting it reports not OK
    ''' through queryExchangeDialogIsOk.
    ''' </summary>
    Friend IsValidField As Boolean = False
    ''' <summary>
    ''' OK_Click stores this item's value as the operand when the logged-in-user option is chosen.
    ''' The value is the same string as the LoggedInUserOperand constant.
    ''' </summary>
    Friend LoggedInUserItem As New System.Web.UI.WebControls.ListItem("LoggedInUserID", "LoggedInUserID")

    ''' <summary>
    ''' Only stores the arguments and wires events. The controls are filled later, in Load, so the
    ''' caller can still change the mode or clause id through the properties before the dialog is
    ''' shown.
    ''' </summary>
    Friend Sub New(ByRef queryDefinition As QueryDefinition, ByRef tableInfoValue As GalvaVik.Designer.DesignerOptions, _
                   ByRef schemaValue As GalvaVik.Designer.Schema.TableDefinition2, ByVal connectionNameValue As String, ByVal queryName As String, _
                   ByVal mode As String, ByVal clauseIdValue As Integer, ByVal title As String)
        MyBase.New()
        ' The wait cursor covers only initialization; Finally restores the default cursor even if
        ' InitializeComponent throws.
        Try
            ' The form's cursor is set here, before any control exists.
            Cursor = Cursors.WaitCursor

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call.
            Me.QueryDefinitionField = queryDefinition
            Me.TableInfo = tableInfoValue
            Me.Schema = schemaValue
            Me.ConnectionName = connectionNameValue
            Me.QueryNameField = queryName
            Me.ModeField = mode
            Me.ClauseIdField = clauseIdValue
            ' The caption also serves as the title of OK_Click's message boxes.
            Me.Text = title

            ' Lets the form's KeyDown handler see key presses before the focused control does.
            KeyPreview = True
        Finally
            Cursor = Cursors.Default
        End Try

        ' Handlers are attached after InitializeComponent, so control values set during
        ' initialization raise no events here.
        AddHandler Me.Load, AddressOf QueryWhereClauseEditor_Load
        AddHandler Me.KeyDown, AddressOf QueryWhereClauseEditor_KeyDown
        ' Selecting an alias, including the selection PopulateTableDropDown makes during Load,
        ' refills the field list with nothing chosen. This is why Load calls PopulateFieldDropDown
        ' again afterwards to restore a saved field.
        AddHandler cmbTableViewQuery.SelectedValueChanged, AddressOf cmbTableViewQuery_SelectedValueChanged
        AddHandler cmbOperator.SelectedIndexChanged, AddressOf cmbOperator_SelectedIndexChanged
        ' rbtnTableField and CustomFunctionRadioButton react only to Click. rbtnConstant,
        ' rbtnURLQueryString and BuiltInFunctionRadioButton also react to CheckedChanged.
        ' rbtnLoggedInUser is wired through its Handles clause.
        AddHandler rbtnTableField.Click, AddressOf rbtnTableField_Click
        AddHandler cmbTableFieldTable.SelectedValueChanged, AddressOf cmbTableFieldTable_SelectedValueChanged
        AddHandler rbtnConstant.CheckedChanged, AddressOf rbtnConstant_CheckedChanged
        AddHandler rbtnConstant.Click, AddressOf rbtnConstant_Click
        AddHandler rbtnURLQueryString.CheckedChanged, AddressOf rbtnURLQueryString_CheckedChanged
        AddHandler rbtnURLQueryString.Click, AddressOf rbtnURLQueryString_Click
        AddHandler BuiltInFunctionRadioButton.CheckedChanged, AddressOf BuiltInFunctionRadioButton_CheckedChanged
        AddHandler BuiltInFunctionRadioButton.Click, AddressOf BuiltInFunctionRadioButton_Click
        AddHandler CustomFunctionRadioButton.Click, AddressOf CustomFunctionRadioButton_Click
        ' OK is handled in code rather than by the button's DialogResult, so that failed
        ' validation can keep the dialog open.
        AddHandler btnOK.Click, AddressOf OK_Click
    End Sub

    ''' <summary>
    ''' Mode as passed to the constructor; the value is not checked against AddMode or EditMode.
    ''' </summary>
    Friend Property queryWhereClauseEditorDialogMode() As String
        Get
            Return Me.ModeField
        End Get
        Set(ByVal Value As String)
            Me.ModeField = Value
        End Set
    End Property

    ''' <summary>
    ''' After a successful OK in Add mode this holds the key the new clause was stored under.
    ''' </summary>
    Friend Property ClauseId() As Integer
        Get
            Return Me.ClauseIdField
        End Get
        Set(ByVal Value As Integer)
            Me.ClauseIdField = Value
        End Set
    End Property

    ''' <summary>
    ''' True only after OK_Click has stored a clause. Cancel, Escape and closing the window leave it
    ''' False.
    ''' </summary>
    Friend ReadOnly Property queryExchangeDialogIsOk() As Boolean
        Get
            Return IsValidField
        End Get
    End Property

    ''' <summary>
    ''' Wired through Handles rather than AddHandler, so it responds as soon as InitializeComponent
    ''' has created the button.
    ''' </summary>
    Private Sub rbtnLoggedInUser_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rbtnLoggedInUser.Click
        UpdateControlStates()
    End Sub

    Private Sub HelpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
        HelpLauncher.ShowHelpTopic(Me, "QueryWhereClauseEditorDialog")
    End Sub

    '--------------------------------------------------------------------------
    ' Fill the combo box with the table aliases of the query definition,
    ' leaving out the query's own name, and select the entry named oldName.
    '--------------------------------------------------------------------------
    Friend Sub PopulateTableDropDown(ByVal oldName As String, ByRef tableFieldComboBox As System.Windows.Forms.ComboBox)
        ' The dictionary maps each alias (key) to its table name (value). The item text and value
        ' below come from this mapping.
        Dim aliasDictionary As System.Collections.IDictionary = QueryDefinitionField.GetAllTableAliases()
        Dim entry As DictionaryEntry

        If tableFieldComboBox Is Nothing Then
            Throw New ArgumentNullException("tableDropDownList")
        End If

        tableFieldComboBox.Items.Clear()

        'Suspend the changing of the combo box:
        tableFieldComboBox.SuspendLayout()

        ' The web ListItem type is used only to pair a display text with a value. Its ToString
        ' returns the text, which is what the combo box draws.
        Dim listItem As ListItem
        'Start from scratch:
        tableFieldComboBox.Items.Clear()

        ' Items appear in the dictionary's own enumeration order; nothing here sorts them.
        Dim myEnum As System.Collections.IDictionaryEnumerator = aliasDictionary.GetEnumerator()
        While myEnum.MoveNext
            entry = DirectCast(myEnum.Current, DictionaryEntry)

            'Do not add the query's name.
            If CStr(entry.Key) <> QueryNameField Then
                ' The combo box shows each item's text, which is the alias; the value holds the
                ' mapped table name.
                listItem = New ListItem(entry.Key, entry.Value)
                tableFieldComboBox.Items.Add(listItem)
                ' If oldName matches no alias, or is the query's own name, nothing is selected.
                If CStr(entry.Key) = oldName Then
                    ' Setting SelectedItem raises the combo box's selection events, so the
                    ' handlers wired in the constructor run from inside this loop.
                    tableFieldComboBox.SelectedItem = listItem
                End If
            End If
        End While

        ' False defers the pending layout instead of forcing it now.
        tableFieldComboBox.ResumeLayout(False)
    End Sub

    Private Function GetTableNameFromAlias(ByVal aliasName As String) As String
        Dim aliasDictionary As System.Collections.IDictionary = QueryDefinitionField.GetAllTableAliases()
        ' A missing alias makes the lookup give Nothing, and CStr keeps it Nothing, which the
        ' check below turns into "".
        Dim tableName As String = CStr(aliasDictionary.Item(aliasName))

        ' An alias that yields Nothing gives an empty string, so callers never get Nothing back.
        If Not (IsNothing(tableName)) Then
            Return tableName
        End If

        Return ""
    End Function
    Private Sub builtInFunctionsHelpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BuiltInFunctionHelpPicture.Click
        HelpLauncher.ShowHelpTopic(Me, "BuiltInFunctions")
    End Sub

    Private Sub urlQueryStringHelpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pbxURLQueryStringHelp.Click
        HelpLauncher.ShowHelpTopic(Me, "UsingURLParameters")
    End Sub


    ''' <summary>
    ''' Runs once, when the form is first shown: it fills the operator list, then either sets
    ''' defaults or loads the existing clause, and finally sets which inputs are enabled.
    ''' </summary>
    Private Sub QueryWhereClauseEditor_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' The combo box holds the shared item fields themselves, so assigning one of them to
        ' SelectedItem, as below, finds it by reference.
        For Each item As ListItem In New ListItem() {EqualsItem, NotEqualItem, LessThanItem, GreaterThanItem, LessThanOrEqualItem, _
                GreaterThanOrEqualItem, IsNullItem, IsNotNullItem, LikeItem, NotLikeItem, StartsWithItem, EndsWithItem, ContainsItem, DoesNotContainItem}
            cmbOperator.Items.Add(item)
        Next
        Dim clause As IDictionary = Nothing
        ' Only Edit mode reads a stored clause. If the id matches no clause, the dialog falls back
        ' to the defaults of Add mode.
        If ModeField = EditMode Then
            clause = QueryDefinitionField.GetWhereClause(ClauseIdField)
        End If
        If clause Is Nothing Then
            PopulateTableDropDown("", cmbTableViewQuery)
            PopulateTableDropDown("", cmbTableFieldTable)
            cmbOperator.SelectedItem = EqualsItem
            rbtnConstant.Checked = True
        Else
            ' The keys read here are the ones OK_Click writes: TableAlias, Field, Operator,
            ' Operand.Type and Operand.Value.
            PopulateTableDropDown(CStr(clause("TableAlias")), cmbTableViewQuery)
            ' Field is stored as "[alias].[field]". For example, "[Orders].[Id]" gives "Id", which
            ' is then selected in the field list.
            PopulateFieldDropDown(cmbTableViewQuery, cmbField, FieldPart(CStr(clause("Field"))))
            SelectOperator(CStr(clause("Operator")))
            Dim operandValue As String = CStr(clause("Operand.Value"))
            ' Fills the operand table list for every operand kind, so it is ready if the user
            ' switches to a table-field operand.
            PopulateTableDropDown("", cmbTableFieldTable)
            ' A clause with IS NULL or IS NOT NULL has no operand keys, so this sees an empty type
            ' and falls through to Case Else, which checks the constant button with an empty text.
            Select Case CStr(clause("Operand.Type"))
                Case FieldReferenceOperand
                    rbtnTableField.Checked = True
                    PopulateTableDropDown(TablePart(operandValue), cmbTableFieldTable)
                    PopulateFieldDropDown(cmbTableFieldTable, cmbTableFieldField, FieldPart(operandValue))
                Case QueryStringOperand
                    rbtnURLQueryString.Checked = True
                    txtURLQueryString.Text = operandValue
                Case BuiltInFunctionOperand
                    BuiltInFunctionRadioButton.Checked = True
                    BuiltInFunctionComboBox.Text = operandValue
                Case CustomFunctionOperand
                    CustomFunctionRadioButton.Checked = True
                    CustomFunctionTextBox.Text = operandValue
                ' The stored operand value is not read back. Choosing the option alone reproduces
                ' it.
                Case LoggedInUserOperand
                    rbtnLoggedInUser.Checked = True
                ' Constant operands, and any type string not listed above, land here and are shown
                ' as a constant.
                Case Else
                    rbtnConstant.Checked = True
                    txtConstant.Text = operandValue
            End Select
        End If
        ' Called last so the enabled states reflect everything set above, whatever events did or
        ' did not fire during loading.
        UpdateControlStates()
    End Sub

    ''' <summary>Escape closes the dialog as Cancel.</summary>
    Private Sub QueryWhereClauseEditor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Handled on the form because the constructor turned on KeyPreview, so Escape works
        ' whichever control has focus.
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub cmbTableViewQuery_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        PopulateFieldDropDown(cmbTableViewQuery, cmbField, "")
    End Sub

    ''' <summary>
    ''' Passing "" leaves the operand field list with no selection after the table changes.
    ''' </summary>
    Private Sub cmbTableFieldTable_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        PopulateFieldDropDown(cmbTableFieldTable, cmbTableFieldField, "")
    End Sub

    Private Sub cmbOperator_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        UpdateControlStates()
    End Sub

    Private Sub rbtnTableField_Click(ByVal sender As Object, ByVal e As EventArgs)
        UpdateControlStates()
    End Sub

    Private Sub rbtnConstant_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        UpdateControlStates()
    End Sub

    Private Sub rbtnConstant_Click(ByVal sender As Object, ByVal e As EventArgs)
        UpdateControlStates()
    End Sub

    Private Sub rbtnURLQueryString_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        UpdateControlStates()
    End Sub

    Private Sub rbtnURLQueryString_Click(ByVal sender As Object, ByVal e As EventArgs)
        UpdateControlStates()
    End Sub

    Private Sub BuiltInFunctionRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        UpdateControlStates()
    End Sub

    Private Sub BuiltInFunctionRadioButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        UpdateControlStates()
    End Sub

    Private Sub CustomFunctionRadioButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        UpdateControlStates()
    End Sub

    ''' <summary>
    ''' Only the input of the chosen operand kind is enabled. IS NULL and IS NOT NULL take no
    ''' operand, so with them every operand input is disabled.
    ''' </summary>
    Private Sub UpdateControlStates()
        ' With no operator selected the inputs count as taking an operand, so they stay enabled.
        Dim takesOperand As Boolean = OperatorTakesOperand(TryCast(cmbOperator.SelectedItem, ListItem))
        ' Disabling the radio buttons keeps their Checked state, so returning to an operator that
        ' takes an operand restores the earlier choice.
        For Each radio As System.Windows.Forms.RadioButton In New System.Windows.Forms.RadioButton() {rbtnTableField, rbtnConstant, rbtnURLQueryString, BuiltInFunctionRadioButton, CustomFunctionRadioButton, rbtnLoggedInUser}
            radio.Enabled = takesOperand
        Next
        cmbTableFieldTable.Enabled = takesOperand AndAlso rbtnTableField.Checked
        cmbTableFieldField.Enabled = takesOperand AndAlso rbtnTableField.Checked
        txtConstant.Enabled = takesOperand AndAlso rbtnConstant.Checked
        txtURLQueryString.Enabled = takesOperand AndAlso rbtnURLQueryString.Checked
        BuiltInFunctionComboBox.Enabled = takesOperand AndAlso BuiltInFunctionRadioButton.Checked
        CustomFunctionTextBox.Enabled = takesOperand AndAlso CustomFunctionRadioButton.Checked
    End Sub

    Private Function OperatorTakesOperand(ByVal op As ListItem) As Boolean
        ' Compares values rather than item references. For example, ">=" gives True and "IS NOT
        ' NULL" gives False.
        Return op Is Nothing OrElse (op.Value <> IsNullItem.Value AndAlso op.Value <> IsNotNullItem.Value)
    End Function

    ''' <summary>
    ''' Writes the clause into the query: at a new last position in Add mode, in place of the
    ''' edited one in Edit mode. A missing field, operator or operand keeps the dialog open.
    ''' </summary>
    Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim table As ListItem = TryCast(cmbTableViewQuery.SelectedItem, ListItem)
        Dim op As ListItem = TryCast(cmbOperator.SelectedItem, ListItem)
        ' cmbField.Text is checked rather than its selection, so text typed into the field box is
        ' accepted as the field name.
        If table Is Nothing OrElse cmbField.Text = "" OrElse op Is Nothing Then
            MessageBox.Show(Me, "Please select a table, a field and an operator.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' A SortedList keeps the string keys in sorted order, whatever order they are added in.
        Dim fields As New SortedList
        fields("TableAlias") = table.Text
        ' Example: alias "Orders" and field "Id" give "[Orders].[Id]", the same form Load later
        ' splits with FieldPart.
        fields("Field") = "[" & table.Text & "].[" & cmbField.Text & "]"
        fields("Operator") = op.Value
        ' For IS NULL and IS NOT NULL no Operand.Type or Operand.Value key is written at all.
        If OperatorTakesOperand(op) Then
            Dim operandType As String
            Dim operandValue As String = ""
            If rbtnTableField.Checked Then
                operandType = FieldReferenceOperand
                Dim operandTable As ListItem = TryCast(cmbTableFieldTable.SelectedItem, ListItem)
                ' An incomplete table or field choice leaves the value empty, which the check
                ' below reports.
                If operandTable IsNot Nothing AndAlso cmbTableFieldField.Text <> "" Then
                    operandValue = "[" & operandTable.Text & "].[" & cmbTableFieldField.Text & "]"
                End If
            ElseIf rbtnURLQueryString.Checked Then
                operandType = QueryStringOperand
                ' Trimmed, so input made only of spaces counts as empty and is rejected below.
                operandValue = txtURLQueryString.Text.Trim()
            ElseIf BuiltInFunctionRadioButton.Checked Then
                operandType = BuiltInFunctionOperand
                operandValue = BuiltInFunctionComboBox.Text.Trim()
            ElseIf CustomFunctionRadioButton.Checked Then
                operandType = CustomFunctionOperand
                operandValue = CustomFunctionTextBox.Text.Trim()
            ElseIf rbtnLoggedInUser.Checked Then
                operandType = LoggedInUserOperand
                operandValue = LoggedInUserItem.Value
            Else
                ' A constant may be empty: the field is then compared with the empty string.
                operandType = ConstantOperand
                ' Not trimmed, unlike the other kinds, so leading and trailing spaces stay part of
                ' the constant.
                operandValue = txtConstant.Text
            End If
            ' Only a constant may be empty. Every other kind must yield some text before the
            ' clause is accepted.
            If operandValue = "" AndAlso operandType <> ConstantOperand Then
                MessageBox.Show(Me, "Please enter the value to compare the field with.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            fields("Operand.Type") = operandType
            fields("Operand.Value") = operandValue
        End If
        ' A new key is one more than the largest existing key. For example, keys 1, 2 and 5 give
        ' 6, and no keys give 1. Edit mode whose clause no longer exists also adds a new clause
        ' here.
        If ModeField <> EditMode OrElse QueryDefinitionField.GetWhereClause(ClauseIdField) Is Nothing Then
            Dim lastPosition As Integer = 0
            ' CInt on each key assumes the keys convert to integers.
            For Each key As Object In QueryDefinitionField.whereClauses.Keys
                lastPosition = Math.Max(lastPosition, CInt(key))
            Next
            ClauseIdField = lastPosition + 1
        End If
        ' In Edit mode the whole stored dictionary is replaced by the new one, so no key from the
        ' old clause survives.
        QueryDefinitionField.whereClauses(ClauseIdField) = fields
        ' Set only after the clause is stored, so queryExchangeDialogIsOk is True exactly when the
        ' query was changed.
        IsValidField = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>Fills the field list with the columns of the table the alias list has selected.</summary>
    Private Sub PopulateFieldDropDown(ByVal aliasComboBox As System.Windows.Forms.ComboBox, ByVal fieldComboBox As System.Windows.Forms.ComboBox, ByVal selectedField As String)
        ' Cleared first, so the field list is empty whenever no table is selected or no definition
        ' is found.
        fieldComboBox.Items.Clear()
        Dim table As ListItem = TryCast(aliasComboBox.SelectedItem, ListItem)
        If table Is Nothing Then
            Return
        End If
        ' The application's definition of the table, else the table as its database has it.
        Dim connection As BaseClasses.Configuration.DatabaseConnection = New DatabaseConnectionManager().GetConnection(ConnectionName)
        If connection Is Nothing AndAlso PageBuilderWizardDialog.Instance IsNot Nothing Then
            connection = PageBuilderWizardDialog.Instance.CurrentDBConnection
        End If
        ' table.Value holds the table name that the alias maps to, not the alias itself.
        Dim definition As GalvaVik.Designer.SchemaManagement.XmlTableDefinition = PageBuilderBaseWizardStep.GetLinkedOrUnlinkedTableDef(table.Value, connection)
        If definition Is Nothing Then
            Return
        End If
        For Each column As GalvaVik.Designer.SchemaManagement.ColumnDefinition In definition.GetColumns()
            ' Display names are listed, and OK_Click writes the chosen display name into the
            ' clause.
            fieldComboBox.Items.Add(column.DisplayName)
        Next
        ' FindStringExact gives -1 for "" or for a name not in the list, and an index of -1 leaves
        ' nothing selected.
        fieldComboBox.SelectedIndex = fieldComboBox.FindStringExact(selectedField)
    End Sub

    ''' <summary>
    ''' If no item has this value, the selection is left unchanged. Right after Load fills the list,
    ''' that means no operator, and OK then asks for one.
    ''' </summary>
    Private Sub SelectOperator(ByVal operatorValue As String)
        For Each item As ListItem In cmbOperator.Items
            If item.Value = operatorValue Then
                cmbOperator.SelectedItem = item
                Return
            End If
        Next
    End Sub

    ''' <summary>"[Orders].[Id]" gives "Orders".</summary>
    Private Shared Function TablePart(ByVal qualifiedField As String) As String
        Return ImlTableComponent.ExtractUniqueFieldValueAliasFromOperandValue(qualifiedField)
    End Function

    ''' <summary>"[Orders].[Id]" gives "Id".</summary>
    Private Shared Function FieldPart(ByVal qualifiedField As String) As String
        Return ImlTableComponent.ExtractFieldValueFromOperandValue(qualifiedField)
    End Function

    ' The operand kinds a clause stores as its Operand.Type.
    Private Const FieldReferenceOperand As String = "FieldReference"
    Private Const ConstantOperand As String = "Constant"
    Private Const QueryStringOperand As String = "QueryString"
    Private Const BuiltInFunctionOperand As String = "BuiltInFunction"
    Private Const CustomFunctionOperand As String = "CustomFunction"
    ''' <summary>
    ''' The same string as LoggedInUserItem's value, so this kind's type and value are identical.
    ''' </summary>
    Private Const LoggedInUserOperand As String = "LoggedInUserID"
End Class
End Namespace
