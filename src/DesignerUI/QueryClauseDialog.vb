' Builds and edits one filter clause of a query definition: a left table field, a comparison
' operator and an optional operand, which is another field, a constant, a URL query string value,
' a custom function or the logged-in user. The operator list and the operand-kind options all
' route through SetControlAbility, which enables only the inputs that the current choice uses. On
' OK, the choices are packed into a SortedList and stored in the query's whereClauses under
' Position. Expression and IsModified are set at the same time for the caller to read once the
' dialog closes. The shared helpers read such clause dictionaries back and map table names to the
' query's aliases.
Imports GalvaVik.Designer
Imports GalvaVik.Designer.CodeGenerator
Imports GalvaVik.Designer.Schema

Namespace DesignerUI

    Partial Class QueryClauseDialog

        ''' <summary>
        ''' Set by OK to text such as "o.Total &gt; 100", meaning alias, field, operator value and
        ''' operand.
        ''' </summary>
        Friend ExpressionValue As String

        Friend Const AddLabel As String = "Add"
        Friend Const EditLabel As String = "Edit"

        Friend Const ServerSelectionMessage As String = "Please select a server and database."
        Friend Const MissingServerMessage As String = "Missing server or database"

        ''' <summary>
        ''' Key of the whereClauses entry that OK writes. A value of 0 or less makes OK append a new
        ''' entry after the highest existing key.
        ''' </summary>
        Friend PositionValue As Integer
        Friend IsModifiedValue As Boolean = False
        ''' <summary>
        ''' Caches IsProprietoryRoles: -1 means not yet resolved, 0 means False and 1 means True.
        ''' </summary>
        Friend RoleModeCache As Integer = -1
        Friend Const DatabaseConnectionKey As String = "DatabaseConnection"
        Friend OwnerDialog As TagBinderBase
        ''' <summary>
        ''' May be Nothing; OK creates a new QueryDefinition before storing the clause.
        ''' PopulateTableDropDown reads it without a check.
        ''' </summary>
        Friend Query As ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition
        Friend Context As GalvaVik.Designer.Schema.TableDefinition2

        ''' <summary>
        ''' Each item shows its Text in the operator list, while its Value goes into the clause's
        ''' "Operator" entry and into Expression. For example, "is greater than" stores "&gt;".
        ''' </summary>
        Friend OperatorEqual As New System.Web.UI.WebControls.ListItem("is equal to", "=")
        Friend OperatorNotEqual As New System.Web.UI.WebControls.ListItem("is not equal to", "!=")
        Friend OperatorLessThan As New System.Web.UI.WebControls.ListItem("is less than", "<")
        Friend OperatorGreaterThan As New System.Web.UI.WebControls.ListItem("is greater than", ">")
        Friend OperatorLessOrEqual As New System.Web.UI.WebControls.ListItem("is less than or equal to", "<=")
        Friend OperatorGreaterOrEqual As New System.Web.UI.WebControls.ListItem("is greater than or equal to", ">=")
        Friend OperatorIsNull As New System.Web.UI.WebControls.ListItem("is NULL", "IS NULL")
        Friend OperatorIsNotNull As New System.Web.UI.WebControls.ListItem("is not NULL", "IS NOT NULL")
        Friend OperatorLike As New System.Web.UI.WebControls.ListItem("is like", "LIKE")
        Friend OperatorNotLike As New System.Web.UI.WebControls.ListItem("is not like", "NOT LIKE")
        Friend OperatorStartsWith As New System.Web.UI.WebControls.ListItem("starts with", "LIKE START_WITH")
        Friend OperatorEndsWith As New System.Web.UI.WebControls.ListItem("ends with", "LIKE END_WITH")
        Friend OperatorContains As New System.Web.UI.WebControls.ListItem("contains", "contains")
        Friend OperatorNotContains As New System.Web.UI.WebControls.ListItem("does not contain", "does not contain")
        ''' <summary>
        ''' This item is not offered as an operator. OK uses its Value as both operand type and
        ''' operand value when the logged-in-user option is checked.
        ''' </summary>
        Friend OperatorLoggedInUser As New System.Web.UI.WebControls.ListItem("LoggedInUserID", "LoggedInUserID")

        Friend Server As ListItem2
        Friend Database As ListItem2
        Friend CurrentContext As GalvaVik.Designer.Schema.TableDefinition2
        Friend InitialValue As String
        ''' <summary>
        ''' Table alias key that PopulateTableDropDown leaves out of the table list.
        ''' </summary>
        Friend ExcludedTableAlias As String
        Friend Options As DesignerOptions

        Friend DialogKindValue As DialogType

        Friend Sub New(ByVal serverItem As ListItem2, ByVal databaseItem As ListItem2, _
                Optional ByVal NeedQuery As Boolean = True)
            MyBase.New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' This runs before the handlers below are attached, so selecting the default operator
            ' inside it does not raise OperatorListControl_SelectedValueChanged.
            ' SetupSupportedOperators therefore refreshes the enablement itself.
            SetupSupportedOperators(NeedQuery)

            Me.Server = serverItem
            Me.Database = databaseItem

            ' With KeyPreview set, the form sees key events before the focused control does.
            Me.KeyPreview = True

            ' Add any initialization after the InitializeComponent() call

            Reset()

            ' Each of these handlers only re-runs SetControlAbility, so a change of operator or
            ' operand kind immediately enables the matching inputs.
            AddHandler OperatorListControl.SelectedValueChanged, AddressOf OperatorListControl_SelectedValueChanged
            AddHandler TableFieldOptionControl.Click, AddressOf TableFieldOptionControl_Click
            AddHandler ConstantOptionControl.Click, AddressOf ConstantOptionControl_Click
            AddHandler UrlQueryStringOptionControl.Click, AddressOf UrlQueryStringOptionControl_Click
            AddHandler CustomFunctionOptionControl.Click, AddressOf CustomFunctionOptionControl_Click
            AddHandler OkButtonControl.Click, AddressOf OkButtonControl_Click
        End Sub

        Friend Property Expression() As String
            Get
                Return ExpressionValue
            End Get
            Set(ByVal value As String)
                ExpressionValue = value
            End Set
        End Property

        Friend Property Position() As Integer
            Get
                Return PositionValue
            End Get
            Set(ByVal value As Integer)
                PositionValue = value
            End Set
        End Property

        Friend Property IsModified() As Boolean
            Get
                Return IsModifiedValue
            End Get
            Set(ByVal value As Boolean)
                IsModifiedValue = value
            End Set
        End Property

        Friend ReadOnly Property IsProprietoryRoles() As Boolean
            Get
                ' The provider is looked up once. "ActiveDirectory" and "None" give False, while
                ' "ProprietoryRoles" and any other value give True. Later reads answer from the
                ' cache.
                If (Me.RoleModeCache = -1) Then
                    Dim roleMgmtLibraryType As String = DesignerContext.GetRoleSecurityProvider()
                    If roleMgmtLibraryType = "ActiveDirectory" Then
                        Me.RoleModeCache = 0
                        Return False
                    ElseIf roleMgmtLibraryType = "ProprietoryRoles" Then
                        Me.RoleModeCache = 1
                        Return True
                    ElseIf roleMgmtLibraryType = "None" Then
                        Me.RoleModeCache = 0
                        Return False
                    Else
                        Me.RoleModeCache = 1
                        Return True
                    End If
                Else
                    If (Me.RoleModeCache = 0) Then
                        Return False
                    Else
                        Return True
                    End If
                End If
            End Get
        End Property

        Friend Shared Function RemoveDatabaseConnection(ByVal dict As IDictionary) As Boolean

            ' IDictionary.Remove leaves the dictionary unchanged and throws nothing when the key
            ' is absent.
            dict.Remove(DatabaseConnectionKey)

        End Function

        ' This function converts the property bag to the local variables.
        Friend Shared Function GetDatabaseConnection(ByVal dict As IDictionary) As BaseClasses.Configuration.DatabaseConnection

            ' A missing key yields Nothing from the IDictionary indexer, so the result is Nothing
            ' rather than an exception.
            Return CType(dict(DatabaseConnectionKey), BaseClasses.Configuration.DatabaseConnection)

        End Function


        ''' <summary>
        ''' Returns the table alias behind the clause's "Field" and, for a field reference operand,
        ''' the alias behind "Operand.Value". The result is one or two entries, or none.
        ''' </summary>
        Friend Shared Function GetOperandFieldNames(ByVal dict As IDictionary, ByVal q As ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition) As ArrayList

            Dim field As String = ""
            Dim field2 As String = ""
            Dim values As New ArrayList()

            Try
                Dim lhsType As String = DirectCast(dict("Operand.Type"), String)

                Dim fieldName As String = DirectCast(dict("Field"), String)
                field = ResolveFieldAlias(fieldName, q)
                values.Add(field)

                ' The comparison ignores case, so "fieldreference" also counts. An empty operand
                ' value adds no second entry.
                If (BaseClasses.Utils.StringUtils.InvariantUCase(lhsType).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("FieldReference"))) Then
                    Dim operandValue As String = DirectCast(dict("Operand.Value"), String)
                    If Not operandValue = "" Then
                        field2 = ResolveFieldAlias(operandValue, q)
                        values.Add(field2)
                    End If
                End If
            Catch e As Exception
                ' Any failure, such as a value that is not a String, empties the list, so callers
                ' never get a partial result.
                values.Clear()
            End Try

            Return values

        End Function

        ''' <summary>
        ''' Works the same way as GetOperandFieldNames, reusing fieldName for the operand value.
        ''' </summary>
        Friend Shared Function CollectOperandFieldNames(ByVal dict As IDictionary, ByVal q As ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition) As ArrayList

            Dim field As String = ""
            Dim field2 As String = ""
            Dim values As New ArrayList()

            Try
                Dim lhsType As String = DirectCast(dict("Operand.Type"), String)

                Dim fieldName As String = DirectCast(dict("Field"), String)
                field = ResolveFieldAlias(fieldName, q)
                values.Add(field)

                If (BaseClasses.Utils.StringUtils.InvariantUCase(lhsType).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("FieldReference"))) Then
                    fieldName = DirectCast(dict("Operand.Value"), String)
                    If Not fieldName = "" Then
                        field2 = ResolveFieldAlias(fieldName, q)
                        values.Add(field2)
                    End If
                End If
            Catch e As Exception
                values.Clear()
            End Try

            Return values

        End Function

        ''' <summary>
        ''' With no query, the name comes back unchanged. Example: with TableAliases holding
        ''' "Orders" mapped to "o", passing "orders" matches the key without regard to case. The
        ''' lookup then uses the name as passed.
        ''' </summary>
        Friend Shared Function ResolveTableAlias(ByVal query As ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition, ByVal tableNameConstant As String) As String

            If (query Is Nothing) Then
                Return tableNameConstant
            End If

            Dim key As String
            For Each key In query.TableAliases.Keys
                ' Both sides are lower-cased invariantly, so the match does not depend on culture
                ' or case.
                If (BaseClasses.Utils.StringUtils.InvariantLCase(key) = BaseClasses.Utils.StringUtils.InvariantLCase(tableNameConstant)) Then

                    ' Get the value (Alias).
                    Return CStr(query.TableAliases()(tableNameConstant))
                End If

            Next key

            ' If code is here, no matches
            Return tableNameConstant

        End Function


        ''' <summary>
        ''' Appends one ListItem per alias of Query, with the alias key as text and its value as
        ''' value. Items already in the list are kept. The entry whose key equals db becomes
        ''' selected.
        ''' </summary>
        Friend Sub PopulateTableDropDown(ByVal db As String, ByRef tableDropDownList As ComboBox)

            Dim entry As System.Collections.DictionaryEntry
            Dim allPages As IDictionary = Me.Query.GetAllTableAliases()

            ' This check follows the GetAllTableAliases call above, so a Nothing Query fails
            ' before it.
            If (tableDropDownList Is Nothing) Then
                Throw New ArgumentNullException("tableDropDownList")
            End If
            tableDropDownList.SuspendLayout()

            Dim item As System.Web.UI.WebControls.ListItem
            For Each entry In allPages

                ' The comparison is exact, so the excluded alias must match the key character for
                ' character.
                If (CStr(entry.Key) <> Me.ExcludedTableAlias) Then
                    item = New System.Web.UI.WebControls.ListItem(CStr(entry.Key), CStr(entry.Value))

                    tableDropDownList.Items.Add(item)

                    If (CStr(entry.Key) = db) Then

                        tableDropDownList.SelectedItem = item

                    End If
                End If
            Next entry
            tableDropDownList.ResumeLayout(False)
        End Sub

        Friend Property DialogKind() As DialogType
            Get
                Return DialogKindValue
            End Get
            Set(ByVal value As DialogType)
                DialogKindValue = value
            End Set
        End Property

        Private Sub commandObjectCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoggedInUserOptionControl.Click
            SetControlAbility()
        End Sub

        ''' <summary>
        ''' NameEncoder takes the table part of a qualified field name, and ResolveTableAlias maps
        ''' it, so the result is a table name or alias, not a field name.
        ''' </summary>
        Friend Shared Function ResolveFieldAlias(ByVal newFieldName As String, ByVal query As ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition) As String

            Dim newAliasName As String = ""
            newAliasName = NameEncoder.GetUnqualifiedTableNameFromFieldName(newFieldName)

            Dim value As String = ""
            value = ResolveTableAlias(query, newAliasName)

            Return value


        End Function

        ''' <summary>
        ''' Returns the field part of a qualified field name via NameEncoder.
        ''' </summary>
        Private Function GetTableAliasFromName(ByVal newField As String) As String
            Return NameEncoder.GetFieldNameFromQualifiedFieldName(newField)
        End Function


        Private Sub AddCustomFunction(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisplayStyleHelpIconControl.Click
            HelpLauncher.ShowHelpTopic(Me, "CustomFunctions")

        End Sub

        Private Sub AddSelFilterEx(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpButtonControl.Click
            HelpLauncher.ShowHelpTopic(Me, "FilterClauseEditor")
        End Sub

        ''' <summary>
        ''' Sorts the list and keeps the previous choice where it can. The old item's text and value
        ''' are remembered, and after sorting the item with both equal is reselected at its new
        ''' index. When no match is found, the selection is left as the sort left it. Without
        ''' respectSelectedIndex, or with nothing selected, the first item is chosen.
        ''' </summary>
        Private Sub SelectDefaultCustomFunctionPrefix(ByRef customCommandDropDownList As System.Windows.Forms.ComboBox, ByVal respectSelectedIndex As Boolean)

            Dim cItemSelected As Boolean = False
            Dim cVal, cText As String

            If respectSelectedIndex AndAlso Not (customCommandDropDownList.SelectedItem Is Nothing) Then

                cItemSelected = True
                cVal = CType(customCommandDropDownList.SelectedItem, System.Web.UI.WebControls.ListItem).Value
                cText = CType(customCommandDropDownList.SelectedItem, System.Web.UI.WebControls.ListItem).Text

            End If

            ' Setting Sorted reorders the items, which can move the selected item to another
            ' index; that is why it is searched for below.
            customCommandDropDownList.Sorted = True

            ' Try and retain the old selected value
            Dim i As Integer

            Dim ci As System.Web.UI.WebControls.ListItem
            ' Example: "Max" at index 2 moves to index 1 after sorting, and the loop selects index
            ' 1.
            If (respectSelectedIndex) AndAlso (cItemSelected = True) Then
                i = 0
                For Each ci In customCommandDropDownList.Items

                    If (ci.Text = cText AndAlso _
                        ci.Value = cVal) Then
                        customCommandDropDownList.SelectedIndex = i
                        Return
                    End If

                    i = i + 1
                Next

                Return

            Else

                customCommandDropDownList.SelectedIndex = 0

            End If

        End Sub


        Private Sub OpenBuiltinFunctions(ByVal sender As Object, ByVal e As System.EventArgs)
            HelpLauncher.ShowHelpTopic(Me, "BuiltInFunctions")
        End Sub

        Private Sub OpenUrlDataAcquisition(ByVal sender As Object, ByVal e As System.EventArgs) Handles UrlQueryStringHelpIconControl.Click
            HelpLauncher.ShowHelpTopic(Me, "UsingURLParameters")

        End Sub

        Private Sub OpenUrlDataButtonCustomFn(ByVal sender As Object, ByVal e As System.EventArgs)
            HelpLauncher.ShowHelpTopic(Me, "UsingURLParameters")
        End Sub

        Friend Function GetQuery() As ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition
            Return Query
        End Function

        Private Sub OpenFindButtonWizardVideo(ByVal sender As Object, ByVal e As System.EventArgs) Handles VideoButtonControl.Click
            HelpLauncher.OpenVideos("Video:CreatingDataFilter")

        End Sub

        ''' <summary>
        ''' Fills the operator list. A field reference operand joins to another table of the query,
        ''' so without a query (NeedQuery False) the table field operand is not offered.
        ''' </summary>
        Private Sub SetupSupportedOperators(ByVal needQuery As Boolean)
            ' The list is cleared first, so calling this again does not duplicate operators.
            OperatorListControl.Items.Clear()
            For Each item As System.Web.UI.WebControls.ListItem In New System.Web.UI.WebControls.ListItem() { _
                    OperatorEqual, OperatorNotEqual, OperatorLessThan, OperatorGreaterThan, OperatorLessOrEqual, OperatorGreaterOrEqual, _
                    OperatorIsNull, OperatorIsNotNull, OperatorLike, OperatorNotLike, OperatorStartsWith, OperatorEndsWith, _
                    OperatorContains, OperatorNotContains}
                OperatorListControl.Items.Add(item)
            Next
            OperatorListControl.SelectedItem = OperatorEqual
            ' A field reference operand needs the query's tables, so without a query that option
            ' is disabled. The constant option is checked instead so that some operand kind stays
            ' selected.
            TableFieldOptionControl.Enabled = needQuery
            If Not needQuery Then
                ConstantOptionControl.Checked = True
            End If
            SetControlAbility()
        End Sub

        Private Sub OperatorListControl_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            SetControlAbility()
        End Sub

        Private Sub TableFieldOptionControl_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            SetControlAbility()
        End Sub

        Private Sub ConstantOptionControl_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            SetControlAbility()
        End Sub

        Private Sub UrlQueryStringOptionControl_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            SetControlAbility()
        End Sub

        Private Sub CustomFunctionOptionControl_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            SetControlAbility()
        End Sub

        ''' <summary>The operator is one that compares the field with an operand (not IS NULL or IS NOT NULL).</summary>
        Private Function TakesOperand() As Boolean
            Dim op As System.Web.UI.WebControls.ListItem = TryCast(OperatorListControl.SelectedItem, System.Web.UI.WebControls.ListItem)
            ' With no operator selected, the result is True, so the operand inputs stay enabled.
            Return op Is Nothing OrElse (op.Value <> OperatorIsNull.Value AndAlso op.Value <> OperatorIsNotNull.Value)
        End Function

        ''' <summary>Only the input of the chosen operand kind is enabled; none when the operator takes no operand.</summary>
        Private Sub SetControlAbility()
            Dim takes As Boolean = TakesOperand()
            ConstantOptionControl.Enabled = takes
            UrlQueryStringOptionControl.Enabled = takes
            CustomFunctionOptionControl.Enabled = takes
            LoggedInUserOptionControl.Enabled = takes
            ' The right field selector also needs the field option to be enabled, so it stays off
            ' when the dialog was built without a query, even if that option is checked.
            RightFieldGroupControl.Enabled = takes AndAlso TableFieldOptionControl.Enabled AndAlso TableFieldOptionControl.Checked
            ConstantTextControl.Enabled = takes AndAlso ConstantOptionControl.Checked
            UrlQueryStringTextControl.Enabled = takes AndAlso UrlQueryStringOptionControl.Checked
            CustomFunctionTextControl.Enabled = takes AndAlso CustomFunctionOptionControl.Checked
        End Sub

        ''' <summary>
        ''' Writes the clause into the query at Position (a new last position when Position is 0 or
        ''' free), sets Expression to its text and IsModified, and closes with OK. A missing field or
        ''' operand keeps the dialog open.
        ''' </summary>
        Private Sub OkButtonControl_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Reading the left selector first lets a missing table, field or operator stop the
            ' click before any clause is built. In that case the dialog stays open and the query
            ' is left untouched.
            Dim tableName As String = LeftFieldGroupControl.DatabaseGroupTableField.CurrentTable
            Dim fieldName As String = SelectedFieldName(LeftFieldGroupControl)
            Dim op As System.Web.UI.WebControls.ListItem = TryCast(OperatorListControl.SelectedItem, System.Web.UI.WebControls.ListItem)
            If tableName = "" OrElse fieldName = "" OrElse op Is Nothing Then
                MessageBox.Show(Me, "Please select a table, a field and an operator.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' Example: table "Orders" with alias "o", field "Total", operator ">" and constant
            ' "100" give Field "[o].[Total]" and the text "o.Total > 100".
            Dim aliasName As String = ResolveTableAlias(Me.Query, tableName)
            Dim fields As New SortedList
            fields("TableAlias") = aliasName
            fields("Field") = "[" & aliasName & "].[" & fieldName & "]"
            fields("Operator") = op.Value
            Dim text As String = aliasName & "." & fieldName & " " & op.Value
            ' IS NULL and IS NOT NULL skip this block, so their clauses have no "Operand.Type" or
            ' "Operand.Value" entry.
            If TakesOperand() Then
                Dim operandType As String
                Dim operandValue As String
                ' A field reference counts only while its option is enabled. Otherwise the option
                ' order below decides: query string, then custom function, then logged-in user,
                ' and finally constant.
                If TableFieldOptionControl.Checked AndAlso TableFieldOptionControl.Enabled Then
                    Dim operandTable As String = RightFieldGroupControl.DatabaseGroupTableField.CurrentTable
                    Dim operandField As String = SelectedFieldName(RightFieldGroupControl)
                    operandType = "FieldReference"
                    operandValue = ""
                    ' If either the table or the field is missing, operandValue stays "" and the
                    ' check below keeps the dialog open.
                    If operandTable <> "" AndAlso operandField <> "" Then
                        operandValue = "[" & ResolveTableAlias(Me.Query, operandTable) & "].[" & operandField & "]"
                    End If
                ElseIf UrlQueryStringOptionControl.Checked Then
                    operandType = "QueryString"
                    operandValue = UrlQueryStringTextControl.Text.Trim()
                ElseIf CustomFunctionOptionControl.Checked Then
                    operandType = "CustomFunction"
                    operandValue = CustomFunctionTextControl.Text.Trim()
                ElseIf LoggedInUserOptionControl.Checked Then
                    operandType = OperatorLoggedInUser.Value
                    operandValue = OperatorLoggedInUser.Value
                Else
                    operandType = "Constant"
                    operandValue = ConstantTextControl.Text
                End If
                ' Only a constant may be empty. It is stored as "", and Expression then ends with
                ' a space.
                If operandValue = "" AndAlso operandType <> "Constant" Then
                    MessageBox.Show(Me, "Please enter the value to compare the field with.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                fields("Operand.Type") = operandType
                fields("Operand.Value") = operandValue
                text &= " " & operandValue
            End If
            If Me.Query Is Nothing Then
                Me.Query = New ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition()
            End If
            ' A positive Position is used as given, even when no clause is stored there yet. Only
            ' 0 or less is replaced. Example: with keys 1, 2 and 5 and Position 0, the new clause
            ' goes to 6.
            If Me.Position <= 0 OrElse Me.Query.GetWhereClause(Me.Position) Is Nothing Then
                Dim lastPosition As Integer = 0
                For Each key As Object In Me.Query.whereClauses.Keys
                    ' Each key must convert to Integer, or CInt throws here.
                    lastPosition = Math.Max(lastPosition, CInt(key))
                Next
                If Me.Position <= 0 Then Me.Position = lastPosition + 1
            End If
            ' An existing clause at this Position is replaced, not merged.
            Me.Query.whereClauses(Me.Position) = fields
            Me.Expression = text
            Me.IsModified = True
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        ''' <summary>The field chosen in the selector, "" while its placeholder is selected.</summary>
        Private Shared Function SelectedFieldName(ByVal selector As FieldSelectorControl) As String
            ' Index 0 is the placeholder entry, and -1 means nothing is selected. Both give "".
            If selector.FieldSelectorComboBoxField.SelectedIndex <= 0 Then
                Return ""
            End If
            Return selector.FieldSelectorComboBoxField.Text
        End Function

        ''' <summary>
        ''' The numeric values are fixed explicitly, so code that stores or compares them as Integer
        ''' keeps working if members are reordered.
        ''' </summary>
        Friend Enum DialogType As Integer

            PanelWizard = 0

            QueryWizard = 1

            PropertiesDialog = 2

        End Enum
    End Class
End Namespace
