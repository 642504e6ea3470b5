#Region " Imports "

Imports System.ComponentModel
Imports BaseClasses.Data
Imports BaseClasses.Data.BaseAccess
Imports BaseClasses.Utils
Imports BaseClasses.Utils.StringUtils
Imports TSWizards
#End Region

Namespace DesignerUI

Partial Public Class RolesTableStep

#Region "Member Variables and Properties"

    Private _currentRoleIDField As String
    Private _currentUserIDField As String
    Private _currentTable As String

    ''' <summary>
    ''' Zero until the step is first shown. After that, validation checks the selected table and
    ''' fields.
    ''' </summary>
    Private _numberOfTimesRolesStepVisited As Integer

    ''' <summary>
    ''' These are set only by GetCurrentRoleData. An empty table name means no roles table is
    ''' configured, which turns off the reset warning and the first foreign key check.
    ''' </summary>
    Private _configuredRolesTable As String
    Private _configuredRoleField As String
    Private _configuredUserField As String
    Private _configuredDatabaseConnectionName As String
    ''' <summary>
    ''' An empty value means no table has loaded successfully since the last failure.
    ''' </summary>
    Private _lastRolesTable As String

    Private _dbConn As BaseClasses.Configuration.DatabaseConnection

    ''' <summary>
    ''' Gets or sets the name of the role id field currently in use.
    ''' </summary>
    Public Property CurrentRoleIDField() As String
        Get
            Return Me._currentRoleIDField
        End Get
        Set(ByVal Value As String)
            Me._currentRoleIDField = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the name of the user id field name currently in use.
    ''' </summary>
    Public Property CurrentUserIDField() As String
        Get
            Return Me._currentUserIDField
        End Get
        Set(ByVal Value As String)
            Me._currentUserIDField = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the currently selected Role table.
    ''' </summary>
    Public Property CurrentTable() As String
        Get
            Return Me._currentTable
        End Get
        Set(ByVal Value As String)
            Me._currentTable = Value
        End Set
    End Property

    ''' <summary>
    ''' Checks if this is the first time the Roles step is visited.
    ''' </summary>
    Private Function IsRolesStepVisitedForFirstTime() As Boolean
        If Me._numberOfTimesRolesStepVisited > 0 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Gets a count of how many time Roles step has been visited (by clicking Next or Prev).
    ''' </summary>
    Public ReadOnly Property NumberOfTimesRolesStepVisited() As Integer
        Get
            Return Me._numberOfTimesRolesStepVisited
        End Get
    End Property

    ''' <summary>
    ''' Stores the last configured roles table
    ''' </summary>
    Public ReadOnly Property LastRolesTable() As String
        Get
            Return _lastRolesTable
        End Get
    End Property

    ''' <summary>
    ''' Gets the role id field name currently selected in the form.
    ''' </summary>
    Public ReadOnly Property RoleIDField() As String
        Get
            ' When nothing is selected, for example after ClearFieldSelection, this returns the
            ' last stored name.
            If Me.cmbRoleIDField.SelectedItem IsNot Nothing Then
                Return CType(Me.cmbRoleIDField.SelectedItem, System.Web.UI.WebControls.ListItem).Value
            Else
                Return Me._currentRoleIDField
            End If
        End Get
    End Property

    '''<summary>
    ''' Gets the user id field name currently selected in the form.
    ''' </summary>
    Public ReadOnly Property UserIDField() As String
        Get
            If Me.cmbUserIDField.SelectedItem IsNot Nothing Then
                Return CType(Me.cmbUserIDField.SelectedItem, System.Web.UI.WebControls.ListItem).Value
            Else
                Return Me._currentUserIDField
            End If
        End Get
    End Property

    ''' <summary>
    ''' Defines the property return the database connection information for the roles tables;.
    ''' </summary>
    Public Property RoleTableDBConnection() As BaseClasses.Configuration.DatabaseConnection
        Get
            'No database selected
            If IsNothing(Me.tblDBGroup.cmbDatabase.SelectedItem) Then
                Return Nothing
            Else
                Dim dbRichListItem As RichListItem = CType(Me.tblDBGroup.cmbDatabase.SelectedItem, RichListItem)
                ' Info of a database item holds its DatabaseConnection.
                Return CType(dbRichListItem.Info, BaseClasses.Configuration.DatabaseConnection)
            End If
        End Get
        Set(ByVal Value As BaseClasses.Configuration.DatabaseConnection)
            Me._dbConn = Value
        End Set
    End Property

#End Region

#Region " Code for Initializing the Component "

    ''' <summary>
    ''' Initializes a new instance of this wizard step.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Initialize variables
        Me.GetCurrentRoleData()
        ' GetCurrentRoleData ran while the counter was still zero, so its selections used the
        ' configured fields.
        _numberOfTimesRolesStepVisited = 0

        ' Handlers are attached only after GetCurrentRoleData. Selections made while loading the
        ' configured data do not reach cmbRolesTable_SelectedIndexChanged through the event.
        CustomizeTableDatabaseGroup()
        CustomizeTblDBGrpUI()
    End Sub
#End Region

#Region "Table Database Group Initialization"

    Private Sub PopulateTableDatabaseGroup()
        Me.tblDBGroup.InitializeServerList(False)
    End Sub

    Private Sub CustomizeTableDatabaseGroup()
        ' Capture dropdown selection events with custom handlers
        AddHandler Me.tblDBGroup.cmbTable.SelectedIndexChanged, AddressOf Me.cmbRolesTable_SelectedIndexChanged
        AddHandler Me.tblDBGroup.cmbDatabase.SelectedIndexChanged, AddressOf Me.cmbRolesDatabase_SelectedIndexChanged
        AddHandler Me.tblDBGroup.cmbServers.SelectedIndexChanged, AddressOf Me.cmbRolesServer_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Customize the UI of the table database group.
    ''' </summary>
    Private Sub CustomizeTblDBGrpUI()
        Dim serverInfoTipText As String = "User table and roles table must be on the same server."
        Dim dbInfoTipText As String = "User table and roles table must be on the same database."
        Dim tblInfoTipText As String = "Select the table that contains your list of roles."

        Me.tblDBGroup.InfoTipServer.InfoText = serverInfoTipText
        Me.tblDBGroup.InfoTipDatabase.InfoText = dbInfoTipText
        Me.tblDBGroup.InfoTipTable.InfoText = tblInfoTipText

        Me.tblDBGroup.lblDatabase.UseMnemonic = True
        Me.tblDBGroup.lblTable.UseMnemonic = True
    End Sub

    Private Sub cmbRolesDatabase_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        tblDBGroup.On_CmbDatabase_SelectedIndexChanged(False)
    End Sub

    Private Sub cmbRolesServer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        tblDBGroup.OnCmbServer_SelectedIndexChanged()
    End Sub

#End Region

#Region "Table Database Group Initialization With Current Selection"

    ''' <summary>
    ''' Initialize the table database group with the currentDb and Table selected in the Roles Table Step.
    ''' </summary>
    Private Sub InitializeTableDatabaseGroup()

        Me.SelectCurrentServerAndDatabase()

        Dim rolesTable As String = ""

        ' Override table name with stored table name when coming back the second time through this wizard.
        If IsRolesStepVisitedForFirstTime() Then
            ' _configuredRolesTable comes from GetCurrentRoleData. _lastRolesTable is the user's
            ' last table that loaded successfully.
            rolesTable = Me._configuredRolesTable
        Else
            rolesTable = Me._lastRolesTable
        End If

        Dim sel As RichListItem = CType(Me.tblDBGroup.cmbTable.SelectedItem, RichListItem)
        ' A stored table is chosen from the table list (which holds no placeholder). With an empty
        ' stored name, the placeholder is chosen instead when the combo has a selection.
        If Not rolesTable = "" Then
            Me.SelectTable(rolesTable)
        ElseIf (Not IsNothing(sel)) Then
            Me.SelectTable("<Please select a table>")
        End If

    End Sub


    ''' <summary>
    ''' Enable the table database group to display only current database and table selection.
    ''' </summary>
    Private Function EnableOrDisableControlsInTblDBGroup() As Boolean

        'Disable server, database and more button
        Me.tblDBGroup.cmbServers.Enabled = False
        ' Server and database follow the user table step, whose server and database the tip texts
        ' require both tables to share.
        Me.tblDBGroup.cmbDatabase.Enabled = False
        Me.tblDBGroup.btnMore.Enabled = False

        Return Nothing
    End Function

    Public Property PreviousDatabaseInUserTableStep() As RichListItem
        Get
            Return Me._previousSelectedDatabaseInUserTableStep
        End Get
        Set(ByVal Value As RichListItem)
            Me._previousSelectedDatabaseInUserTableStep = Value
        End Set
    End Property
    Private _previousSelectedDatabaseInUserTableStep As RichListItem

    Public Property SelectedDatabaseInUserTableStep() As RichListItem
        Get
            Return Me._selectedDatabaseInUserTableStep
        End Get
        Set(ByVal Value As RichListItem)
            ' The old value shifts into the previous slot before the new one is stored. Setting
            ' the same database twice makes both slots equal, so SelectCurrentServerAndDatabase
            ' adds nothing the second time.
            Me._previousSelectedDatabaseInUserTableStep = Me._selectedDatabaseInUserTableStep
            Me._selectedDatabaseInUserTableStep = Value
        End Set
    End Property
    Private _selectedDatabaseInUserTableStep As RichListItem

    ''' <summary>
    ''' Selects the database and servers based on current selection in the Roles table Step
    ''' or Last Role's data.
    ''' </summary>
    Private Function SelectCurrentServerAndDatabase() As Boolean
        Dim newSelectedDatabaseInUserTableStep As RichListItem = Me.SelectedDatabaseInUserTableStep
        Dim previousSelectedDatabaseInUserTableStep As RichListItem = Me.PreviousDatabaseInUserTableStep

        If (Not IsNothing(newSelectedDatabaseInUserTableStep)) Then
            ' The database names are compared without regard to case. New server and database
            ' items are added only when the user table step's database differs from the last one
            ' set.
            If IsNothing(previousSelectedDatabaseInUserTableStep) OrElse Not (InvariantUCase(previousSelectedDatabaseInUserTableStep.Value).Equals(InvariantUCase(newSelectedDatabaseInUserTableStep.Value))) Then

                Dim dbConn As BaseClasses.Configuration.DatabaseConnection

                dbConn = CType(newSelectedDatabaseInUserTableStep.Info, BaseClasses.Configuration.DatabaseConnection)
                ' Both items carry the same DatabaseConnection as Info, so later casts of Info
                ' work whichever combo the item came from.
                Dim serverListItem As RichListItem = New RichListItem(dbConn.DatabaseServer, dbConn.DatabaseServer, dbConn)
                Dim databaseListItem As RichListItem = New RichListItem(dbConn.DatabaseName, dbConn.DatabaseName, dbConn)

                ' Add the roles DBs server to the server combo
                tblDBGroup.cmbServers.Items.Add(serverListItem)
                ' Each item is added first and then selected by its text, so the select call finds
                ' the entry just added.
                tblDBGroup.SelectServer(serverListItem.Text, False)

                ' Add the roles DB to the database combo
                tblDBGroup.cmbDatabase.Items.Add(databaseListItem)
                tblDBGroup.SelectDatabase(databaseListItem.Text, True)
            End If
        End If


        Return True
    End Function

    ''' <summary>
    ''' Selects the table with the name specified in the table combo box.
    ''' </summary>
    Private Function SelectTable(ByVal tableName As String) As Integer

        'Check whether the Selected Index Changed event will fire or not
        If Me.tblDBGroup.cmbTable.SelectedIndex = Me.tblDBGroup.SelectTable(tableName, False) Then
            ' SelectedIndex is read before tblDBGroup.SelectTable moves the selection, so equality
            ' means the index did not change and the combo raises no SelectedIndexChanged. The
            ' handler is called directly so the field lists and field defaults are still loaded.
            Me.cmbRolesTable_SelectedIndexChanged(New Object(), New EventArgs)
        End If

    End Function
#End Region

#Region "Handing Form Field Selection"

    ''' <summary>
    ''' Enables or disables the ID field selection.
    ''' </summary>
    Private Sub EnableFieldSelection(ByVal enabled As Boolean)
        Me.cmbRoleIDField.Enabled = enabled
        Me.cmbUserIDField.Enabled = enabled
    End Sub

    ''' <summary>
    ''' Clears the ID field selection.
    ''' </summary>
    Private Sub ClearFieldSelection()
        Me.cmbRoleIDField.Items.Clear()
        Me.cmbUserIDField.Items.Clear()
    End Sub

    ''' <summary>
    ''' Get the current Role data configured for this application.
    ''' </summary>
    Private Sub GetCurrentRoleData()

        'Get the Linked tables from the non virtual data connections
        Dim tableDefs As GalvaVik.Designer.SchemaManagement.XmlTableDefinition()
        tableDefs = GalvaVik.Designer.ApplicationFunctions.GetLinkedNonVirtualTables(True)

        Dim rolesTable, rolesDatabase, rolesServer As String
        rolesServer = ""
        rolesTable = ""
        rolesDatabase = ""

        Dim tableCounter As Integer = 0
        Dim databaseIndexCounter As Integer = 0
        ' The loop does not stop at a match. If several user-type tables are role tables, the last
        ' one in tableDefs sets the configured values.
        For tableCounter = databaseIndexCounter To tableDefs.Length - 1
            Dim tableDef As GalvaVik.Designer.SchemaManagement.XmlTableDefinition = tableDefs(tableCounter)
            rolesServer = tableDef.Connection.DatabaseServer
            rolesTable = tableDef.TableName
            rolesDatabase = tableDef.Connection.DatabaseName
            Dim columnDescription As String = ""

            Dim def As GalvaVik.Designer.Definition = tableDef.Definition

            ' Only user-type linked tables are checked for the role table flag.
            If GalvaVik.Designer.Definition.isUserType(tableDef.Type) Then
                'Get the Role Table
                If (def.GetIsRoleTable) Then
                    ' Setting the last table object to the default server and database
                    Me.tblDBGroup.SetLastTable(rolesTable)
                    Me.tblDBGroup.SetLastDatabase(rolesDatabase)
                    Me.tblDBGroup.SetLastServer(rolesServer)
                    _configuredRolesTable = rolesTable

                    _configuredRoleField = def.GetRoleRoleIDField
                    _configuredUserField = def.GetRoleUserIDField

                    _configuredDatabaseConnectionName = tableDef.Connection.ConnectionName

                    ' The current values start from the configured ones, so RoleIDField and
                    ' UserIDField fall back to them while the combos have no selection.
                    _currentRoleIDField = _configuredRoleField
                    _currentUserIDField = _configuredUserField
                    _currentTable = _configuredRolesTable

                    'Initialize the custom table database group in the GUI
                    Me.InitializeTableDatabaseGroup()

                    Me.SelectCurrentRoleID()
                    Me.SelectCurrentUserID()
                End If
            End If
        Next


    End Sub

    Private Sub PopulateFieldLists(ByVal fieldList As ArrayList)
        'Populate the user ID list if the list is not populated or if the first time
        'We select a new table
        If Me.cmbUserIDField.Items.Count = 0 OrElse ((CType(Me.tblDBGroup.cmbTable.SelectedItem, RichListItem).Value) <> (_lastRolesTable)) Then
            RoleBasedSecurityWizardUtils.PopulateFieldList(fieldList, Me.cmbUserIDField, True, False)

            If _currentUserIDField <> "" AndAlso (InvariantUCase(CType(Me.tblDBGroup.cmbTable.SelectedItem, RichListItem).Value).Equals(InvariantUCase(_lastRolesTable))) Then
                ' FindStringExact returns -1 when the stored name is not in the list, which leaves
                ' the combo with no selection.
                Me.cmbUserIDField.SelectedIndex = Me.cmbUserIDField.FindStringExact(_currentUserIDField)
            End If
        End If

        If Me.cmbRoleIDField.Items.Count = 0 OrElse ((CType(Me.tblDBGroup.cmbTable.SelectedItem, RichListItem).Value) <> (_lastRolesTable)) Then
            RoleBasedSecurityWizardUtils.PopulateFieldList(fieldList, Me.cmbRoleIDField, True, False)

            If _currentRoleIDField <> "" AndAlso (InvariantUCase(CType(Me.tblDBGroup.cmbTable.SelectedItem, RichListItem).Value).Equals(InvariantUCase(_lastRolesTable))) Then
                Me.cmbRoleIDField.SelectedIndex = Me.cmbRoleIDField.FindStringExact(_currentRoleIDField)
            End If
        End If

        Dim rolesWizard As RoleBasedSecurityWizard = CType(Me.Wizard, RoleBasedSecurityWizard)
        ' When the roles table is the user table, only the role field is asked for. OnValidateStep
        ' and ValidateUserIdFK both skip the user field in that case.
        If rolesWizard.UserTable = CType(Me.tblDBGroup.cmbTable.SelectedItem, RichListItem).Value Then
            ' If we selected the user table then we are to use the same table for both the 
            ' roles and users tables. In that case, only prompt for the role id.
            Me.lblUserIDField.Visible = False
            Me.cmbUserIDField.Visible = False
            Me.usrInfoTipUserID.Visible = False
            Me.lblInstructions.Text = "Select the field that identifies roles in the User Roles table."
        Else
            Me.lblUserIDField.Visible = True
            Me.cmbUserIDField.Visible = True
            Me.usrInfoTipUserID.Visible = True
            Me.lblInstructions.Text = "Select the fields that identify roles and users in the User Roles table."
        End If
    End Sub

    Private Sub cmbRolesTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.WaitCursor

        If Me.tblDBGroup.OnCmbTable_SelectedIndexChanged(True) Then
            ' Clearing the error removes a message left by an earlier validation once a table
            ' loads.
            Me.errProvider.SetError(Me.tblDBGroup.cmbTable, "")

            Me.EnableFieldSelection(True)
            Me.PopulateFieldLists(Me.tblDBGroup.Fields)
            ' This must follow PopulateFieldLists, which compares against the old _lastRolesTable
            ' to decide whether to refill the lists and restore the stored fields. Likely role and
            ' user fields are guessed only for a table that differs from the last one.
            If (CType(Me.tblDBGroup.cmbTable.SelectedItem, RichListItem).Value) <> (_lastRolesTable) Then
                RoleBasedSecurityWizardUtils.FindLikelyRoleIDField(Me.cmbRoleIDField)
                RoleBasedSecurityWizardUtils.FindLikelyUserIDField(Me.cmbUserIDField)
                ' Capture the user selected role table as last role table.
                _lastRolesTable = CType(Me.tblDBGroup.cmbTable.SelectedItem, RichListItem).Value
            End If
        Else
            ' Clearing the last table means the next visit selects the placeholder. The next good
            ' table then counts as new, so its field lists are refilled.
            Me._lastRolesTable = ""
            Me.ClearFieldSelection()
            Me.EnableFieldSelection(False)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmbRoleIDField_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRoleIDField.SelectedIndexChanged
        Me.errProvider.SetError(Me.cmbRoleIDField, "")
        ' This stores the displayed text, while RoleIDField returns the selected item's Value.
        ' FindStringExact elsewhere matches the displayed text.
        Me.CurrentRoleIDField = Me.cmbRoleIDField.Text
    End Sub

    Private Sub cmbUserIDField_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbUserIDField.SelectedIndexChanged
        Me.errProvider.SetError(Me.cmbUserIDField, "")
        Me.CurrentUserIDField = Me.cmbUserIDField.Text
    End Sub

    Public Function LinkTableIfNecessary() As Boolean
        ' An already linked table is used as it is. Otherwise the result of the link attempt
        ' decides.
        If Me.tblDBGroup.IsSelectedTableLinked = True Then
            Return True
        Else
            Return Me.tblDBGroup.LinkSelectedTable(False)
        End If
    End Function

#End Region

#Region "Validation"

    ''' <summary>
    ''' Set to flag that indicates whether the warning message when the user changes
    ''' the roles table should be ignored or not.
    ''' </summary>
    Private _ignoreWarningMessage As Boolean = False
    Private Property IgnoreWarningMessage() As Boolean
        Get
            Return _ignoreWarningMessage
        End Get
        Set(ByVal Value As Boolean)
            _ignoreWarningMessage = Value
        End Set
    End Property

    Public Overrides Sub OnValidateStep(ByVal e As CancelEventArgs)
        Dim wizard As RoleBasedSecurityWizard = CType(Me.Wizard, RoleBasedSecurityWizard)
        'Extra precaution
        Dim changeMade As Boolean = False
        Me.errProvider.SetError(Me.tblDBGroup.cmbTable, "")
        Me.errProvider.SetError(Me.cmbRoleIDField, "")
        Me.errProvider.SetError(Me.cmbUserIDField, "")

        'Validation in Roles step is done by following the steps:
        '   1) Validate if the table selected is a valid table. (Backend issue).
        '   2) If someone selects <Create a New Table> table in Roles Step then clicks Prev, then Next --> The previously configured data should not bother the user.
        '   (The wizard should not complain that you are going to loose the previously configured data).
        If Me._numberOfTimesRolesStepVisited > 0 Then
            'If the user selects a table again and again, check whether everything is ok or not
            Dim tempRichItem As RichListItem
            ' The placeholder item counts as no table. It leads to the reset check below instead
            ' of field validation.
            If Not IsNothing(Me.tblDBGroup.cmbTable.SelectedItem) AndAlso (Not InvariantUCase(CType(Me.tblDBGroup.cmbTable.SelectedItem, RichListItem).Text).Equals(InvariantUCase("<Please select a table>"))) Then
                'User selected a table, check its validity first
                tempRichItem = CType(Me.tblDBGroup.cmbTable.SelectedItem, RichListItem)
                Dim dbConn As BaseClasses.Configuration.DatabaseConnection
                dbConn = CType(tempRichItem.Info, BaseClasses.Configuration.DatabaseConnection)
                Dim invalidErrorMessage As String = ""
                If Not GalvaVik.Designer.ApplicationFunctions.IsTableValid(tempRichItem.Text, dbConn, invalidErrorMessage) Then
                    Me.errProvider.SetError(Me.tblDBGroup.cmbTable, invalidErrorMessage)
                    changeMade = True
                End If

                'Role ID must be set
                If Me.cmbRoleIDField.Text = "" Then
                    Me.errProvider.SetError(cmbRoleIDField, "Please select a value.")
                    changeMade = True
                End If

                If wizard.UserTable <> Me.tblDBGroup.CurrentTable Then

                    'User ID must be set if different from User table
                    If Me.cmbUserIDField.Text = "" Then
                        Me.errProvider.SetError(cmbUserIDField, "Please select a value.")
                        changeMade = True
                    End If

                End If

                ' Every missing field is flagged with errProvider first, so a single message
                ' covers all of them.
                If changeMade = True Then
                    MessageBox.Show("Please select values for all fields in Roles step.", "Missing Fields", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    e.Cancel = True
                End If


                ' Each later check runs only if nothing before it cancelled, so the link check
                ' never follows a failed field check.
                If Not e.Cancel Then
                    Me.ValidateRoleTableLinkable(e)
                End If

                If Not e.Cancel Then
                    Me.ValidateUserIdFK(e)
                End If

            ElseIf Not IsNothing(Me.tblDBGroup.cmbTable.SelectedItem) Then
                'Check whether there are any previously configured data if its <Please select a table> item
                If _configuredRolesTable <> "" AndAlso Not IgnoreWarningMessage Then
                    Dim msg As String = "Do you wish to reset the Roles table?" & vbCrLf & vbCrLf & "Note: Some controls may have security set at the individual control level and resetting the Roles table will cause them to work improperly.  Please use the Properties dialog to reset security for these controls individually."

                    ' Any answer but Yes keeps the wizard on this step and reselects the
                    ' configured table.
                    If MessageBox.Show(msg, "Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then
                        e.Cancel = True
                        'Go back to the previously configured table
                        Me.tblDBGroup.SelectTable(_configuredRolesTable, False)
                        ' Fields are restored only when the combos are visible and enabled, that
                        ' is, when a table loaded its field lists. A configured field that is
                        ' missing from the list gives index -1.
                        If cmbRoleIDField.Visible AndAlso cmbRoleIDField.Enabled Then
                            Me.cmbRoleIDField.SelectedIndex = Me.cmbRoleIDField.FindStringExact(_configuredRoleField)
                        End If

                        If cmbUserIDField.Visible AndAlso cmbUserIDField.Enabled Then
                            Me.cmbUserIDField.SelectedIndex = Me.cmbUserIDField.FindStringExact(_configuredUserField)
                        End If
                    Else
                        ' The reset warning is shown at most once per instance, because nothing in
                        ' this class sets the flag back to False.
                        IgnoreWarningMessage = True
                    End If
                End If
            End If
        Else
            ' The counter is zero only if validation runs before the step was ever shown. Then
            ' only the foreign key check is made, and only when a roles table is already
            ' configured.
            If _configuredRolesTable <> "" Then
                If Not e.Cancel Then
                    Me.ValidateUserIdFK(e)
                End If
            End If
        End If
    End Sub

    Private Sub ValidateUserIdFK(ByVal e As CancelEventArgs)
        Dim wizard As RoleBasedSecurityWizard = CType(Me.Wizard, RoleBasedSecurityWizard)
        'GET user Table and User Table field from Next step (User Table)
        Dim userTable As String = wizard.UserTable
        Dim userIdField As String = wizard.UserIDField

        'Get tableDb group table 
        Dim tempRichItem As RichListItem = CType(Me.tblDBGroup.cmbTable.SelectedItem, RichListItem)

        'Get the xml doc from the table 
        Dim tableDef As GalvaVik.Designer.SchemaManagement.XmlTableDefinition
        If (Not tempRichItem Is Nothing) Then
            ' A linked table's definition comes from the application's schema. An unlinked one is
            ' read through the connection stored in the item's Info.
            If (Me.tblDBGroup.IsSelectedTableLinked) Then
                GalvaVik.Designer.ApplicationFunctions.GetSourceXML(Me.tblDBGroup.CurrentTable, tableDef, "")
            Else
                Dim dbConn As BaseClasses.Configuration.DatabaseConnection
                dbConn = CType(tempRichItem.Info, BaseClasses.Configuration.DatabaseConnection)
                tableDef = GalvaVik.Designer.ApplicationFunctions.GetTableDefinitionForNonLinkedTable(Me.tblDBGroup.CurrentTable, dbConn)
            End If
        ElseIf (_configuredRolesTable <> "") Then
            ' This branch is taken only when no table item is selected, so the configured table
            ' and its connection name are used instead.
            tableDef = GalvaVik.Designer.ApplicationFunctions.GetTableDefinition(_configuredRolesTable, _configuredDatabaseConnectionName)
        End If

        Dim def As GalvaVik.Designer.Definition = tableDef.Definition

        Dim columnList As System.Xml.XmlNodeList = def.ColumnDefinition.ChildNodes
        For Each childNode As System.Xml.XmlNode In columnList

            ' ColumnNum is the key for both the display name and the foreign key lookup.
            Dim colNum As String = childNode.Attributes("ColumnNum").Value
            Dim colName As String = def.GetValue(colNum, GalvaVik.Designer.Definition.columnTags.DISPLAY_NAME)
            Dim foundUserTableRoleIdFK As Boolean = False

            ' A column is checked only if its display name equals the selected user field and the
            ' roles table is not the user table. If no column name matches, nothing is checked and
            ' the step passes.
            If (colName = Me.UserIDField AndAlso Me.tblDBGroup.CurrentTable <> userTable) Then
                'Get Fk
                Dim nodeFks As System.Xml.XmlNodeList = def.GetColumnFks(colNum)
                If (Not nodeFks Is Nothing) Then
                    For Each fk As System.Xml.XmlElement In nodeFks
                        Dim fkName As String = ""
                        If (Not fk.Item("columnFKName") Is Nothing) Then
                            fkName = fk.Item("columnFKName").InnerText
                        End If

                        Dim fkTable As String = ""
                        If (Not fk.Item("columnFKTable") Is Nothing) Then
                            fkTable = fk.Item("columnFKTable").InnerText
                        End If

                        Dim fkColumn As String = fk.Item("columnFKColumn").InnerText
                        If (Not fk.Item("columnFKColumn") Is Nothing) Then
                            fkColumn = fk.Item("columnFKColumn").InnerText
                        End If

                        ' Both names must match exactly, including case. Any one foreign key to
                        ' userTable.userIdField is enough for the column.
                        If (fkTable = userTable AndAlso fkColumn = userIdField) Then
                            foundUserTableRoleIdFK = True
                        End If
                    Next

                End If

                ' The flag is reset for each column, so each matching column must have its own
                ' foreign key.
                If (Not foundUserTableRoleIdFK) Then
                    e.Cancel = True
                    'the field doesn't exist
                    System.Windows.Forms.MessageBox.Show("The required foreign key relationship between fields " + userTable + "." + userIdField + " and " + Me.tblDBGroup.CurrentTable + "." + Me.UserIDField + " is missing." + vbCrLf + " Please check your database schema, add a virtual foreign key between the two fields, or select another table.", "Missing Fields", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Next
    End Sub

    Private Sub ValidateRoleTableLinkable(ByVal e As CancelEventArgs)
        Dim dbConn As BaseClasses.Configuration.DatabaseConnection

        'Validate If a linked table is selected that linking is done correctly.
        If (Me.tblDBGroup.IsSelectedTableLinked) Then
            ' Tables that are already linked skip the linkability test.
            Return
        End If

        'If Table is not valid error message would return else it would return Empty String to indicate no-error
        Dim errorMessage As String
        Dim rolesTable As RichListItem = CType(Me.tblDBGroup.cmbTable.SelectedItem, RichListItem)
        dbConn = CType(rolesTable.Info, BaseClasses.Configuration.DatabaseConnection)

        ' errorMessage is filled only when the table cannot be linked, and it is shown in the
        ' message.
        Dim linkable As Boolean = Designer.TableProperties.TabUtils.IsTableLinkable(Me.tblDBGroup.CurrentTable, dbConn, errorMessage)

        If Not linkable Then
            e.Cancel = True
            System.Windows.Forms.MessageBox.Show("The role table cannot be linked due to the following error: " & errorMessage & ".", "Table cannot be linked", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

#End Region

#Region " Event Handlers for Showing and Hiding the Wizard Step "

    Private Sub SelectCurrentRoleID()
        ' Nothing is selected while the combo is hidden, disabled or empty, which is the case
        ' before a table's fields are loaded.
        If Me.cmbRoleIDField.Visible AndAlso Me.cmbRoleIDField.Enabled AndAlso Me.cmbRoleIDField.Items.Count > 0 Then
            If IsRolesStepVisitedForFirstTime() Then
                Me.cmbRoleIDField.SelectedIndex = Me.cmbRoleIDField.FindStringExact(_configuredRoleField)
            Else
                Me.cmbRoleIDField.SelectedIndex = Me.cmbRoleIDField.FindStringExact(_currentRoleIDField)
            End If
        End If
    End Sub

    Private Sub SelectCurrentUserID()
        If Me.cmbUserIDField.Visible AndAlso Me.cmbUserIDField.Enabled AndAlso Me.cmbUserIDField.Items.Count > 0 Then
            If IsRolesStepVisitedForFirstTime() Then
                Me.cmbUserIDField.SelectedIndex = Me.cmbUserIDField.FindStringExact(_configuredUserField)
            Else
                Me.cmbUserIDField.SelectedIndex = Me.cmbUserIDField.FindStringExact(_currentUserIDField)
            End If
        End If
    End Sub

    ''' <summary>
    ''' When navigating back the first Roles Table Step is considered as visited.
    ''' The count must be updated accordingly.
    ''' </summary>
    Private Function PaidAVisitToRolesStep()
        ' The count rises only at the end of OnShowRolesTableStep, so the first show still counts
        ' as the first visit and selects the configured table and fields. Later shows use
        ' _lastRolesTable and the current fields instead.
        Me._numberOfTimesRolesStepVisited = Me._numberOfTimesRolesStepVisited + 1
        Return Nothing
    End Function

    ''' <summary>
    ''' Public event handlers used by external code to show the Roles table.
    ''' </summary>
    Public Sub OnShowRolesTableStep()
        Me.InitializeTableDatabaseGroup()
        Me.SelectCurrentRoleID()
        Me.SelectCurrentUserID()
        ' Controls are disabled only after the selections above are made.
        Me.EnableOrDisableControlsInTblDBGroup()
        'Forcing the order of focus in case the user presses tab
        Me.tblDBGroup.cmbTable.Focus()
        Me.PaidAVisitToRolesStep()
    End Sub

#End Region

End Class

End Namespace
