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

    Friend ModeField As String
    Friend ClauseIdField As Integer
    Friend IsNewClause As Boolean

    Friend QueryDefinitionField As QueryDefinition
    Friend TableInfo As GalvaVik.Designer.DesignerOptions
    Friend Schema As GalvaVik.Designer.Schema.TableDefinition2
    Friend ConnectionName As String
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
    Friend IsNullItem As New System.Web.UI.WebControls.ListItem("is NULL", "IS NULL")
    Friend IsNotNullItem As New System.Web.UI.WebControls.ListItem("is not NULL", "IS NOT NULL")
    Friend LikeItem As New System.Web.UI.WebControls.ListItem("is like", "LIKE")
    Friend NotLikeItem As New System.Web.UI.WebControls.ListItem("is not like", "NOT LIKE")
    Friend StartsWithItem As New System.Web.UI.WebControls.ListItem("starts with", "LIKE START_WITH")
    Friend EndsWithItem As New System.Web.UI.WebControls.ListItem("ends with", "LIKE END_WITH")
    Friend ContainsItem As New System.Web.UI.WebControls.ListItem("contains", "contains")
    Friend DoesNotContainItem As New System.Web.UI.WebControls.ListItem("does not contain", "does not contain")

    ''' <summary>
    ''' Stays False unless something sets it, so a dialog closed without setting it reports not OK
    ''' through queryExchangeDialogIsOk.
    ''' </summary>
    Friend IsValidField As Boolean = False
    Friend LoggedInUserItem As New System.Web.UI.WebControls.ListItem("LoggedInUserID", "LoggedInUserID")

    Friend Sub New(ByRef queryDefinition As QueryDefinition, ByRef tableInfoValue As GalvaVik.Designer.DesignerOptions, _
                   ByRef schemaValue As GalvaVik.Designer.Schema.TableDefinition2, ByVal connectionNameValue As String, ByVal queryName As String, _
                   ByVal mode As String, ByVal clauseIdValue As Integer, ByVal title As String)
        MyBase.New()
        ' The wait cursor covers only initialization; Finally restores the default cursor even if
        ' InitializeComponent throws.
        Try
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
        AddHandler cmbTableViewQuery.SelectedValueChanged, AddressOf cmbTableViewQuery_SelectedValueChanged
        AddHandler cmbOperator.SelectedIndexChanged, AddressOf cmbOperator_SelectedIndexChanged
        AddHandler rbtnTableField.Click, AddressOf rbtnTableField_Click
        AddHandler cmbTableFieldTable.SelectedValueChanged, AddressOf cmbTableFieldTable_SelectedValueChanged
        AddHandler rbtnConstant.CheckedChanged, AddressOf rbtnConstant_CheckedChanged
        AddHandler rbtnConstant.Click, AddressOf rbtnConstant_Click
        AddHandler rbtnURLQueryString.CheckedChanged, AddressOf rbtnURLQueryString_CheckedChanged
        AddHandler rbtnURLQueryString.Click, AddressOf rbtnURLQueryString_Click
        AddHandler BuiltInFunctionRadioButton.CheckedChanged, AddressOf BuiltInFunctionRadioButton_CheckedChanged
        AddHandler BuiltInFunctionRadioButton.Click, AddressOf BuiltInFunctionRadioButton_Click
        AddHandler CustomFunctionRadioButton.Click, AddressOf CustomFunctionRadioButton_Click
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

    Friend Property ClauseId() As Integer
        Get
            Return Me.ClauseIdField
        End Get
        Set(ByVal Value As Integer)
            Me.ClauseIdField = Value
        End Set
    End Property

    Friend ReadOnly Property queryExchangeDialogIsOk() As Boolean
        Get
            Return IsValidField
        End Get
    End Property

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
        Dim aliasDictionary As System.Collections.IDictionary = QueryDefinitionField.GetAllTableAliases()
        Dim entry As DictionaryEntry

        If tableFieldComboBox Is Nothing Then
            Throw New ArgumentNullException("tableDropDownList")
        End If

        tableFieldComboBox.Items.Clear()

        'Suspend the changing of the combo box:
        tableFieldComboBox.SuspendLayout()

        Dim listItem As ListItem
        'Start from scratch:
        tableFieldComboBox.Items.Clear()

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
                    tableFieldComboBox.SelectedItem = listItem
                End If
            End If
        End While

        ' False defers the pending layout instead of forcing it now.
        tableFieldComboBox.ResumeLayout(False)
    End Sub

    Private Function GetTableNameFromAlias(ByVal aliasName As String) As String
        Dim aliasDictionary As System.Collections.IDictionary = QueryDefinitionField.GetAllTableAliases()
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

End Class
End Namespace
