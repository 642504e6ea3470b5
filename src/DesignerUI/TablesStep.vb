' Runs the wizard step where the user picks the tables, views or custom query behind a panel, and
' keeps the shared wizard dialog's table list, column definitions, query name and data-source
' argument in step with that choice. Each time the step is shown, InitializeUI rebuilds the
' embedded selection control from the dialog's DBTables. The control raises
' TablesSelectionChanging for each add or remove. The handler either vetoes the change through
' args.Cancel or copies it into the dialog and sets the Next and Finish buttons. The alias buttons
' add and remove extra aliased copies of a selected table. OnValidateStep then enforces the
' selection rules, seeds column definitions and hands the result to the fields step.
Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.Designer.Definition
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes
Imports GalvaVik.Designer.Tbf

Namespace DesignerUI

    ''' <summary>
    ''' TablesStep
    ''' 
    ''' In the Table/View/Query Selection Step the user selects the tables (or query) that 
    ''' will comprise the panel. If more than one table is selected, then a query is
    ''' created to reflect the table relationships. If the user selects only one table then no query is created. The user must select at least one table. If a view or queary is selected then only one such "table" may be selected.
    ''' </summary>
    Partial Public Class TablesStep
        Inherits PageBuilderBaseWizardStep

        ''' <summary>
        ''' The tree of the embedded selection control. Its top-level nodes group entries, and their
        ''' child nodes carry a DatabaseTable in Tag, which GetSelectedTables and GetAliasList
        ''' depend on.
        ''' </summary>
        Public ReadOnly Property SelectedTableTree() As TreeView
            Get
                Return DatabaseTableSelection1.tvSelectedTables
            End Get
        End Property

        ''' <summary>
        ''' The connection currently chosen in the embedded selection control, read through on each
        ''' access rather than cached here.
        ''' </summary>
        Private ReadOnly Property SelectedDatabaseConnection() As BaseClasses.Configuration.DatabaseConnection
            Get
                Return DatabaseTableSelection1.SelectedDatabaseConnection
            End Get
        End Property

        ''' <summary>
        ''' Passes straight through to the description label, so setting it changes the visible step
        ''' text immediately.
        ''' </summary>
        Public Property StepDescriptionText() As String
            Get
                Return lblStepDescription.Text
            End Get
            Set(ByVal Value As String)
                lblStepDescription.Text = Value
            End Set
        End Property

        ' Returns a copy of the connection for the given server and database. The saved connection
        ' list is searched first, then the wizard dialog's connection list by server only.
        Default Public ReadOnly Property GetConnection(ByVal serverName As String, ByVal databaseName As String) As BaseClasses.Configuration.DatabaseConnection
            Get
                ' The saved-connection match needs both server and database to agree, compared
                ' after InvariantUCase, so "srv1"/"Sales" matches a saved "SRV1"/"sales".
                Dim conn As BaseClasses.Configuration.DatabaseConnection
                Dim savedConnections As New GalvaVik.Designer.DatabaseConnectionManager
                Dim dialogConnections As ArrayList

                If savedConnections.GetArrayList().Count > 0 Then
                    For Each conn In savedConnections.GetArrayList()
                        If BaseClasses.Utils.StringUtils.InvariantUCase(conn.DatabaseServer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(serverName)) AndAlso _
                           BaseClasses.Utils.StringUtils.InvariantUCase(conn.DatabaseName).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(databaseName)) Then
                            ' The new object is rooted at the application directory and filled
                            ' field by field. DatabaseName comes from the argument rather than
                            ' from the saved entry, so the caller's casing wins.
                            Dim matchingConnection As New BaseClasses.Configuration.DatabaseConnection(ApplicationFunctions.GetApplicationDirectory())
                            matchingConnection.ConnectionName = conn.ConnectionName
                            matchingConnection.DatabaseServer = conn.DatabaseServer
                            matchingConnection.IntegratedSecurity = conn.IntegratedSecurity
                            matchingConnection.UserName = conn.UserName
                            matchingConnection.Password = conn.Password
                            matchingConnection.Provider = conn.Provider
                            matchingConnection.DatabaseName = databaseName
                            Return matchingConnection
                        End If
                    Next
                End If

                ' The fallback compares the server only, so any dialog connection on the same
                ' server is reused with the requested database. ConnectionName is not copied here,
                ' so it keeps whatever the constructor gives it.
                dialogConnections = CurrentWizardDialog.DBConnectionList.GetArrayList()
                For Each conn In dialogConnections
                    If BaseClasses.Utils.StringUtils.InvariantUCase(conn.DatabaseServer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(serverName)) Then
                        Dim serverConnection As New BaseClasses.Configuration.DatabaseConnection(ApplicationFunctions.GetApplicationDirectory())
                        serverConnection.DatabaseServer = conn.DatabaseServer
                        serverConnection.IntegratedSecurity = conn.IntegratedSecurity
                        serverConnection.UserName = conn.UserName
                        serverConnection.Password = conn.Password
                        serverConnection.Provider = conn.Provider
                        serverConnection.DatabaseName = databaseName
                        Return serverConnection
                    End If
                Next

                ' Reached when neither list has a matching server, so callers must handle Nothing.
                Return Nothing
            End Get
        End Property

        Private _ignoreTreeServerChange As Boolean = False
        Private _ignoreAvailableTableChange As Boolean = False
        Private _initializing As Boolean = False
        Private _selectedTablesNode As TreeNode
        Private _selectedViewsNode As TreeNode
        Private _selectedQueriesNode As TreeNode

        Public Sub New()
            ' InitializeUI runs at construction, so the selection control is filled from the
            ' dialog's DBTables before the first show. PageBuilderWizardDialog.Instance must
            ' already exist at that point, because InitializeUI reads it.
            MyBase.New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()
            'Add any initialization after the InitializeComponent() call
            InitializeUI()
        End Sub


#Region "Handle transition between this step and other steps"


        ' This step initializes itself each time it is shown on the wizard.
        ' This allows you to select new tables, etc, and have those selected 
        ' tables be reflected in this panel.
        Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)

            ' The cursor set on the next line is restored in Finally on every path, including the
            ' error path that leaves through Exit Sub.
            Try
                MyBase.OnShowStep(e)
                CurrentWizard.Cursor = Cursors.WaitCursor
                ' Layout stays suspended while InitializeUI rebuilds the selection control, and it
                ' is resumed with a forced layout pass once the control is filled.
                SuspendLayout()

                'In edit mode with at least 1 table and at least 1 fieldname in 
                'ColumnDefs the Finish button is enabled, else we don't know how deep
                'the edits are, so leave it disabled.  next is always enabled from this step
                If IsEditMode OrElse IsVisibleOnce Then
                    ' The Finish button needs both a selected table and at least one column
                    ' definition. For example, edit mode with two tables and no column definitions
                    ' disables Finish, and first creation always disables it.
                    If CurrentWizardDialog.DBTables.Count > 0 Then

                        If CurrentWizardDialog.ColumnDefs.Count > 0 Then
                            CurrentWizard.FinishEnabled = True
                        Else
                            CurrentWizard.FinishEnabled = False
                        End If

                        CurrentWizard.NextEnabled = True
                    Else
                        CurrentWizard.FinishEnabled = False
                        CurrentWizard.NextEnabled = True
                    End If

                Else
                    CurrentWizard.FinishEnabled = False
                    CurrentWizard.NextEnabled = True
                End If
                ' The selection control is rebuilt from the dialog's current DBTables on every
                ' show, so tables added or removed on other steps appear here.
                InitializeUI()

                ' The flag is set after the first successful rebuild, so later shows take the same
                ' button branch as edit mode, even when the panel is being created.
                IsVisibleOnce = True

                Me.ResumeLayout(True)

                ' A pending message left in MessageBoxErrorMsg is shown once, after layout
                ' resumes. Both fields are then cleared so the next show does not repeat it.
                If MessageBoxErrorMsg <> "" Then
                    MessageBox.Show(Wizard, MessageBoxErrorMsg, MessageBoxErrorCaption)
                    MessageBoxErrorCaption = ""
                    MessageBoxErrorMsg = ""
                End If


            Catch ex As Exception
                ' Any failure while showing the step is reported in a message box, and the step
                ' stays where it is.
                DesignerUtilities2.ShowMessage(Me, "Application Wizard", ex.Message)
                Exit Sub
            Finally
                CurrentWizard.Cursor = Cursors.Default
            End Try
        End Sub

     
        ''' <summary>
        ''' Setting args.Cancel rejects the whole requested change. An add request may carry several
        ''' tables, and one rejected table cancels them all.
        ''' </summary>
        Private Sub OnSelectedTablesChanging(ByVal sender As Object, ByVal args As TablesSelectionEventsArgs) Handles DatabaseTableSelection1.TablesSelectionChanging
            'Added in the case the we finished the wizard without showing the fields page.
            'In that case, we add the tables to the dialog with all the panel and field defaults put in

            Dim currentDBName As String = PageBuilderWizardDialog.Instance.CurrentDBConnection.DatabaseName
            ' Both connection values are saved on entry because the loop below can overwrite them
            ' for an earlier table in the same request. Every rejection path restores them before
            ' returning.
            Dim connectionName As String = PageBuilderWizardDialog.Instance.CurrentDBConnection.ConnectionName
            If args.Action = TablesSelectionEventsArgs.ChangeAction.Add Then

                ' Consent to rebuild the panel is asked only outside the custom-query wizard, and
                ' only when the record says that creating fields needs a rebuild. Declining
                ' cancels before any table is added.
                If Me.CurrentWizardDialog.CurrentWizardType <> PageBuilderWizardDialog.WizardType.CustomQuery Then
                    If PageBuilderWizardDialog.Instance.Record.FieldCreationRequiresPanelRebuild AndAlso _
                       Not PageBuilderWizardDialog.Instance.OKToRebuildPanel("table") Then
                        args.Cancel = True
                        PageBuilderWizardDialog.Instance.CurrentDBConnection.DatabaseName = currentDBName
                        PageBuilderWizardDialog.Instance.CurrentDBConnection.ConnectionName = connectionName
                        Return
                    End If
                End If

                Dim table As DatabaseTable
                ' Each requested table goes through either the additional-table branch or the
                ' first-table branch, depending on whether the dialog already holds tables at that
                ' iteration.
                For Each table In args.Tables
                    ' This is a new table
                    If PageBuilderWizardDialog.Instance.CurrentDBConnection.DatabaseName = "" OrElse _
                    Not PageBuilderWizardDialog.Instance.CurrentDBConnection.DatabaseName = table.DatabaseName Then
                        ' A table from a different database, or an empty current database,
                        ' switches the current connection to that database and marks it "<New
                        ' Connection>".
                        PageBuilderWizardDialog.Instance.CurrentDBConnection.DatabaseName = table.DatabaseName
                        PageBuilderWizardDialog.Instance.CurrentDBConnection.ConnectionName = "<New Connection>"
                    End If
                    'add the new table.
                    If PageBuilderWizardDialog.Instance.DBTables.Count > 0 Then
                        ' This applies only to a Record wizard in edit mode whose incoming table
                        ' was not virtual and which has detail child tables. Adding a second table
                        ' requires dropping those detail panels, so the user must confirm.
                        If PageBuilderWizardDialog.Instance.CurrentWizardType = PageBuilderWizardDialog.WizardType.Record _
                        AndAlso Not PageBuilderWizardDialog.Instance.IncomingTableWasVirtual AndAlso IsEditMode _
                        AndAlso PageBuilderWizardDialog.Instance.ChildTableList.Count > 0 Then

                            Dim msg As String
                            msg = "Adding additional tables to this panel will necessitate removal of existing detail table panels" _
                                & " on this page.  Proceed?"

                            Dim result As System.Windows.Forms.DialogResult
                            result = MessageBox.Show(Me.Wizard, msg, "Remove Detail Tables?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)

                            If result = DialogResult.No Then
                                args.Cancel = True
                                PageBuilderWizardDialog.Instance.CurrentDBConnection.DatabaseName = currentDBName
                                PageBuilderWizardDialog.Instance.CurrentDBConnection.ConnectionName = connectionName
                                Return
                            End If

                            ' After a Yes, the flag records that child tables must be removed, and
                            ' the master-detail step's check boxes are cleared to match.
                            PageBuilderWizardDialog.Instance.RemoveChildTables = True
                            Dim rws As RecordWizard = CurrentWizard
                            rws._masterDetailStep.ClearCheckBoxes()

                        End If

                        ' A table whose definition is VIRTUAL is a custom query, and it cannot
                        ' join a panel that already has tables. The wording changes when several
                        ' tables were requested together.
                        Dim tableDef As XmlTableDefinition = GetLinkedOrUnlinkedTableDef(table.TableName, PageBuilderWizardDialog.Instance.CurrentDBConnection)

                        If Not tableDef Is Nothing AndAlso tableDef.Type = TABLETYPES.VIRTUAL Then
                            Dim mdetailmsg As String = """" & table.TableName & """ is a custom query and cannot be added " & _
                                "to a panel with other tables."
                            If args.Tables.Count > 1 Then
                                mdetailmsg = mdetailmsg + " Plese de-select """ & table.TableName & """ and try again."
                            Else
                                mdetailmsg = mdetailmsg + " Please select a different table."
                            End If

                            MessageBox.Show(Me.Wizard, mdetailmsg, "Cannot Add a Custom Query " & _
                                "to a Panel With Other Tables")
                            args.Cancel = True
                            PageBuilderWizardDialog.Instance.CurrentDBConnection.DatabaseName = currentDBName
                            PageBuilderWizardDialog.Instance.CurrentDBConnection.ConnectionName = connectionName
                            Return
                        End If

                        Dim prevDatabase As String = ""
                        ' prevDatabase is filled with the first selected table's database that
                        ' differs from the new one, so the message can name it.
                        If Not SelectedTablesAreAllFromDB(table.DatabaseName, prevDatabase) Then

                            Dim msg As String
                            msg = "Tables from database """ & table.DatabaseName & """ cannot be selected now because other tables from " & _
                            "another " & vbCrLf & "database (""" & prevDatabase & """) have been selected previously. " & _
                            " Please select a different table."

                            MessageBox.Show(Me.Wizard, msg, "Cannot Mix Databases In A Panel", MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
                            args.Cancel = True
                            PageBuilderWizardDialog.Instance.CurrentDBConnection.DatabaseName = currentDBName
                            PageBuilderWizardDialog.Instance.CurrentDBConnection.ConnectionName = connectionName
                            Return

                        End If

                        ' This is the reverse of the virtual check above: if a custom query is
                        ' already selected, no further table may join it.
                        If SelectedTablesContainACustomQuery() Then
                            Dim msg As String = "If a custom query is selected for a panel, it must be the only table selected."
                            If args.Tables.Count > 1 Then
                                msg = msg + " Plese de-select """ & table.TableName & """ and try again."
                            Else
                                msg = msg + " Please select a different table."
                            End If

                            MessageBox.Show(Me.Wizard, msg, "Cannot Add a Table to a Panel With a Custom Query")
                            args.Cancel = True
                            PageBuilderWizardDialog.Instance.CurrentDBConnection.DatabaseName = currentDBName
                            PageBuilderWizardDialog.Instance.CurrentDBConnection.ConnectionName = connectionName
                            Return
                        End If

                        If Not Me.CurrentWizardDialog.CurrentWizardType = PageBuilderWizardDialog.WizardType.CustomQuery Then
                            ' The precedence is (one table already AND Edit One Record) OR Show
                            ' One Record. For example, Show One Record with three tables already
                            ' selected still takes the query name as its data source.
                            If (PageBuilderWizardDialog.Instance.DBTables.Count = 1 AndAlso _
                            PageBuilderWizardDialog.Instance.Record.PanelType = "Edit One Record") _
                            OrElse PageBuilderWizardDialog.Instance.Record.PanelType = "Show One Record" Then
                                PageBuilderWizardDialog.Instance.DataSourceArg = PageBuilderWizardDialog.Instance.QueryName
                            End If
                        End If

                        ' With one table already present the panel is about to become multi-table,
                        ' so the single-table parent foreign key no longer applies.
                        If PageBuilderWizardDialog.Instance.DBTables.Count = 1 Then
                            PageBuilderWizardDialog.Instance.ParentForeignKey = Nothing
                        End If

                        CurrentWizardDialog.AddTableName(table.TableName, table)

                    Else
                        'add the first table.
                        If table.Type = TABLETYPES.VIRTUAL Then
                            If Not Me.CurrentWizardDialog.CurrentWizardType = PageBuilderWizardDialog.WizardType.CustomQuery Then
                                ' Outside the custom-query wizard, the label tells the user which
                                ' query is being edited.
                                Me.lblEditQry.Text = "Editing " & table.TableName & "..."
                            End If

                            Dim virtualTableDef As XmlTableDefinition = PageBuilderBaseWizardStep.GetLinkedOrUnlinkedTableDef _
                             (table.TableName, PageBuilderWizardDialog.Instance.CurrentDBConnection)

                            'Add fields manually from query
                            'Add tables if there is a foreign key between an aliased table and a normal table 
                            Dim query As QueryDefinition = Designer.V.QueryDefinitionParser.Parse( _
                                                                virtualTableDef.GetQueryDefinition)
                            Dim tableAlias As String
                            ' Each alias of the parsed query is added as its own DatabaseTable,
                            ' keeping the alias and the real table name from the alias map. The
                            ' alias equal to the query's own name is skipped, compared after
                            ' InvariantLCase.
                            For Each tableAlias In query.GetAllTableAliases().Keys
                                If BaseClasses.Utils.StringUtils.InvariantLCase(tableAlias) = _
                                            BaseClasses.Utils.StringUtils.InvariantLCase(virtualTableDef.TableName) Then
                                    Continue For
                                End If

                                ' add this table, since it's not the base table of the query
                                Dim mdetail_tablename As String = query.GetAllTableAliases()(tableAlias)
                                Dim aliasTableDef As XmlTableDefinition = ApplicationFunctions.GetTableDefinition(mdetail_tablename, virtualTableDef.ConnectionName)
                                ' The alias table takes its server and database from the virtual
                                ' definition's connection, and its type from the real table's
                                ' definition.
                                Dim aliasTable As New DatabaseTable(virtualTableDef.Connection.DatabaseServer, virtualTableDef.Connection.DatabaseName, tableAlias, mdetail_tablename, aliasTableDef.Type)

                                ' Add this table
                                CurrentWizardDialog.AddTableName(aliasTable.TableAlias, aliasTable)
                            Next


                            'Next, add the columns for this table
                            Dim colList() As ColumnDefinition = virtualTableDef.GetColumns

                            Dim col As ColumnDefinition
                            ' A query column becomes a column definition only when its
                            ' TableAliasName is a registered key in DBTables. The -1 position is
                            ' passed through to InsertColumnDef.
                            For Each col In colList
                                If CurrentWizardDialog.DBTables.ContainsKey(col.TableAliasName) Then
                                    Dim dbTable As DatabaseTable
                                    dbTable = CurrentWizardDialog.DBTables.Item(col.TableAliasName)
                                    CurrentWizardDialog.InsertColumnDef(dbTable.TableName, col.DisplayName, col.TableAliasName, -1)
                                End If
                            Next
                            ' QueryName, QueryDef and IsCustomQuery are set together so that later
                            ' steps treat the panel as this existing custom query.
                            CurrentWizardDialog.QueryName = table.TableAlias
                            'Adding query back into dialog for continuation of edit
                            CurrentWizardDialog.QueryDef = query
                            CurrentWizardDialog.IsCustomQuery = True
                        Else
                            CurrentWizardDialog.AddTableName(table.TableName, table)
                        End If

                        If Not Me.CurrentWizardDialog.CurrentWizardType = PageBuilderWizardDialog.WizardType.CustomQuery Then
                            If (PageBuilderWizardDialog.Instance.Record.PanelType = "Edit One Record") _
                             OrElse (PageBuilderWizardDialog.Instance.Record.PanelType = "Show One Record") Then
                                PageBuilderWizardDialog.Instance.DataSourceArg = GalvaVik.Designer.NamingPolicy.GetClassName(table.TableName)
                            End If
                        End If
                    End If

                Next

                ' Button state after an add. Outside the custom-query wizard, Next is enabled.
                ' With a single table, Finish is turned on when any default field property has
                ' ShowField set, and this block never turns it off. With several tables, Finish is
                ' turned off only when no column definitions exist.
                If Not Me.CurrentWizardDialog.CurrentWizardType = PageBuilderWizardDialog.WizardType.CustomQuery Then
                    If CurrentWizardDialog.DBTables.Count > 0 Then
                        CurrentWizard.NextEnabled = True
                        'Checking fields selected. Only if the fields are selected
                        'then the finish button is enabled. 
                        If CurrentWizardDialog.DBTables.Count = 1 Then
                            Dim tableProp As TableProperties
                            Dim tp As TablePropertiesList
                            tp = GetTablePropsForFirstTable()
                            For Each tableProp In tp
                                If tableProp.ShowField = True Then
                                    CurrentWizard.FinishEnabled = True
                                    EnableOptionalBreadcrumbs(True)
                                    Exit For
                                End If
                            Next
                        ElseIf CurrentWizardDialog.ColumnDefs.Count = 0 Then
                            CurrentWizard.FinishEnabled = False
                            EnableOptionalBreadcrumbs(False)
                        End If
                    End If
                Else
                    ' In the custom-query wizard, Finish and the optional breadcrumbs are only
                    ' disabled here, and only while no column definitions exist.
                    If CurrentWizardDialog.ColumnDefs.Count = 0 Then
                        CurrentWizard.FinishEnabled = False
                        EnableOptionalBreadcrumbs(False)
                    End If
                End If

                ' Fix:
                ' PageBuilder is not regenerating the query for additional FK link.
                If Not PageBuilderWizardDialog.Instance.QueryDef Is Nothing Then
                    ' When a query definition exists and the table count is anything other than 2,
                    ' the query step is asked to add foreign-key clauses to it.
                    If Not CurrentWizardDialog.DBTables.Count = 2 Then
                        CType(CurrentWizard, PageBuilderBaseWizard)._queryStep.PageBuilderQueryPanel1.AddFKClauses()
                    End If
                End If

            ElseIf args.Action = TablesSelectionEventsArgs.ChangeAction.Remove Then

                'remove the tables from the dialog
                Dim table As DatabaseTable
                ' Removal goes by alias, so an aliased copy is removed without touching the base
                ' table. In the Record wizard the table is also dropped from the master-detail
                ' child rows, matched by its real name.
                For Each table In args.Tables
                    CurrentWizardDialog.RemoveTableName(table.TableAlias)

                    'remove table from child table list
                    If CurrentWizardDialog.CurrentWizardType = PageBuilderWizardDialog.WizardType.Record Then
                        Dim tempRecordWizard As RecordWizard = CurrentWizard
                        tempRecordWizard._masterDetailStep.RemoveTableFromChildTableRowList(table.TableName)
                    End If
                Next


                'Update the panel widget when one of the tables of a multi-table panel 
                'for Table Wizards is removed
                If CurrentWizardDialog.CurrentWizardType = PageBuilderWizardDialog.WizardType.Table Then
                    ' The table wizard's filter step rebuilds its field panel so that the removed
                    ' table's fields disappear from it.
                    Dim tableWiz As TableWizard = CurrentWizard
                    tableWiz._filterStep.PopulateFieldPanel()
                End If

                ' With no tables left, the edit label, Finish and the child-removal flag are
                ' reset. QueryName is cleared too, except in the custom-query wizard.
                If CurrentWizardDialog.DBTables.Count < 1 Then
                    Me.lblEditQry.Text = ""
                    CurrentWizard.NextEnabled = True
                    CurrentWizard.FinishEnabled = False
                    EnableOptionalBreadcrumbs(False)
                    PageBuilderWizardDialog.Instance.RemoveChildTables = False
                    If Not Me.CurrentWizardDialog.CurrentWizardType = PageBuilderWizardDialog.WizardType.CustomQuery Then
                        PageBuilderWizardDialog.Instance.QueryName = ""
                    End If
                ElseIf CurrentWizardDialog.DBTables.Count = 1 Then
                    ' With one table left the panel is single-table again, so the child-removal
                    ' flag and parent foreign key are reset.
                    PageBuilderWizardDialog.Instance.RemoveChildTables = False
                    PageBuilderWizardDialog.Instance.ParentForeignKey = Nothing
                    If IsEditMode AndAlso CurrentWizardDialog.ColumnDefs.Count < 1 Then
                        'Handled the case for edit mode
                        'else join to sql db will cause finish button disabled if no column
                        CurrentWizard.NextEnabled = True
                        CurrentWizard.FinishEnabled = False
                        EnableOptionalBreadcrumbs(False)
                    End If

                    If Not Me.CurrentWizardDialog.CurrentWizardType = PageBuilderWizardDialog.WizardType.CustomQuery Then
                        'Checking fields selected. Only if the fields are selected
                        'then the finish button is enabled. 
                        'If user unselected the previous field selection, disable finish button
                        Dim columnDef As TableProperties
                        Dim tp As TablePropertiesList
                        tp = GetTablePropsForFirstTable()
                        ' Each property sets the buttons, and the loop stops at the first
                        ' ShowField. The net result is that Finish is on only if some property
                        ' shows. For example, properties [hidden, shown] end with Finish on. An
                        ' empty list leaves the buttons as they were.
                        For Each columnDef In tp
                            If columnDef.ShowField = True Then
                                CurrentWizard.NextEnabled = True
                                CurrentWizard.FinishEnabled = True
                                EnableOptionalBreadcrumbs(True)
                                Exit For
                            Else
                                CurrentWizard.NextEnabled = True
                                CurrentWizard.FinishEnabled = False
                                EnableOptionalBreadcrumbs(False)
                            End If
                        Next

                        If (PageBuilderWizardDialog.Instance.Record.PanelType = "Edit One Record") _
                         OrElse (PageBuilderWizardDialog.Instance.Record.PanelType = "Show One Record") Then
                            Dim dbTable As DatabaseTable
                            ' The loop keeps the last value. With one table left, that is this
                            ' table's class name.
                            For Each dbTable In CurrentWizardDialog.DBTables.Values
                                PageBuilderWizardDialog.Instance.DataSourceArg = GalvaVik.Designer.NamingPolicy.GetClassName(dbTable.TableName)
                            Next
                        End If
                    End If
                Else
                    ' With two or more tables left, Finish is enabled only when more than one
                    ' column definition exists. Otherwise the buttons keep their state.
                    If CurrentWizardDialog.ColumnDefs.Count > 1 Then
                        CurrentWizard.NextEnabled = True
                        CurrentWizard.FinishEnabled = True
                        EnableOptionalBreadcrumbs(True)
                    End If
                End If


            End If
        End Sub            'OnSelectedTablesChanging

        ' Return true if the selected tables are all from the specified database.
        ' this is used to prevent the FK Left/Right comboboxes from becoming corrupted.
        Private Function SelectedTablesAreAllFromDB(ByVal dbName As String, ByRef currentDBName As String) As Boolean
            ' Database names are compared after InvariantLCase. An empty DBTables returns True.
            ' The first table from another database stops the scan and passes its name back
            ' through currentDBName.
            For Each table As DatabaseTable In CurrentWizardDialog.DBTables.Values
                If Not BaseClasses.Utils.StringUtils.InvariantLCase(table.DatabaseName) = BaseClasses.Utils.StringUtils.InvariantLCase(dbName) Then
                    currentDBName = table.DatabaseName
                    Return False
                End If
            Next
            Return True
        End Function

        Private Function SelectedTablesContainACustomQuery() As Boolean
            ' Each selected table's definition is looked up through the current connection. A
            ' table with no definition counts as not being a custom query.
            For Each table As DatabaseTable In PageBuilderWizardDialog.Instance.DBTables.Values
                ' does current table (being examined) contain a query?
                Dim tableDef As XmlTableDefinition = PageBuilderBaseWizardStep.GetLinkedOrUnlinkedTableDef _
                             (table.TableName, PageBuilderWizardDialog.Instance.CurrentDBConnection)
                If Not tableDef Is Nothing AndAlso tableDef.Type = TABLETYPES.VIRTUAL Then
                    Return True
                End If
            Next

            Return False
        End Function

        Public Function GetSelectedTables() As GalvaVik.Designer.DatabaseTable()
            ' The public overload always rebuilds the selection control from the dialog's DBTables
            ' first, so the returned array mirrors the dialog's table list.
            Return GetSelectedTables(True)
        End Function

        ' converts the selection structure in the treeview into a single array list of selected tables (could be views).
        Private Function GetSelectedTables(ByVal init As Boolean) As GalvaVik.Designer.DatabaseTable()
            ' This is only the starting capacity; the ArrayList grows past 25 entries as needed.
            Const DEFAULT_TABLE_COUNT As Integer = 25
            Dim selectedDBTables As New ArrayList(DEFAULT_TABLE_COUNT) ' as DatabaseTable objects

            If init Then
                InitializeUI()
            End If
            ' Only the two levels are read: grouping nodes and their table nodes. DirectCast
            ' throws if a table node's Tag does not hold a DatabaseTable.
            For Each treeNode As TreeNode In DatabaseTableSelection1.tvSelectedTables.Nodes
                For Each tableNode As TreeNode In treeNode.Nodes
                    ' the node's tag holds its DatabaseTable
                    Dim dbTable As DatabaseTable = DirectCast(tableNode.Tag, DatabaseTable)
                    selectedDBTables.Add(dbTable)
                Next

            Next
            Return DirectCast(selectedDBTables.ToArray(GetType(DatabaseTable)), DatabaseTable())
        End Function
         

        ' create the selected table lists
        Private Sub InitializeUI()
            ' InitializeUI runs from the constructor, from every OnShowStep and from
            ' GetSelectedTables(True), so the control is always reset from the dialog state rather
            ' than keeping its own selection.
            DatabaseTableSelection1.InsidePanelWizard = True
            DatabaseTableSelection1.lblSelectedTables.Text = "&Selected Tables/Views"

            Dim selected As New ArrayList
            Dim table As DatabaseTable
            For Each table In CurrentWizardDialog.DBTables.Values
                selected.Add(table)
            Next

            ' At most one connection is offered, the dialog's current one. The variable is
            ' declared As Object, so the Add and ToArray calls on it are late-bound.
            Dim connectionList As Object = New ArrayList
            If Not PageBuilderWizardDialog.Instance.CurrentDBConnection Is Nothing Then
                connectionList.Add(PageBuilderWizardDialog.Instance.CurrentDBConnection)
            End If

            Try
                Dim isCustomQuery As Boolean = False
                ' The custom-query flag and the dialog's tables, typed as TableInfo, are passed to
                ' the control. ToArray with GetType(TableInfo) throws if an element is not a
                ' TableInfo.
                If PageBuilderWizardDialog.Instance.CurrentWizardType = PageBuilderWizardDialog.WizardType.CustomQuery Then
                    isCustomQuery = True
                End If
                Me.DatabaseTableSelection1.Initialize( _
                connectionList.ToArray(GetType(BaseClasses.Configuration.DatabaseConnection)), _
                PageBuilderWizardDialog.Instance.SchemaManager, _
                DirectCast(selected.ToArray(GetType(TableInfo)), GalvaVik.Designer.TableInfo()), _
                True, isCustomQuery)
            Catch ex As Exception
                DesignerUtilities2.ShowMessage(Me.Wizard, "Error Initializing Table List", ex.Message)
                ' If the control cannot be initialized, the error is shown and the wizard jumps
                ' back to the step named "DatabaseServerStep".
                DirectCast(CurrentWizard, PageBuilderBaseWizard).JumpToStepByName("DatabaseServerStep")
            End Try
        End Sub

#End Region

#Region "Alias support"


        Private Sub btnNewAlias_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNewAlias.Click
            ' add a new alias to this query
            Dim _addAliasTable As DatabaseTable = DatabaseTableSelection1.GetSelectedTableInSelectedTree()

            ' tables must exist before they can be aliased!
            If _addAliasTable Is Nothing Then
                Dim msg As String = "Please select a table or view that you would like to create an alias for." & _
                "  An alias will allow you to join a table with itself by creating multiple instances of the table, " & _
                "each with a unique alias."
                MessageBox.Show(Wizard, msg, "Table Needed", MessageBoxButtons.OK, _
                    MessageBoxIcon.Warning)

                Return
            End If

            ' All aliases currently in the selected tree are passed to the alias dialog along with
            ' the simple table name, so the new alias can be checked against them there.
            Dim aliasList As IDictionary = GetAliasList()

            Dim aliasInfo As New Dialogs.QueryAliasInfo("TemporaryQueryName", _
                GetSimpleTableNameFromCompoundTableName(_addAliasTable.TableName), aliasList)
            Dim aliasDialog As New Dialogs.TableAliasDialog(aliasInfo)
            aliasDialog.ShowDialog()

            Dim selTableVar As TreeNode
            If aliasDialog.DialogResult = DialogResult.OK Then
                ' The alias entry copies server, database, real table name and type, and differs
                ' only in TableAlias. Cancelling the dialog leaves both the tree and the dialog
                ' unchanged.
                Dim atbl As New DatabaseTable(_addAliasTable.DatabaseServer, _
                _addAliasTable.DatabaseName, aliasInfo.AliasName, _addAliasTable.TableName, _addAliasTable.Type)
                selTableVar = DatabaseTableSelection1.AddToSelectedTree(atbl)

                ' Add the alias to the selected table list and to the dialog
                PageBuilderWizardDialog.Instance.AddTableName(atbl.TableAlias, atbl)
            End If
        End Sub

        Private Sub btnDeleteAlias_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteAlias.Click
            Const APTTEXT As String = "Delete Alias Confirmation"

            ' delete the selected alias (if an alias is selected)
            Dim tableInCQL As String = GetCurrentAliasName()
            ' GetCurrentAliasName returns "" both when nothing is selected and when the selection
            ' is a base table, so either case shows this message.
            If tableInCQL = "" Then
                MessageBox.Show(Wizard, "Your selection is not a table alias.", "Selection not a table alias.")
                Return
            End If

            If IsNothing(tableInCQL) Then
                Return
            End If

            If tableInCQL = "" Then
                Return
            End If

            Dim msg As String = "Delete the alias " & tableInCQL & " from this query?  " & _
            "Doing so will remove any of that alias' selected fields."
            ' Removal needs an explicit OK, because the alias's selected fields are dropped along
            ' with it.
            Dim result As DialogResult = MessageBox.Show(Wizard, msg, APTTEXT, _
                MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)

            If result <> DialogResult.OK Then
                Return
            End If

            Dim dbTable As DatabaseTable = DatabaseTableSelection1.GetSelectedTableInSelectedTree
            If Not dbTable Is Nothing Then
                ' delete alias from wizard dialog
                CurrentWizardDialog.RemoveTableName(dbTable.TableAlias)
                DatabaseTableSelection1.DeleteSelectedTableInSelectedTree()

                Dim selDBTables() As DatabaseTable = DatabaseTableSelection1.GetSelectedTables()
                If selDBTables.Length < 1 Then
                    lblEditQry.Text = ""
                End If
            End If
        End Sub

        ' this returns the name of the current table alias: the alias of the table selected
        ' in the selected table treeview, or "" if that table is not an alias.
        Private Function GetCurrentAliasName() As String
            ' The selection in the selected tree decides the result; TableIsAlias compares the
            ' alias and the table name ignoring case.
            Dim dbTable As DatabaseTable = DatabaseTableSelection1.GetSelectedTableInSelectedTree

            If dbTable IsNot Nothing Then
                If Not TableIsAlias(dbTable) Then
                    Return ""
                Else
                    Return dbTable.TableAlias
                End If
            End If
            Return ""
        End Function

        ' see if we already have a selected view with the given alias.
        Private Function IsAliasAView(ByVal aliasName As String) As Boolean
            ' Only top-level nodes are compared, by exact case-sensitive text. With no match the
            ' function returns its default, False.
            Dim selectedNodeCollection As TreeNodeCollection = DatabaseTableSelection1.tvSelectedTables.Nodes
            For Each node As TreeNode In selectedNodeCollection
                If node.Text = aliasName Then
                    Return True
                End If
            Next
        End Function

        Private Function IsCurrentAliasAView() As Boolean
            ' With nothing selected in the available tree, the function falls through to its
            ' default, False.
            If Not IsNothing(DatabaseTableSelection1.tvAvailableTables.SelectedNode) Then
                Return IsAliasAView(DatabaseTableSelection1.tvAvailableTables.SelectedNode.Text)
            End If
        End Function

        ' Return the list of aliases in use.
        Private Function GetAliasList() As IDictionary
            ' Keys and values are both the alias, sorted. SortedList.Add throws on a duplicate
            ' key, so every alias in the tree must be distinct.
            Dim lst As IDictionary = New SortedList
            For Each node As TreeNode In DatabaseTableSelection1.tvSelectedTables.Nodes
                For Each tablenode As TreeNode In node.Nodes
                    Dim table As DatabaseTable = DirectCast(tablenode.Tag, DatabaseTable)
                    lst.Add(table.TableAlias, table.TableAlias)
                Next
            Next
            Return lst
        End Function

#End Region

        Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)

            ' The checks run in a fixed order: at least one table, a primary key for single-table
            ' record panels, a query name for multi-table or custom panels, a non-empty tree, then
            ' column seeding. Each failure jumps back here and sets e.Cancel.
            If IsNothing(CurrentWizardDialog.DBTables) OrElse CurrentWizardDialog.DBTables.Count < 1 Then
                CurrentWizard.JumpToStep(Me)
                MessageBox.Show(PageBuilderWizardDialog.Instance, "Please select at least one table.", _
                    "No Tables Selected")
                e.Cancel = True
                DatabaseTableSelection1.Focus()
                Return
            End If

            If CurrentWizardDialog.DBTables.Count = 1 Then
                'Primary key columns are enforced only for the panel types that require them
                If PanelTypeAndWizardTypeRequirePrimaryColumns() Then
                    Dim table As DatabaseTable = Nothing
                    Dim tableName As String = ""
                    If IsNothing(CurrentWizardDialog.DBTables.Values) Then
                        CurrentWizard.JumpToStep(Me)
                        e.Cancel = True
                        Return
                    End If
                    ' With exactly one table, the loop leaves that table in table and tableName.
                    For Each table In CurrentWizardDialog.DBTables.Values
                        tableName = table.TableName
                    Next

                    Dim tableDef As XmlTableDefinition = Me.GetLinkedOrUnlinkedTableDef(table.TableName, CurrentWizardDialog.CurrentDBConnection)
                    If IsNothing(tableDef) OrElse IsNothing(table) Then
                        CurrentWizard.JumpToStep(Me)
                        e.Cancel = True
                        Return
                    End If

                    Dim primaryColumns As ArrayList = tableDef.GetPrimaryColumns
                    ' A Nothing list of primary columns skips the check; only an empty list blocks
                    ' the step.
                    If Not IsNothing(primaryColumns) AndAlso primaryColumns.Count = 0 Then
                        Dim msg, caption As String

                        msg = """" & table.TableName & """ has no primary key columns, and cannot be used as the only table" & _
                        " in a record panel or an edit table panel." & vbCrLf & "There are several ways to remedy this:"

                        msg = msg & vbCrLf & "- If you are certain that " & table.TableName & _
                        " supports adding and inserting records, you may " & vbCrLf & _
                        "  click on the " & table.TableName & " node in the Databases section of the Application" & _
                        " Explorer and check the " & vbCrLf & _
                        "  ""Allow insert, update, and delete on table/view"" checkbox."

                        ' The second remedy offered depends on the licensed VirtualPrimaryKey
                        ' feature. Without that feature, the message instead suggests adding a key
                        ' in the database or upgrading.
                        If Designer.Licensing.LicenseManager.IsFeatureEnabled(Designer.Licensing.LicenseManager.Features.VirtualPrimaryKey) Then
                            msg = msg & vbCrLf & "- " & _
                            "You may add a ""Virtual Primary Key"" by clicking on the " & table.TableName & _
                            " node in the Databases" & vbCrLf & _
                            "  section of the Application Explorer and editing the table properties."
                        Else
                            msg = msg & vbCrLf & _
                            "- You might consider adding a primary key definition " & _
                            "to the " & table.TableName & " table in your database, or " & vbCrLf & "  " & _
                            "using Virtual Primary Key support available by upgrading to " & _
                            "GalvaVik Designer Enterprise Edition by contacting GalvaVik " & _
                            "at (555) 555-0100 or sales@vendor.example."
                        End If

                        caption = "Panel Requires a Primary Key"

                        CurrentWizard.JumpToStep(Me)
                        MessageBox.Show(Wizard, msg, caption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        e.Cancel = True
                        Return
                    End If


                End If
            ElseIf (PageBuilderWizardDialog.Instance.QueryName = "") Then
                ' Multi-table panels and custom queries need a query name, which is generated only
                ' while none is set. One-record panels use it as their data source; a custom query
                ' has no panel record.
                PageBuilderWizardDialog.Instance.QueryName = CurrentWizard.CreateQueryName()
                If Not CurrentWizardDialog.CurrentWizardType = PageBuilderWizardDialog.WizardType.CustomQuery AndAlso _
                 ((PageBuilderWizardDialog.Instance.Record.PanelType = "Edit One Record") _
                 OrElse (PageBuilderWizardDialog.Instance.Record.PanelType = "Show One Record")) Then
                    PageBuilderWizardDialog.Instance.DataSourceArg = PageBuilderWizardDialog.Instance.QueryName
                End If
            End If

            ' The tree is checked as well as DBTables, and an empty tree keeps the user on this
            ' step.
            Dim selDBTables() As DatabaseTable = DatabaseTableSelection1.GetSelectedTables()

            If selDBTables.Length = 0 Then
                CurrentWizard.JumpToStep(Me)
                e.Cancel = True
                Return
            End If

            If Not CurrentWizardDialog.MultipleTablesUsed() AndAlso Not CurrentWizardDialog.CurrentWizardType = PageBuilderWizardDialog.WizardType.CustomQuery _
                AndAlso Not IsNothing(CurrentWizardDialog.ColumnDefs) AndAlso CurrentWizardDialog.ColumnDefs.Count = 0 Then
                AddDefaultColumns()
            End If

            If CurrentWizardDialog.MultipleTablesUsed() OrElse _
                CurrentWizardDialog.CurrentWizardType = PageBuilderWizardDialog.WizardType.CustomQuery Then
                If Not IsNothing(CurrentWizardDialog.ColumnDefs) AndAlso CurrentWizardDialog.ColumnDefs.Count = 0 Then
                    AddAllColumns()
                End If
            End If

            'set the FieldsStep to gather field information only for these particular tables
            CType(CurrentWizard, PageBuilderBaseWizard)._fieldsStep.PopulateTablesAndFields()

        End Sub

        ''' <summary>
        ''' The panel type is compared as an exact, case-sensitive string against the three types
        ''' that need a key to locate a record.
        ''' </summary>
        Private Function PanelTypeAndWizardTypeRequirePrimaryColumns() As Boolean
            Dim panelType As String
            panelType = CurrentWizardDialog.CurrentPanelType

            If panelType = "Show One Record" OrElse panelType = "Edit One Record" _
                    OrElse panelType = "Edit Multiple Records" Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function TableIsAlias(ByVal dbtable As DatabaseTable) As Boolean
            ' For example, alias "orders" and table "Orders" is not an alias, while alias "o2" and
            ' table "Orders" is.
            If BaseClasses.Utils.StringUtils.InvariantLCase(dbtable.TableAlias) = BaseClasses.Utils.StringUtils.InvariantLCase(dbtable.TableName) Then
                Return False
            End If
            Return True
        End Function

        Private Sub AddAllColumns()
            Dim dbentry As DictionaryEntry
            ' add all the columns from all of the DBTables
            For Each dbentry In CurrentWizardDialog.DBTables
                Dim linkedTableDef As XmlTableDefinition = GetLinkedOrUnlinkedTableDef _
                (DirectCast(dbentry.Value, DatabaseTable).TableName, CurrentWizardDialog.CurrentDBConnection)
                Dim columns() As ColumnDefinition = linkedTableDef.GetColumns
                Dim colDef As ColumnDefinition
                For Each colDef In columns
                    Dim dbcolDef As New AliasColumnDefinition(colDef)
                    Dim dbtable As DatabaseTable = DirectCast(dbentry.Value, DatabaseTable)
                    If Not dbtable.TableAlias = dbtable.TableName Then
                        dbcolDef.TableDef.TableAliasName = dbtable.TableAlias
                        dbcolDef.AliasName = dbtable.TableAlias
                    End If
                    CurrentWizardDialog.ColumnDefs.Add(dbcolDef)
                    'Add sorting for the field
                    Dim sortObj As SortObject
                    ' Each added column also gets a sort entry keyed by the table definition's
                    ' name and the column's display name.
                    sortObj = New SortObject(linkedTableDef.TableName, dbcolDef.DisplayName, True)
                    CurrentWizardDialog.AddSort(sortObj)
                Next
            Next
        End Sub

        Private Sub AddDefaultColumns()
            ' Defaults apply only to a single table outside the custom-query wizard. Otherwise
            ' only the button update at the end runs.
            If Not Me.CurrentWizardDialog.CurrentWizardType = PageBuilderWizardDialog.WizardType.CustomQuery AndAlso _
               CurrentWizardDialog.DBTables.Count = 1 Then
                'determine what columns are default
                'If the current table has some fields in the field list
                'assume that it is all the fields that they want displayed in the panel.
                'If not, find the default fields from within the table definition.
                Dim defFile As XmlTableDefinition
                Dim tp As TablePropertiesList = GetTablePropsForFirstTable()

                ' The table definition stored in the property list is preferred; it is looked up
                ' through the current connection only when that list carries none.
                If Not tp Is Nothing Then
                    If Not tp.TableDef Is Nothing Then
                        defFile = tp.TableDef
                    Else
                        defFile = GetLinkedOrUnlinkedTableDef(tp.TableName, CurrentWizardDialog.CurrentDBConnection)
                    End If

                    'add the default columns to the lists.
                    Dim prop As TableProperties

                    For Each prop In tp
                        If prop.ShowField = True Then
                            ' Each property with ShowField becomes a column definition, found by
                            ' any of the column's names.
                            Dim dbColDef As ColumnDefinition = defFile.GetColumnByAnyName(prop.FieldName)
                            Dim aliasDbColDef As New AliasColumnDefinition(dbColDef)
                            CurrentWizardDialog.ColumnDefs.Add(aliasDbColDef)
                        End If

                        'add the filters, sorts, and searches to the lists.
                        ' for table wiz, add the default filters/sorts/searches to lists.
                        If TypeOf CurrentWizard Is TableWizard Then
                            If prop.Filter = True Then
                                Dim fltrObj As FilterObject
                                fltrObj = New FilterObject(defFile.TableName, prop.FieldName, PageBuilder.FilterInfo.FilterFormatType.AboveTable)
                                CurrentWizardDialog.AddFilter(fltrObj)
                            End If

                            If prop.Sortable Then
                                Dim sortObj As SortObject
                                sortObj = New SortObject(defFile.TableName, prop.FieldName, True)
                                CurrentWizardDialog.AddSort(sortObj)
                            End If


                            If prop.Searchable Then
                                CurrentWizardDialog.AddSearch(PageBuilderBaseWizardStep.CreateTableIdentifier _
                                        (tp.TableName, prop.FieldName))
                                CurrentWizardDialog.SearchTable = defFile.TableName
                            End If
                        End If
                    Next
                    If TypeOf CurrentWizard Is TableWizard Then
                        ' The filter panel is rebuilt only when a filter or sort was actually
                        ' added.
                        If CurrentWizardDialog.FilterList.Count > 0 OrElse CurrentWizardDialog.SortList.Count > 0 Then
                            CType(CurrentWizard, TableWizard)._filterStep.PopulateFieldPanel()
                        End If
                    End If
                End If
            End If

            'This we can do for all cases. 
            If CurrentWizardDialog.ColumnDefs.Count > 0 Then
                CurrentWizard.NextEnabled = True
                CurrentWizard.FinishEnabled = True
                EnableOptionalBreadcrumbs(True)
            Else
                CurrentWizard.NextEnabled = True
                CurrentWizard.FinishEnabled = False
                EnableOptionalBreadcrumbs(False)
            End If

        End Sub

        ''' <summary>
        ''' An API function for the current selected table/view's default column properties.
        ''' </summary>
        ''' <remarks>
        ''' should be called only from dialog functions in the scenario where defaults
        ''' are being populated.
        ''' </remarks>
        Private Function GetTablePropsForFirstTable() As TablePropertiesList
            Dim table As DatabaseTable = Nothing
            ' Takes whatever entry the dictionary enumerates first. DBTables must hold at least
            ' one table, or table stays Nothing and reading TableName throws; every caller here
            ' calls this only when exactly one table is selected.
            For Each kvp As DictionaryEntry In CurrentWizardDialog.DBTables
                table = DirectCast(kvp.Value, DatabaseTable)
                Exit For
            Next
            Return GetTableProps(table.TableName)
        End Function

        ''' <summary>
        ''' Returns the default list of columns for the given table.
        ''' </summary>
        Private Function GetTableProps(ByVal tableName As String) As TablePropertiesList
            ' The panel template path is made relative to the current theme's root, and that theme
            ' template, the table definition and the schema manager decide the default field
            ' properties.
            Dim defFile As XmlTableDefinition = GetLinkedOrUnlinkedTableDef(tableName, CurrentWizardDialog.CurrentDBConnection)

            Dim templateName As String = CurrentWizardDialog.TemplateFilePath
            Dim designThemesRoot As String = CommonUtils.GetDesignThemesPath(DesignerApplicationSettings.Current.Theme, "")
            Dim themeRelativeTemplateName As String = BaseClasses.Utils.FileUtils.GetRelativePathFromFullPath(designThemesRoot, templateName)
            Dim templateVar As PanelTemplate = DesignTemplateHelper.GetThemeTemplate(themeRelativeTemplateName)
            Return AppWizardUtils.GetDefaultTableProps(defFile, templateVar, Nothing, True, False, CurrentWizardDialog.SchemaManager)
        End Function

    End Class

End Namespace
