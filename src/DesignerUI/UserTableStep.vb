' A wizard step for choosing the table of users and which of its columns hold the user ID,
' password and user name. A shared server/database/table group control drives the flow: a server
' change or database change clears and locks the three field combo boxes, and a table change
' refills them from the group's field list. The constructor pre-selects the user table already
' linked in the schema, replaying server, then database, then table, so the stored column choices
' come back. The properties expose the current picks, and OnValidateStep blocks moving on until a
' valid table and all three columns are chosen.
#Region " Imports "

Imports System.ComponentModel
Imports System.Resources
Imports System.Reflection
Imports System.Security

Imports System.Data.SqlClient

Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.Designer.SchemaManagement.Common
Imports GalvaVik.Planning

Imports TSWizards


#End Region

Namespace DesignerUI
    Partial Public Class UserTableStep
        Inherits TSWizards.BaseStep


#Region " Initialization "

        'Sets the inital state of the forms
        Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Order matters here: handlers are attached before any programmatic selection so index
            ' changes still reach this step. The server list is loaded before GetCurrentUserData
            ' tries to select a saved server in it.
            Me.CustomizeTableDatabaseGroup()
            Me.PopulateTableDatabaseGroup()
            GetCurrentUserData()

        End Sub

        ''' <summary>
        ''' The three Current* properties return the column names read from the linked user-table
        ''' definition, not what is shown in the combo boxes; each is "" when no user table was
        ''' found.
        ''' </summary>
        Public ReadOnly Property CurrentUserIDField() As String
            Get
                Return _currentUserIDField
            End Get
        End Property

        Public ReadOnly Property CurrentUserPasswordField() As String
            Get
                Return _currentPasswordField
            End Get
        End Property

        Public ReadOnly Property CurrentUserNameField() As String
            Get
                Return _currentUserNameField
            End Get
        End Property

        ''' <summary>
        ''' Uses the selected combo entry's Value when there is one, otherwise falls back to the
        ''' stored column name, so an empty or cleared combo still reports the saved choice.
        ''' UserPasswordField and UserNameField below work the same way.
        ''' </summary>
        Public ReadOnly Property UserIDField() As String
            Get
                If Not cmbUserIDField.SelectedItem Is Nothing Then
                    Return CType(cmbUserIDField.SelectedItem, System.Web.UI.WebControls.ListItem).Value
                Else
                    Return _currentUserIDField
                End If
            End Get
        End Property

        Public ReadOnly Property UserPasswordField() As String
            Get
                If Not cmbPasswordField.SelectedItem Is Nothing Then
                    Return CType(cmbPasswordField.SelectedItem, System.Web.UI.WebControls.ListItem).Value
                Else
                    Return _currentPasswordField
                End If
            End Get
        End Property

        Public ReadOnly Property UserNameField() As String
            Get
                If Not cmbUserNameField.SelectedItem Is Nothing Then
                    Return CType(cmbUserNameField.SelectedItem, System.Web.UI.WebControls.ListItem).Value
                Else
                    Return _currentUserNameField
                End If
            End Get
        End Property


        Private Sub PopulateTableDatabaseGroup()
            tblDBGroup.InitializeServerList(False)
        End Sub

        Private Sub CustomizeTableDatabaseGroup()
            Dim infotext As String = "Select the database containing the user table."
            Dim infotext2 As String = "Select the table that contains your list of users."

            'reset the Info Tip text: must do this whenever a new tableDatabaseGroup control is created.
            tblDBGroup.InfoTipDatabase.InfoText = infotext
            tblDBGroup.InfoTipTable.InfoText = infotext2

            ' With UseMnemonic on, an ampersand in the label text marks an access key instead of
            ' being drawn literally.
            tblDBGroup.lblDatabase.UseMnemonic = True
            tblDBGroup.lblTable.UseMnemonic = True

            'add event handlers for the table/db/server group
            AddHandler tblDBGroup.cmbTable.SelectedIndexChanged, AddressOf tblDBGroup_cmbUserTable_SelectedIndexChanged
            AddHandler tblDBGroup.cmbDatabase.SelectedIndexChanged, AddressOf tblDBGroup_cmbDatabase_SelectedIndexChanged
            AddHandler tblDBGroup.cmbServers.SelectedIndexChanged, AddressOf tblDBGroup_cmbServer_SelectedIndexChanged
        End Sub


        ''' <summary>
        ''' Returns True at once for a table that is already linked; otherwise the result of asking
        ''' the group to link the current selection.
        ''' </summary>
        Public Function LinkTableIfNecessary() As Boolean
            If Me.tblDBGroup.IsSelectedTableLinked Then
                Return True
            End If

            Return Me.tblDBGroup.LinkSelectedTable(False)
        End Function

#End Region

        ''' <summary>
        ''' The three combos are switched together, so a field can only be picked once a table has
        ''' loaded successfully.
        ''' </summary>
        Private Sub EnableFieldSelection(ByVal enabled As Boolean)
            cmbUserNameField.Enabled = enabled
            cmbPasswordField.Enabled = enabled
            cmbUserIDField.Enabled = enabled
        End Sub

        ''' <summary>
        ''' An empty string means no stored choice; PopulateFieldLists checks for "" before trying
        ''' to reselect a saved column.
        ''' </summary>
        Private _currentUserIDField As String = ""
        Private _currentPasswordField As String = ""
        Private _currentUserNameField As String = ""

        'Get the current state of the forms, but if the current state has not been set,
        'populate the combo boxes with the most likely fields.
        Private Sub GetCurrentUserData()
            ' Only definitions whose type is a user type or VIRTUAL, and whose Definition is
            ' flagged as a user table, are used. When several qualify, each one overwrites the
            ' saved table, connection and column names, and the selection is replayed for each.
            Dim tableDefinitions() As XmlTableDefinition = SchemaMgr.GetCurrentlyLinkedTableDefinitions
            Dim tableDefinition As XmlTableDefinition
            Dim currentTable As String = ""
            Dim currentDatabase As String = ""
            Dim currentServer As String = ""

            Dim i As Integer = 0

            For i = 0 To tableDefinitions.Length - 1
                tableDefinition = tableDefinitions(i)
                currentTable = tableDefinition.TableName
                currentDatabase = tableDefinition.Connection.DatabaseName
                currentServer = tableDefinition.Connection.DatabaseServer

                Dim def As Definition = tableDefinition.Definition

                If Definition.isUserType(tableDefinition.Type.ToString) OrElse tableDefinition.Type = Definition.TABLETYPES.VIRTUAL Then
                    If Not def.GetIsUserTable Then
                        Continue For
                    End If

                    ' Recording the last table here is what later lets PopulateFieldLists and the
                    ' table handler tell "same table as saved" from "newly chosen table".
                    tblDBGroup.SetLastTable(currentTable)
                    tblDBGroup.SetLastDatabase(currentDatabase)
                    tblDBGroup.SetLastServer(currentServer)

                    'ONLY set the current settings if they haven't been set already.
                    _currentUserIDField = def.GetUserUserIDField
                    _currentPasswordField = def.GetUserPasswordField
                    _currentUserNameField = def.GetUserUserNameField

                    ' The replay is a chain: the database is tried only if the server was found,
                    ' and the table only if the database was. SelectTable ends in the table
                    ' handler, which fills the field combos and reselects the saved columns
                    ' because the table equals LastTable.
                    If _
                      _
                      Not "" = _
                      tblDBGroup.LastServer Then
                        If _
                           SelectServer(tblDBGroup.LastServer) _
                           Then
                            If (SelectDatabase(tblDBGroup.LastDatabase)) Then
                                SelectTable(tblDBGroup.LastTable)
                            End If
                        End If
                    End If
                End If
            Next
        End Sub


        Private Sub PopulateFieldLists()

            ' A combo is refilled only when it is empty or the selected table differs from
            ' LastTable. For example, with LastTable "Users", reselecting "Users" with filled
            ' combos leaves the user's current picks untouched.
            If _
              cmbUserNameField.Items.Count = 0 OrElse _
               _
              CType(tblDBGroup.cmbTable.SelectedItem, RichListItem).Value <> tblDBGroup.LastTable Then
                RoleBasedSecurityWizardUtils.PopulateFieldList(CType(tblDBGroup.cmbTable.SelectedItem, RichListItem).Value, _
                                      cmbUserNameField, True)
                ' Index 0 is set first as a default. For the saved table, FindStringExact then
                ' replaces it; if the saved column no longer exists it returns -1, which leaves
                ' the combo with no selection.
                If _currentUserNameField <> "" Then
                    cmbUserNameField.SelectedIndex = 0
                    If CType(tblDBGroup.cmbTable.SelectedItem, RichListItem).Value = tblDBGroup.LastTable Then
                        cmbUserNameField.SelectedIndex = cmbUserNameField.FindStringExact(_currentUserNameField)
                    End If
                End If
            End If

            If _
              cmbPasswordField.Items.Count = 0 OrElse _
               _
              CType(tblDBGroup.cmbTable.SelectedItem, RichListItem).Value <> tblDBGroup.LastTable Then
                RoleBasedSecurityWizardUtils.PopulateFieldList(CType(tblDBGroup.cmbTable.SelectedItem, RichListItem).Value, _
                                      cmbPasswordField, True)
                If _currentPasswordField <> "" Then
                    cmbPasswordField.SelectedIndex = 0
                    If _
                      CType _
                        (tblDBGroup.cmbTable.SelectedItem, RichListItem).Value = tblDBGroup.LastTable Then
                        cmbPasswordField.SelectedIndex = _
                          cmbPasswordField.FindStringExact(_currentPasswordField)
                    End If
                End If
            End If

            If _
              cmbUserIDField.Items.Count = 0 OrElse _
               _
              CType(tblDBGroup.cmbTable.SelectedItem, RichListItem).Value <> tblDBGroup.LastTable Then
                RoleBasedSecurityWizardUtils.PopulateFieldList(CType(tblDBGroup.cmbTable.SelectedItem, RichListItem).Value, _
                                      cmbUserIDField, False)
                If _currentUserIDField <> "" Then
                    cmbUserIDField.SelectedIndex = 0
                    If CType(tblDBGroup.cmbTable.SelectedItem, RichListItem).Value = tblDBGroup.LastTable Then
                        cmbUserIDField.SelectedIndex = cmbUserIDField.FindStringExact(_currentUserIDField)
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Unlike the parameterless overload, this one always refills all three combos from a field
        ''' list already fetched by the group control. It applies the same default-then-saved-column
        ''' selection.
        ''' </summary>
        Private Sub PopulateFieldLists(ByVal fieldList As ArrayList)

            RoleBasedSecurityWizardUtils.PopulateFieldList(fieldList, cmbUserNameField, True, True)
            If _currentUserNameField <> "" Then
                cmbUserNameField.SelectedIndex = 0
                If CType(tblDBGroup.cmbTable.SelectedItem, RichListItem).Value = tblDBGroup.LastTable Then
                    cmbUserNameField.SelectedIndex = cmbUserNameField.FindStringExact(_currentUserNameField)
                End If
            End If

            RoleBasedSecurityWizardUtils.PopulateFieldList(fieldList, cmbPasswordField, True, True)
            If _currentPasswordField <> "" Then
                cmbPasswordField.SelectedIndex = 0
                If CType(tblDBGroup.cmbTable.SelectedItem, RichListItem).Value = tblDBGroup.LastTable Then
                    cmbPasswordField.SelectedIndex = cmbPasswordField.FindStringExact(_currentPasswordField)
                End If
            End If

            RoleBasedSecurityWizardUtils.PopulateFieldList(fieldList, cmbUserIDField, False, True)
            If _currentUserIDField <> "" Then
                cmbUserIDField.SelectedIndex = 0
                If CType(tblDBGroup.cmbTable.SelectedItem, RichListItem).Value = tblDBGroup.LastTable Then
                    cmbUserIDField.SelectedIndex = cmbUserIDField.FindStringExact(_currentUserIDField)
                End If
            End If


        End Sub

        Private Sub tblDBGroup_cmbUserTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' The wait cursor covers the field lookup and is restored at the end on both the
            ' success and failure paths.
            Me.Cursor = Cursors.WaitCursor

            ' A False result from the group means the table could not be loaded, so the combos are
            ' cleared and locked rather than left with another table's columns.
            If tblDBGroup.OnCmbTable_SelectedIndexChanged(True) Then
                errProvider.SetError(tblDBGroup.cmbTable, "")

                Dim tableName As String = CType(tblDBGroup.cmbTable.SelectedItem, RichListItem).Value
                Dim connection As BaseClasses.Configuration.DatabaseConnection = CType(CType(tblDBGroup.cmbDatabase.SelectedItem, RichListItem).Info, BaseClasses.Configuration.DatabaseConnection)
                PopulateFieldLists(tblDBGroup.Fields)
                EnableFieldSelection(True)

                ' For a table other than the saved one, the utility heuristics guess likely name,
                ' password and ID columns. For the saved table, PopulateFieldLists has already
                ' restored the stored columns.
                If CType(tblDBGroup.cmbTable.SelectedItem, RichListItem).Value <> tblDBGroup.LastTable Then
                    RoleBasedSecurityWizardUtils.FindLikelyUserNameField(cmbUserNameField)
                    RoleBasedSecurityWizardUtils.FindLikelyPasswordField(cmbPasswordField)
                    RoleBasedSecurityWizardUtils.FindLikelyUserIDField(cmbUserIDField)

                Else

                    cmbUserNameField.FindStringExact(_currentUserNameField)
                    cmbPasswordField.FindStringExact(_currentPasswordField)
                    cmbUserIDField.FindStringExact(_currentUserIDField)

                End If

            Else
                ClearFieldSelections()
                EnableFieldSelection(False)
            End If

            Me.Cursor = Cursors.Default
        End Sub

        Private Function SelectServer(ByVal serverName As String) As Boolean
            ClearFieldSelections()
            EnableFieldSelection(False)

            ' VB evaluates the left operand first, so the index from before the call is compared
            ' with the value SelectServer returns. A combo box raises SelectedIndexChanged only
            ' when its index really changes, so on a match the handler is called directly to still
            ' refresh the dependent lists. SelectDatabase and SelectTable below follow the same
            ' pattern.
            If _
              tblDBGroup.cmbServers.SelectedIndex = tblDBGroup.SelectServer(serverName, False) Then
                tblDBGroup_cmbServer_SelectedIndexChanged(New Object, New EventArgs)
            End If

            ' A negative index means no server is selected afterwards, which stops the database
            ' and table replay in GetCurrentUserData.
            If tblDBGroup.cmbServers.SelectedIndex < 0 Then Return False

            Return True
        End Function

        Private Function SelectDatabase(ByVal databaseName As String)
            ClearFieldSelections()
            EnableFieldSelection(False)

            If _
              tblDBGroup.cmbDatabase.SelectedIndex = _
              tblDBGroup.SelectDatabase(databaseName, False) Then
                tblDBGroup_cmbDatabase_SelectedIndexChanged(New Object, New EventArgs)
            End If

            If tblDBGroup.cmbDatabase.SelectedIndex < 0 Then Return False

            Return True
        End Function

        Private Function SelectTable(ByVal tableName As String)
            ClearFieldSelections()
            EnableFieldSelection(False)

            If _
              tblDBGroup.cmbTable.SelectedIndex = tblDBGroup.SelectTable(tableName, False) Then
                tblDBGroup_cmbUserTable_SelectedIndexChanged(New Object, New EventArgs)
            End If

            If tblDBGroup.cmbTable.SelectedIndex < 0 Then Return False

            Return True
        End Function


        ''' <summary>
        ''' Changing the server or the database invalidates any loaded columns. The field combos are
        ''' emptied and locked before the group reloads its dependent lists.
        ''' </summary>
        Private Sub tblDBGroup_cmbServer_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            ClearFieldSelections()
            EnableFieldSelection(False)
            tblDBGroup.OnCmbServer_SelectedIndexChanged()
        End Sub

        Private Sub tblDBGroup_cmbDatabase_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            ClearFieldSelections()
            EnableFieldSelection(False)
            tblDBGroup.On_CmbDatabase_SelectedIndexChanged(True)
        End Sub

        ''' <summary>
        ''' Items.Clear also drops the selection, so the properties above fall back to the stored
        ''' column names until a table is loaded again.
        ''' </summary>
        Private Function ClearFieldSelections() As Boolean
            cmbUserNameField.Items.Clear()
            cmbPasswordField.Items.Clear()
            cmbUserIDField.Items.Clear()
        End Function

        ''' <summary>
        ''' Puts the keyboard focus on the table combo whenever the wizard shows this step.
        ''' </summary>
        Protected Overrides Sub OnInitializeStep(ByVal e As System.EventArgs)
            tblDBGroup.cmbTable.Focus()
            tblDBGroup.cmbTable.Select()
        End Sub

        ''' <summary>
        ''' Each field combo clears its own error marker as soon as the user picks a value, without
        ''' waiting for the next validation.
        ''' </summary>
        Private Sub cmbUserIDField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbUserIDField.SelectedIndexChanged
            Me.errProvider.SetError(Me.cmbUserIDField, "")
        End Sub

        Private Sub cmbPasswordField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPasswordField.SelectedIndexChanged
            Me.errProvider.SetError(Me.cmbPasswordField, "")
        End Sub

        Private Sub cmbUserNameField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbUserNameField.SelectedIndexChanged
            Me.errProvider.SetError(Me.cmbUserNameField, "")
        End Sub

        ''' <summary>
        ''' All four error markers are reset first so that markers left from an earlier attempt do
        ''' not linger. Every check then runs, so all missing values are flagged at once rather than
        ''' one per attempt.
        ''' </summary>
        Public Overrides Sub OnValidateStep(ByVal e As CancelEventArgs)
            Dim hasErrors As Boolean = False

            Dim errorText As String = ""
            Dim dspmsg As String = "Please select values for all fields in User step."
            Dim errorTitle As String = "Missing Fields"

            errProvider.SetError(tblDBGroup.cmbTable, "")
            errProvider.SetError(Me.cmbUserIDField, "")
            errProvider.SetError(Me.cmbPasswordField, "")
            errProvider.SetError(Me.cmbUserNameField, "")

            Dim cnn As BaseClasses.Configuration.DatabaseConnection = Nothing
            ' The table name comes from the item's display Text, and the connection comes from its
            ' Info. With no selection both stay empty, and the empty-name branch reports it.
            Dim li As RichListItem = CType(tblDBGroup.cmbTable.SelectedItem, RichListItem)
            Dim tableName As String = ""
            If Not li Is Nothing Then
                tableName = li.Text
                cnn = CType(li.Info, BaseClasses.Configuration.DatabaseConnection)
            End If

            If tableName = "" Then
                errProvider.SetError(tblDBGroup.cmbTable, "Please select a value.")
                hasErrors = True
            ElseIf Not ApplicationFunctions.IsTableValid(tableName, cnn, errorText) Then
                errProvider.SetError(tblDBGroup.cmbTable, errorText)
                hasErrors = True
                dspmsg = errorText
                errorTitle = "Invalid Table, View, or Query"
            End If

            ' Checks the combo's Text, so a cleared combo counts as missing even though the
            ' properties would still return the stored name.
            If cmbUserIDField.Text = "" Then
                errProvider.SetError(cmbUserIDField, "Please select a value.")
                hasErrors = True
            End If
            If cmbPasswordField.Text = "" Then
                errProvider.SetError(cmbPasswordField, "Please select a value.")
                hasErrors = True
            End If
            If cmbUserNameField.Text = "" Then
                errProvider.SetError(cmbUserNameField, "Please select a value.")
                hasErrors = True
            End If

            ' Setting Cancel keeps the wizard on this step; the message box appears only once,
            ' however many fields are flagged.
            If hasErrors Then
                MessageBox.Show(dspmsg, errorTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
            End If
        End Sub

    End Class
End Namespace
