#Region "Imports directives"

Imports System.IO
Imports TSWizards

Imports BaseClasses.Configuration
Imports BaseClasses.Utils
Imports GalvaVik.Design
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.Skin
Imports GalvaVik.Designer.CodeGenerator
Imports GalvaVik.Designer.DataSource
Imports GalvaVik.Designer.XmlDefinition
Imports GalvaVik.Designer.Definition
Imports GalvaVik.Designer.Image
Imports GalvaVik.Designer.VBParser
Imports GalvaVik.Designer.ApplicationFunctions
Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.Designer.Tbf
Imports GalvaVik.Designer.Utils
Imports GalvaVik.Designer.AppWizardUtils
Imports GalvaVik.DesignerUI.Main
Imports GalvaVik.DesignerUI.Dialogs
Imports GalvaVik.DesignerUI.PageBuilder
Imports GalvaVik.DesignerUI.PageBuilder.Utils
Imports GalvaVik.DesignerUI.TableProperties
Imports GalvaVik.DesignerUI.PageProperties
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes

#End Region ' Imports directives

Namespace DesignerUI

#Region "PageBuilderBaseWizard class"

Partial Public Class PageBuilderBaseWizard
	Inherits BaseWizard

	Protected Const OPTIONAL_STRING As String = "(Optional)"

#Region "Member variable declarations"

	Public Const DatabaseServerStepName As String = "DatabaseServerStep"
	Public Const TablesStepName As String = "TablesStep"
	Public Const FieldsStepName As String = "FieldsStep"
	Public Const ButtonStepName As String = "ButtonStep"
	Public Const QueryStepName As String = "QueryStep"

	Public _databaseServerStep As PageBuilderDatabaseServerStep
	Public _tableStep As TablesStep
	Public _fieldsStep As FieldsStep
	Public _buttonStep As ButtonStep
	Public _queryStep As QueryStep

	Protected _startingStepName As String
	Private _isEditMode As Boolean

#End Region ' Member variable declarations

#Region "Constructors"

	Public Sub New()
	End Sub

	Public Sub New(ByVal editMode As Boolean, Optional ByVal jumpToStep As String = Nothing)
		Me.New()

		Me.InitializeComponent()

		_isEditMode = editMode
		' Assigning the WithEvents field attaches help_Click to the base wizard's help button.
		Me.helpButton = help

		' Finish closes the dialog with OK unless OnFinishClicked resets the result to None.
		finish.DialogResult = DialogResult.OK
	End Sub

#End Region

#Region "Properties"

	Public ReadOnly Property DefaultConnections() As DatabaseConnection()
		Get
			Dim db As PageBuilderDatabaseServerStep
			' Throws if the step registered under this name is not a
			' PageBuilderDatabaseServerStep.
			db = CType(Steps(DatabaseServerStepName), PageBuilderDatabaseServerStep)
			Return db.DefaultConnections(True)
		End Get
	End Property

	Public ReadOnly Property IsEditMode() As Boolean
		Get
			Return _isEditMode
		End Get
	End Property

	Public ReadOnly Property FinishButton() As Button
		Get
			Return finish
		End Get
	End Property

#End Region

#Region "Page Generation Functions"

	''' <summary>
	''' Stored on the main form so the next wizard opens with the same size and position.
	''' </summary>
	Protected Overridable Sub SaveSizeAndLocation()
		MainForm.Instance.PageBuilderTableWizardSize = PageBuilderWizardDialog.Instance.Size
		MainForm.Instance.PageBuilderWizardLocation = PageBuilderWizardDialog.Instance.Location
	End Sub

	Protected Sub EnableAllSteps()
		Dim bc As TSWizards.BreadCrumb
		For Each bc In Me.BreadCrumbs.Values
			bc.SetEnabled(True)
		Next
	End Sub

	''' <summary>
	''' No-op by default. Subclasses jump to the step named in _startingStepName.
	''' </summary>
	Public Overridable Sub JumpToSelectedStep()
	End Sub

	Public Sub JumpToStepByName(ByVal stepName As String)
		Me._startingStepName = stepName
		Me.JumpToSelectedStep()
	End Sub

	''' <summary>
	''' No-op by default. Subclasses remove the columns the user deselected.
	''' </summary>
	Protected Overridable Sub RemoveColumnsFromQuery(ByVal aliasColumnList As ArrayList, ByVal nq As XmlTableDefinition)
	End Sub

	Protected Sub UpdateSelectedTables()
		Dim wizard As PageBuilderWizardDialog = PageBuilderWizardDialog.Instance
		Dim tName As String
		Dim tableDef As XmlTableDefinition
		Dim dbtable As DatabaseTable
		Dim dbtableName As String
		' Re-registers every table alias from the saved query definition except the query's own
		' alias. The comparison ignores case.
		If ((Not wizard.QueryDef Is Nothing) AndAlso Not (wizard.QueryDef.GetAllTableAliases() Is Nothing)) Then
			For Each tName In wizard.QueryDef.GetAllTableAliases().Keys
				If StringUtils.InvariantLCase(tName) <> StringUtils.InvariantLCase(wizard.QueryName) Then
					dbtableName = CStr(wizard.QueryDef.GetAllTableAliases()(tName))
					' get table definition for the table in the query definition
					tableDef = GetTableDefinition(dbtableName, wizard.CurrentDBConnection.ConnectionName)
					' create a new DbTable object out of the table definition
					dbtable = New DatabaseTable(tableDef.Connection.DatabaseServer, tableDef.Connection.DatabaseName, tName, dbtableName, tableDef.Type)
					wizard.AddTableName(dbtable.TableAlias, dbtable)
				End If
			Next
		End If
	End Sub

	Protected Sub CreateOrUpdateQuery()
		Dim changeType As EntityChangeEventArgs.EntityAction
		Dim nq As XmlTableDefinition
		Dim added As Boolean
		Dim cols As System.Array
		Dim col, aCol As ColumnDefinition
		Dim wizard As PageBuilderWizardDialog = PageBuilderWizardDialog.Instance
		Dim addedPKCols As ArrayList
		Dim rbuCol As ColumnDefinition
		changeType = Nothing

		' An empty name gets a generated one, based on the page file name.
		If wizard.QueryName = "" Then
			wizard.QueryName = Me.CreateQueryName()
		End If
		' A free name creates a new virtual table and raises an Added event. A name already in use
		' loads and updates the existing definition and raises Changed.
		If Not QueryNameDialog.IsComponentNameTaken(wizard.QueryName, False, Nothing, Nothing, wizard.DBConnectionList, False, Nothing) Then
			nq = New XmlTableDefinition
			nq.CreateVirtualTable(wizard.QueryName, "1", wizard.CurrentDBConnection.ConnectionName, GetApplicationName())
			added = True
			changeType = EntityChangeEventArgs.EntityAction.Added
			' For table and record wizards, the record is switched from its incoming table to the
			' new query.
			If wizard.CurrentWizardType <> PageBuilderWizardDialog.WizardType.CustomQuery Then
				wizard.Record.ConvertTableToQuery(wizard.IncomingTableName, wizard.QueryName)
			End If
		Else
			nq = wizard.SchemaManager.GetCurrentlyLinkedTableDefinition(wizard.QueryName)
			added = False
			changeType = EntityChangeEventArgs.EntityAction.Changed
		End If

		nq.Connection = wizard.CurrentDBConnection
		nq.ConnectionName = wizard.CurrentDBConnection.ConnectionName

		' This must run before the delete loop below. Otherwise tables that are known only from
		' the saved query definition would be missing from DBTables, and their columns would be
		' deleted.
		UpdateSelectedTables()

		cols = nq.GetColumns()

		'  get rid of the old columns no longer selected by the user
		For Each col In cols
			' Drops columns whose table alias is no longer among the selected tables.
			If Not wizard.DBTables.Contains(col.TableAliasName) Then
				nq.DeleteColumn(col.InternalName)
			End If
		Next

		' customqueries when we are editing the custom query
		' delete the unselected columns
		' this somehow keeps the ordering of the columns
		' when user orders using Order by param
		Me.RemoveColumnsFromQuery(wizard.ColumnDefs, nq)

		' update the querydef for this page
		If wizard.QueryDef Is Nothing Then
			' InitializeUI may set QueryDef. Only if it is still Nothing afterwards is an empty
			' definition created.
			Me._queryStep.InitializeUI()
		End If

		If wizard.QueryDef Is Nothing Then
			wizard.QueryDef = New QueryDefinition()
		End If

		' hold list of columns for pks
		addedPKCols = New ArrayList(5)

		' add all columns ..
		AddColumnsToQueryDef(wizard.ColumnDefs, nq, addedPKCols)
		' take care of the table and column in the where clause in alias.columnname format
		' since the newly generated astext will contain this syntax
		' the user could have deleted a column from the existing list
		' but may have it as a where parameter in at least one of the where clause
		' so we ensure that all column, foreign keys and tables referred to in the where clause
		' are added to the query definition
		' if the FilteredColumnList has a reference to a columnname
		' that is not in the where clause then we still include it this column
		' in the TableDefinition
		' (this mimics the edit wizard behavior when it returns the list of unavailable column)
		' Add all the FilterClause references to the Handle the Where clause
		If TypeOf Me Is TableWizard Then
			Dim f As FilterObject
			For Each f In CType(Me, TableWizard)._filterStep.GetAboveTableFilteredColumnsList()
				' With several tables, f.TableName is used as a key into DBTables so that the real
				' table name and alias are recorded.
				If PageBuilderWizardDialog.Instance.MultipleTablesUsed Then
					Dim tempdbtable As DatabaseTable = CType(PageBuilderWizardDialog.Instance.DBTables(f.TableName), DatabaseTable)
					PageBuilderWizardDialog.Instance.AddRequiredButUnselectedColumn(tempdbtable.TableName, f.FieldName, tempdbtable.TableAlias)
				Else
					PageBuilderWizardDialog.Instance.AddRequiredButUnselectedColumn(f.TableName, f.FieldName, "")
				End If
			Next

			' Ensure that the TableWizard as well as the query created from the RecordWizard contain
			' the columns specified in the search list
			Dim searchFromColumn As String
			Dim colName As String
			Dim tName As String
			For Each searchFromColumn In PageBuilderWizardDialog.Instance.SearchList
				tName = PageBuilderBaseWizardStep.GetTableNameFromTableAndFieldName(searchFromColumn)
				colName = PageBuilderBaseWizardStep.GetFieldNameFromTableAndFieldName(searchFromColumn)
				PageBuilderWizardDialog.Instance.AddRequiredButUnselectedColumn(tName, colName, "")
			Next
		End If
		' The alias list is rebuilt from scratch so tables the user dropped disappear. The query
		' registers under its own name first, which is why UpdateSelectedTables skips that alias.
		wizard.QueryDef.tableAliases = New SortedList()
		wizard.QueryDef.AddTableAlias(wizard.QueryName, wizard.QueryName)
		Dim tableAliasName As String
		Dim table As DatabaseTable
		For Each tableAliasName In wizard.DBTables.Keys
			table = CType(wizard.DBTables(tableAliasName), DatabaseTable)
			wizard.QueryDef.AddTableAlias(tableAliasName, table.TableName)
		Next
		wizard.EnsureAllTablesAreLinked(Nothing)

		' Add all the WhereClause references to the Query Def
		Dim filter As IDictionary
		Dim tempFieldName As String
		Dim tempColumnName As String
		Dim tempTableAlias As String
		Dim tempTableName As String
		Dim tempOperandValue As String
		Dim tempColumnValue As String
		Dim tempOpType As String
		' Aliases used in where clauses are re-added if the rebuilt list lacks them. Both the
		' filtered field and, for field references, the referenced column are kept as required
		' columns.
		For Each filter In wizard.QueryDef.whereClauses.Values
			' Get the table for this search list item.
			tempTableAlias = DirectCast(filter("TableAlias"), String)
			If Not wizard.QueryDef.TableAliasExists(tempTableAlias) Then
				tempTableName = PageBuilderFilterClauseEditor.FindActualTableName(tempTableAlias)
				wizard.QueryDef.AddTableAlias(tempTableAlias, tempTableName)
			End If

			tempFieldName = DirectCast(filter("Field"), String)
			tempColumnValue = ImlTableComponent.ExtractUniqueFieldValueAliasFromOperandValue(tempFieldName)
			tempColumnName = ImlTableComponent.ExtractFieldValueFromOperandValue(tempFieldName)
			wizard.AddRequiredButUnselectedColumn(tempColumnValue, tempColumnName, "")

			tempOpType = DirectCast(filter("Operand.Type"), String)
			If (tempOpType = "FieldReference") Then
				tempOperandValue = DirectCast(filter("Operand.Value"), String)
				tempTableAlias = ImlTableComponent.ExtractUniqueFieldValueAliasFromOperandValue(tempOperandValue)
				tempColumnName = ImlTableComponent.ExtractFieldValueFromOperandValue(tempOperandValue)

				If Not wizard.QueryDef.TableAliasExists(tempTableAlias) Then
					Dim tableName As String = FilterClauseEditor.GetTableNameFromAlias(wizard.QueryDef, tempTableAlias)
					wizard.QueryDef.AddTableAlias(tempTableAlias, tableName)
				End If
				wizard.AddRequiredButUnselectedColumn(tempTableAlias, tempColumnName, "")
			End If
		Next
		' This runs after the where-clause scan so that columns referenced only by filters, search
		' fields or field-reference operands still end up in the definition. It shares addedPKCols
		' with the first pass.
		AddColumnsToQueryDef(wizard.RequiredButUnselectedColumns, nq, addedPKCols)


		' When the user has set the keys, every column's key flag is rewritten to match the user's
		' choice, including columns kept from an earlier save. Otherwise only the key columns
		' added in this run are marked, and existing flags stay as they were.
		If wizard.VPKsSetByUser Then
			For Each rbuCol In nq.GetColumns
				If wizard.VPKColumnExists(rbuCol.TableAliasName, rbuCol.DisplayName) Then
					rbuCol(DataSources.User) = True
					rbuCol.PrimaryKey = True
				Else
					rbuCol(DataSources.User) = False
					rbuCol.PrimaryKey = False
				End If
			Next
		Else
			For Each aCol In addedPKCols
				aCol.PrimaryKey = True
				aCol(DataSources.User) = True
			Next
		End If

		' Let the new table definition figure out whether it should
		' 	be read only...
		nq.SetReadOnlyInformation(nq.HasPrimayKey() = False)

		' The query definition is serialized into the table definition before it is saved, so
		' later clearing of QueryDef loses nothing.
		nq.SetQueryDefinition(GalvaVik.Designer.V.QueryDefinitionParser.Serialize(wizard.QueryDef))

		' pass this updated table definition to the global top level
		wizard.TableDefinition = nq

		' Update XML files...
		SaveTableDefinition(nq)

		' fire the notification event letting all consumers that we
		' have either modified, changed or deleted the table definition
		MainForm.Instance.MainEntityChangeHandler.RaiseEntityChangeEvent(Me, New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.Table, changeType, JoinConnectionTable(PageBuilderWizardDialog.Instance.CurrentDBConnection.ConnectionName, PageBuilderWizardDialog.Instance.QueryName), False))
		wizard.SchemaManager.IsNeedsRefresh = True
	End Sub

	''' <summary>
	''' Adds each listed column to the query as a virtual column, skipping any that already exist.
	''' fkMap holds one implicit foreign key name per table alias, upper-cased, so all key columns
	''' of one alias share a single key name.
	''' </summary>
	Private Sub AddColumnsToQueryDef(ByVal aliasColumnList As ArrayList, ByVal nq As XmlTableDefinition, ByVal addedPKCols As ArrayList)
		' add a new hashtable to manage, which we add the foreign keys
		' map connection to virtualtable
		' This ensures that dont add more than one foriegn keys
		' corrosponding to a single foreignKeyName
		' Add a unique Foreignkey for each table (e.g Employees)
		' corros. to FKVIRTUAL_EmployeesNwindTest0
		' WHERE KeyName like this:
		' FKVIRTUAL_EmployeesNwindTest0			DataBase: NwindTest	 	TABLE: Employees	 COL: ID
		' FKVIRTUAL_EmployeesNwindTest0			DataBase: NwindTest	 	TABLE: Employees	 COL: Name
		' FKVIRTUAL_EmployeesNwindTest0			DataBase: NwindTest	 	TABLE: Employees	 COL: Address
		Dim fkMap As New Hashtable(5)
		' Setup the hashmap with existing fkeys first
		' of the virtual columns.

		Dim cols As ColumnDefinition
		' Seed the map from columns already in the query, so new key columns reuse the key name
		' already saved for their alias. Only the first implicit key of each column is looked at.
		For Each cols In nq.GetColumns
			' first check if table alias exists in hashmap
			For Each fk As ForeignKey In cols.GetForeignKeys(True, ForeignKey.ForeignKeyType.Implicit)
				If (fkMap.Contains(StringUtils.InvariantUCase(cols.TableAliasName))) Then
					' We don't want to overwrite the existing Foriegn
					' keyname associated with the connection
					Exit For
				End If
				' add to the map the Foriegnkey
				fkMap.Add(StringUtils.InvariantUCase(cols.TableAliasName), fk.Name)
				Exit For ' Just need one iteration to get an implicit key name
			Next ' fk
		Next ' cols
		For Each aliasColumn As AliasColumnDefinition In aliasColumnList
			Dim tableAlias As String
			Dim tableName As String

			' Virtual tables are addressed by their alias and class name. Otherwise a non-empty
			' alias wins over the table name.
			If aliasColumn.TableDef.Type = TABLETYPES.VIRTUAL Then
				tableAlias = aliasColumn.TableAliasName
				tableName = aliasColumn.TableClassName
			ElseIf aliasColumn.AliasName <> "" Then
				tableAlias = aliasColumn.AliasName
				tableName = aliasColumn.TableDef.TableName
			Else
				tableAlias = aliasColumn.TableDef.TableName
				tableName = aliasColumn.TableDef.TableName
			End If

			' The lookup is by display name within the alias, so a column listed twice is added
			' only once.
			Dim columnDef As ColumnDefinition = nq.GetColumn(aliasColumn.DisplayName, tableAlias)
			If columnDef Is Nothing Then
				Dim aliasName As String = aliasColumn.TableDef.TableName
				If Not aliasColumn.AliasName Is Nothing AndAlso aliasColumn.AliasName <> "" Then
					aliasName = aliasColumn.AliasName
				End If
				Dim newColumn As ColumnDefinition = nq.AddColumnAsVirtual(aliasName, aliasColumn.TableDef.TableName, aliasColumn)

				' Key name priority: an existing map entry for the alias, then "FKVIRTUAL_" plus
				' the column's own foreign key name, then a built name. For example, alias "Emp"
				' with unique name "ID" gives "FKVIRTUAL_Emp_ID".
				If aliasColumn.PrimaryKey Then
					Dim nfkname As String = ""
					If fkMap.Contains(StringUtils.InvariantUCase(aliasName)) Then
						nfkname = DirectCast(fkMap(StringUtils.InvariantUCase(aliasName)), String)
					ElseIf aliasColumn.ForeignKeyName <> "" Then
						nfkname = "FKVIRTUAL_" + aliasColumn.ForeignKeyName
					Else
						' we add a new foreign key
						Dim keyname As String
						If aliasColumn.AliasName <> "" Then
							keyname = aliasColumn.AliasName + "_" + aliasColumn.UniqueName
						Else
							keyname = aliasColumn.TableDef.TableName + "_" + aliasColumn.UniqueName
						End If
						nfkname = "FKVIRTUAL_" + keyname

					End If
					newColumn.SetForeignKey(nfkname, aliasColumn.TableDef.TableName, aliasColumn.TableDef.Owner, ForeignKey.ForeignKeyType.Implicit, aliasColumn.UniqueName, aliasColumn.DisplayName)
					If Not fkMap.Contains(StringUtils.InvariantUCase(aliasName)) Then
						fkMap.Add(StringUtils.InvariantUCase(aliasName), nfkname)
					End If
					' The column has the key as primary key, so add it to the list
					If (aliasColumn.PrimaryKey AndAlso (Not addedPKCols Is Nothing)) Then
						addedPKCols.Add(newColumn)
					End If
				End If

				' set the foreign key name for the tw.Record
				If PageBuilderWizardDialog.Instance.CurrentWizardType <> PageBuilderWizardDialog.WizardType.CustomQuery Then
					' Keep the record's foreign key pointing at the renamed virtual key. The match
					' ignores case.
					If aliasColumn.ForeignKeyName <> "" AndAlso StringUtils.InvariantLCase(aliasColumn.ForeignKeyName) = StringUtils.InvariantLCase(PageBuilderWizardDialog.Instance.Record.ForeignKeyName) Then
						PageBuilderWizardDialog.Instance.Record.ForeignKeyName = newColumn.ForeignKeyName
					End If
				End If
			End If
		Next
	End Sub

#End Region ' Page Generation

#Region "Event handlers"

	Protected Overloads Overrides Sub OnLoad(ByVal e As EventArgs)
		' The previous cursor is restored even if loading throws.
		Dim oldCursor As Cursor = Cursor.Current
		Try
			Cursor.Current = Cursors.WaitCursor
			MyBase.OnLoad(e)
		Finally
			Cursor.Current = oldCursor
		End Try
	End Sub

	Protected Sub SetTableDefinitionAndSchemaManager()
		' Only for a single table with no query: the table definition is built from that table. If
		' none is found, the current definition and schema manager are left unchanged.
		If ((PageBuilderWizardDialog.Instance.DBTables.Count = 1) AndAlso (PageBuilderWizardDialog.Instance.QueryName = "")) Then
			' since is single table, we create the table definition
			' on the fly
			Dim td As XmlTableDefinition
			Dim dbtable As DatabaseTable
			For Each kvp As DictionaryEntry In PageBuilderWizardDialog.Instance.DBTables
				dbtable = CType(kvp.Value, DatabaseTable)
			Next

			td = PageBuilderBaseWizardStep.GetLinkedOrUnlinkedTableDef(dbtable.TableName, PageBuilderWizardDialog.Instance.CurrentDBConnection)
			If ((Not td Is Nothing)) Then
				PageBuilderWizardDialog.Instance.TableDefinition = td
				PageBuilderWizardDialog.Instance.SchemaManager = SchemaManagement.Common.SchemaMgr
			End If
		End If

	End Sub

	''' <summary>
	''' Subclasses set e.Cancel to keep the dialog open when a step is invalid.
	''' </summary>
	Protected Overridable Sub ValidateWizardSteps(ByRef e As System.ComponentModel.CancelEventArgs)
	End Sub

#End Region ' Event handlers

	''' <summary>
	''' Writes the table definition to its file (the application's definition file of the table
	''' when it was not read from one) and links it into the wizard's schema, so the query is found
	''' under its name afterwards.
	''' </summary>
	Private Sub SaveTableDefinition(ByVal definition As XmlTableDefinition)
		Dim filePath As String = definition.FilePath
		If filePath Is Nothing OrElse filePath.Trim() = "" Then
			filePath = DesignerUtilities.GetDataAccessPath("", NameFormatter.GetTableFileName(definition.TableName))
		End If
		Directory.CreateDirectory(Path.GetDirectoryName(filePath))
		definition.Definition.XmlDocument.Save(filePath)
		PageBuilderWizardDialog.Instance.SchemaManager.Link(definition)
	End Sub

#Region "UI update functions"

	''' <summary>
	''' Uses the page file name without its extension (without a page, "qry") as the query name.
	''' If that is taken, digits are appended until a name is free. For example, "Orders.aspx" gives "Orders", then
	''' "Orders1", "Orders2".
	''' </summary>
	Public Function CreateQueryName() As String
		' Default the queryname to the panel name.
		Dim newName As String = "qry"
		Dim name As String = newName
		' A custom query of its own (File > New > Custom Query) has no page: it keeps "qry".
		If Not IsNothing(PageBuilderWizardDialog.Instance.Record) Then
			Dim fileInfo As FileInfo = New FileInfo(PageBuilderWizardDialog.Instance.Record.ParentPage.FullFilePath)
			name = fileInfo.Name
			name = name.Substring(0, name.IndexOf(fileInfo.Extension))
			newName = name
		End If
		' If the name is used then create a new name by appending the digits to the end
		' of the proposed name till it works.
		If (QueryNameDialog.IsComponentNameTaken(newName, False, Nothing, Nothing, PageBuilderWizardDialog.Instance.DBConnectionList, False, Nothing)) Then
			Dim digit As Integer = 1
			While (QueryNameDialog.IsComponentNameTaken(newName & digit, False, Nothing, Nothing, PageBuilderWizardDialog.Instance.DBConnectionList, False, Nothing))
				digit = digit + 1
			End While
			Return (newName & digit)
		Else
			Return newName
		End If
	End Function

	Private Sub UpdateStatusBar(ByVal message As String)
		Dim mainWindow As MainForm = MainForm.Instance
		' Does nothing when there is no main window.
		If (Not IsNothing(mainWindow)) Then
			mainWindow.objMainStatusBar.Text = message
		End If
	End Sub

#End Region ' UI update funcitons

#Region "Handle the wizard complete notifications"

	Protected Overloads Overrides Sub OnFinishClicked(ByVal e As EventArgs)
		Try
			Me.Cursor = Cursors.WaitCursor
			UpdateStatusBar("Validating panel information...")

			' Recorded before validation, so the last step shown is kept even when finishing is
			' cancelled.
			PageBuilderWizardDialog.Instance.LastWizardStepNameShownToUser = Me.GetCurrentStep.Name

			Dim vcEventArgs As New System.ComponentModel.CancelEventArgs()
			' Any exception from validation is reported and treated as a cancel, so the dialog
			' stays open.
			Try
				Me.ValidateWizardSteps(vcEventArgs)
			Catch ex As System.Exception
				' NOTE: Be *very* careful in handling the exception, here.  It is too easy
				' to miss the exact piece of code that led to the exception.  It is recommended that you ignore
				' unhandled exceptions here.
				PagePropertiesPageUtils.HandleException(ex)
				vcEventArgs.Cancel = True
			End Try
			If (vcEventArgs.Cancel) Then
				' If the validation fails then do not close the dialog
				UpdateStatusBar("")
				' Overrides the OK result that the finish button would otherwise return, keeping
				' the dialog open.
				PageBuilderWizardDialog.Instance.DialogResult = DialogResult.None
				Return
			End If

			Me.SetTableDefinitionAndSchemaManager()

			Dim rec As RecordInfo = PageBuilderWizardDialog.Instance.Record
			rec.PanelType = PageBuilderWizardDialog.Instance.CurrentPanelType
			' Multi-table or named-query panels bind to the query. Otherwise the panel binds to
			' the one selected table, which is the last entry the loop sees.
			If (PageBuilderWizardDialog.Instance.MultipleTablesUsed OrElse PageBuilderWizardDialog.Instance.QueryName <> "") Then
				rec.SetTableName(PageBuilderWizardDialog.Instance.QueryName)
			Else
				Dim tableName As String
				Dim table As DatabaseTable
				For Each table In PageBuilderWizardDialog.Instance.DBTables.Values
					tableName = table.TableName
				Next
				rec.SetTableName(tableName)
			End If
			rec.PanelPath = PageBuilderWizardDialog.Instance.TemplateFilePath
			rec.TableDefinition = PageBuilderWizardDialog.Instance.TableDefinition

			PageBuilderWizardDialog.Instance.SaveNewDatabaseConnection(PageBuilderWizardDialog.Instance.CurrentDBConnection)

			Dim tableAliasForChildTable As ArrayList
			' Only the record wizard supplies child tables that must stay linked.
			If (Me.GetType() Is GetType(RecordWizard)) Then
				tableAliasForChildTable = CType(Me, RecordWizard)._masterDetailStep.GetSelectedChildTableNames
			Else
				tableAliasForChildTable = Nothing
			End If
			PageBuilderWizardDialog.Instance.EnsureAllTablesAreLinked(tableAliasForChildTable)

			If (PageBuilderWizardDialog.Instance.MultipleTablesUsed OrElse PageBuilderWizardDialog.Instance.QueryName <> "") Then
				UpdateStatusBar("Updating custom query...")
				Me.CreateOrUpdateQuery()
				' Cleared because the definition now lives in the saved table definition.
				PageBuilderWizardDialog.Instance.QueryDef = Nothing
			Else
				' A query that was virtual but now uses one plain table is converted back to that
				' table. The loop leaves the single entry in table.
				If (PageBuilderWizardDialog.Instance.IncomingTableWasVirtual AndAlso PageBuilderWizardDialog.Instance.DBTables.Count = 1) Then
					Dim table As DatabaseTable
					For Each kvp As DictionaryEntry In PageBuilderWizardDialog.Instance.DBTables
						table = CType(kvp.Value, DatabaseTable)
					Next
					PageBuilderWizardDialog.Instance.Record.ConvertQueryToTable(table.TableName, PageBuilderWizardDialog.Instance.QueryName)
				End If
				If Not PageBuilderWizardDialog.Instance.QueryDef Is Nothing Then
					PageBuilderWizardDialog.Instance.Record.QueryDef = PageBuilderWizardDialog.Instance.QueryDef
				End If
			End If
			UpdateStatusBar("Updating panel information...")

			' jira-3792 Updating Fields and buttons before updating search list
			' otherwise there is a problem with formfields and formlabel not working together in reagards to search filed
			' in DataSourceUtils.OptionQuery as we do not know whether it is a search field or not when processing the fields.
			Me._fieldsStep.UpdateFieldsInfo()
			Me._buttonStep.AddSelectedButtons()

			' Any wizard that is not a RecordWizard is cast to TableWizard here, so a subclass of
			' any other type fails at this point.
			If (Me.GetType Is GetType(RecordWizard)) Then
				CType(Me, RecordWizard)._masterDetailStep.UpdateMasterDetail()
			Else
				Dim tw As TableWizard = CType(Me, TableWizard)
				tw._searchStep.UpdateSearchInfo()
				tw._filterStep.PopulateFieldPanel()
				tw._filterStep.UpdateFilterInfo()
				tw._filterStep.UpdateSortInfo()
				tw._orderByStep.UpdateOrderByInfo()
				tw._totalsStep.PopulateFieldPanel()
				tw._totalsStep.UpdatePageTotals()
				tw._totalsStep.UpdateGrandTotals()

			End If

			' Runs after the field, button, search, filter and sort updates so the query
			' definition reflects them.
			Me._queryStep.UpdateQueryDef()

			PageBuilderWizardDialog.Instance.Record.DataSource = PageBuilderWizardDialog.Instance.DataSource
			PageBuilderWizardDialog.Instance.Record.DataSourceArg = PageBuilderWizardDialog.Instance.DataSourceArg

			Dim pfk As RecordPanelForeignKey = PageBuilderWizardDialog.Instance.ParentForeignKey
			If (Not pfk Is Nothing) Then
				PageBuilderWizardDialog.Instance.Record.ForeignKeyName = pfk.FinalForeignKeyName
				PageBuilderWizardDialog.Instance.Record.ParentRecord = pfk.ParentPanelRecordInfo
			Else
				PageBuilderWizardDialog.Instance.Record.ForeignKeyName = Nothing
				PageBuilderWizardDialog.Instance.Record.ParentRecord = Nothing
			End If
			rec.TableDefinition = PageBuilderWizardDialog.Instance.TableDefinition

			Dim errorMessage As String = ""
			Dim dummyStepName As String = ""
			' On failure the dialog stays open, the record is restored, and the wizard jumps to
			' the step named by UpdatePage before the error is shown. Size and location are saved
			' in either case.
			If (Not PageBuilderWizardDialog.Instance.HTMLEditor.UpdatePage(PageBuilderWizardDialog.Instance.Record, PageBuilderWizardDialog.Instance.SchemaManager, errorMessage, dummyStepName)) Then
				' There was a problem creating or updating the page.  Show the error to the user.
				PageBuilderWizardDialog.Instance.DialogResult = DialogResult.None
				'revert back the record info changes
				PageBuilderWizardDialog.Instance.RestoreRecordInfo()
				Me.JumpToStepByName(dummyStepName)
				MessageBox.Show(Me, errorMessage, "Panel Update Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End If

			SaveSizeAndLocation()

		Finally
			' Resets the cursor whether finishing succeeded, was cancelled or threw.
			Me.Cursor = Cursors.Default
		End Try
	End Sub

	Protected Overloads Overrides Sub OnCancelClicked(ByVal e As EventArgs)
		' Cancel also records the last step shown and remembers the dialog size and location.
		PageBuilderWizardDialog.Instance.LastWizardStepNameShownToUser = Me.GetCurrentStep.Name
		SaveSizeAndLocation()
	End Sub

#End Region ' Handle the wizard complete notifications

	''' <summary>
	''' Nothing means the wizard has no optional steps.
	''' </summary>
	Public Overridable Function GetOptionalStepBreadcrumbs() As ArrayList
		Return Nothing
	End Function

	''' <summary>
	''' Names with no breadcrumb are skipped.
	''' </summary>
	Protected Sub AddBreadCrumbIfExisting(ByVal breadcrumbName As String, ByRef aList As ArrayList)
		If (BreadCrumbs.ContainsKey(breadcrumbName)) Then
			aList.Add(BreadCrumbs(breadcrumbName))
		End If
	End Sub


#Region "Context Sensitive Help"

	Private Sub help_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
		 Handles helpButton.Click

		' The help topic is looked up by the current step name in upper case.
		HelpLauncher.ShowHelpTopic(Me.CurrentStep, StringUtils.InvariantUCase(Me.CurrentStep.Name))
	End Sub ' help_Click

#End Region

End Class

#End Region ' PageBuilderBaseWizard class

End Namespace
