Imports System.Reflection
Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement

Namespace DesignerUI

    ''' <summary>
    ''' The modal dialog that hosts one page builder wizard (table, record or custom query panel) and
    ''' holds what its steps share while the user pages through them: the connection, the tables and
    ''' their aliases, the chosen columns, sorts, filters, searches and totals, and the panel record.
    ''' The open dialog is PageBuilderWizardDialog.Instance; the hosted wizard is Controls(0).
    ''' Record (a PageBuilder.RecordInfo), DBConnectionList (a DatabaseConnectionManager) and
    ''' HTMLEditor are held as Object and reached late-bound.
    ''' </summary>
    Public Class PageBuilderWizardDialog
        Inherits System.Windows.Forms.Form

        ''' <summary>The kinds of panel the page builder makes; the values are fixed.</summary>
        Public Enum WizardType
            Record = 0
            Table = 1
            CustomQuery = 2
        End Enum

        ''' <summary>The steps build field identifiers as database, table (or alias) and field joined by this.</summary>
        Private Const FieldIdentifierSeparator As String = "<ISD_FIELD_SEP>"

        Private Shared _instance As PageBuilderWizardDialog

        Private ReadOnly _wizardType As WizardType
        Private ReadOnly _record As Object
        Private ReadOnly _recordSnapshot As Object
        Private _rebuildAccepted As Boolean
        Private _wizard As System.Windows.Forms.Form
        Private _resultSetByWizardCode As Boolean

        Public CurrentDBConnection As BaseClasses.Configuration.DatabaseConnection
        Public DBConnectionList As Object
        Public SchemaManager As SchemaManager
        Public HTMLEditor As Object
        Public QueryDef As ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition
        Public QueryName As String = ""
        Public IsCustomQuery As Boolean
        Public TableDefinition As XmlTableDefinition
        Public IncomingTableName As String
        Public IncomingTableWasVirtual As Boolean
        Public CurrentPanelType As String
        Public TemplateFilePath As String = ""
        Public TemplateDisplayName As String = ""
        Public TemplateDescription As String = ""
        Public ThumbnailPath As String = ""
        Public DataSource As String
        Public DataSourceArg As String
        Public ParentForeignKey As RecordPanelForeignKey
        Public RemoveChildTables As Boolean
        Public VPKsSetByUser As Boolean
        Public SearchOperator As String
        Public SearchIsCaseSensitive As Boolean
        Public SearchTable As String
        Public DefaultSortOrder As String
        Public SecondarySortOrder As String
        Public LastWizardStepNameShownToUser As String
        Public StartTime As DateTime = Now
        Public EndTime As DateTime

        ''' <summary>Tables of the panel by alias (DatabaseTable).</summary>
        Public ReadOnly DBTables As New Hashtable
        ''' <summary>The chosen columns in panel order (AliasColumnDefinition).</summary>
        Public ColumnDefs As New ArrayList
        ''' <summary>Columns the panel needs though the user did not choose them (AliasColumnDefinition).</summary>
        Public ReadOnly RequiredButUnselectedColumns As New ArrayList
        ''' <summary>Virtual primary key columns the user set, as table alias and column name.</summary>
        Public ReadOnly VPKColumns As New ArrayList
        Public ReadOnly SortList As New ArrayList
        Public ReadOnly FilterList As New ArrayList
        Public ReadOnly SearchList As New ArrayList
        Public ReadOnly PageTotalsList As New ArrayList
        Public ReadOnly GrandTotalsList As New ArrayList
        Public ReadOnly ChildTableList As New ArrayList
        Public ReadOnly ButtonList As New ArrayList

        ''' <summary>
        ''' Hosts the wizard (a form, shown here as a child control that fills the dialog) for the given
        ''' panel record; a copy of the record's state is kept for RestoreRecordInfo.
        ''' </summary>
        Public Sub New(ByVal wizard As System.Windows.Forms.Form, ByVal type As WizardType, ByVal record As Object)
            Me.New(type, record)
            HostWizard(wizard)
        End Sub

        ''' <summary>
        ''' The open dialog before its wizard exists: a wizard whose constructor already works on
        ''' Instance (the custom query wizard) is made after this, then given to HostWizard.
        ''' </summary>
        Public Sub New(ByVal type As WizardType, ByVal record As Object)
            MyBase.New()
            _wizardType = type
            _record = record
            _recordSnapshot = CopyOf(record)
            ' The panel's buttons, which the Buttons step shows ticked.
            Dim panel As PageBuilder.RecordInfo = TryCast(record, PageBuilder.RecordInfo)
            Dim button As PageBuilder.ButtonInfo = If(IsNothing(panel), Nothing, panel.GetButton(0L))
            Do While Not IsNothing(button)
                ButtonList.Add(button)
                button = panel.GetButton(CLng(ButtonList.Count))
            Loop
            Me.Text = "Panel Wizard"
            Me.ShowInTaskbar = False
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            SchemaManager = Common.SchemaMgr
            _instance = Me
        End Sub

        ''' <summary>
        ''' The Table Panel Wizard (a multi-record panel) or the Record Panel Wizard (a one-record
        ''' panel) on the record of the panel most recently selected in the page editor; its Finish
        ''' updates the page. True when it finished.
        ''' </summary>
        Public Shared Function ShowPanelWizard(ByVal editor As PageBuilder.HTMLEditor, ByVal owner As IWin32Window) As Boolean
            Dim record As PageBuilder.RecordInfo = editor.MostRecentlySelectedRecord
            If IsNothing(record) Then Return False
            record.PrepareForWizard()
            Using dialog As New PageBuilderWizardDialog(If(record.CanHaveMultipleRecords, WizardType.Table, WizardType.Record), record)
                dialog.HTMLEditor = editor
                dialog.CurrentPanelType = record.PanelType
                dialog.TemplateFilePath = CommonUtils.GetDesignThemesPath(DesignerApplicationSettings.Current.Theme, If(record.CanHaveMultipleRecords, "Table_View.html", "Record.html"))
                ' The panel's table chosen, and its fields in the panel's order, as the steps hold them
                ' (a panel on a custom query opens with none chosen).
                Dim definition As XmlTableDefinition = PageBuilderBaseWizardStep.GetLinkedOrUnlinkedTableDef(record.TableAlias, New DatabaseConnectionManager().GetActiveConnection())
                If Not IsNothing(definition) AndAlso definition.Type <> Designer.Definition.TABLETYPES.VIRTUAL Then
                    dialog.CurrentDBConnection = definition.Connection
                    dialog.IncomingTableName = record.TableAlias
                    dialog.AddTableName(record.TableAlias, New TableInfo(definition.Connection.DatabaseServerDisplayName, definition.Connection.DatabaseName, record.TableAlias, definition.TableName, definition.Type))
                    For i As Integer = 0 To Integer.MaxValue
                        Dim fieldValue As PageBuilder.FieldValueInfo = record.GetFieldValue(i)
                        If IsNothing(fieldValue) Then Exit For
                        dialog.InsertColumnDef(definition.TableName, fieldValue.FieldName, record.TableAlias, -1)
                    Next
                End If
                ' The panel's sort orders, search, filters, sorting column labels and totals, which the
                ' Order By, Search, Filters and Totals steps show and their Finish writes back.
                dialog.DefaultSortOrder = record.DefaultSortOrder
                ' The Query step edits a copy of the panel's WHERE clauses, which its Finish writes back.
                If Not IsNothing(record.QueryDef) Then dialog.QueryDef = Designer.V.QueryDefinitionParser.Parse(Designer.V.QueryDefinitionParser.Serialize(record.QueryDef))
                dialog.SecondarySortOrder = record.SecondarySortOrder
                Dim search As PageBuilder.SearchInfo = record.GetSearch()
                If Not IsNothing(search) Then
                    dialog.SearchTable = search.TableAlias
                    dialog.SearchOperator = search.Operator
                    dialog.SearchIsCaseSensitive = search.IsCaseSensitive
                    For Each field As String In search.Fields
                        dialog.AddSearch(PageBuilderBaseWizardStep.CreateTableIdentifier(search.TableAlias, field))
                    Next
                End If
                For i As Integer = 0 To Integer.MaxValue
                    Dim filter As PageBuilder.FilterInfo = record.GetFilter(i)
                    Dim label As PageBuilder.FieldLabelInfo = record.GetFieldLabel(i)
                    Dim pageTotal As PageBuilder.PageTotalInfo = record.GetPageTotal(i)
                    Dim grandTotal As PageBuilder.GrandTotalInfo = record.GetGrandTotal(i)
                    If IsNothing(filter) AndAlso IsNothing(label) AndAlso IsNothing(pageTotal) AndAlso IsNothing(grandTotal) Then Exit For
                    If Not IsNothing(filter) Then dialog.AddFilter(New FilterObject(filter.TableAlias, filter.FieldName, PageBuilder.FilterInfo.FilterFormatType.AboveTable))
                    If Not IsNothing(label) AndAlso label.Hyperlink Then dialog.AddSort(New SortObject(label.TableAlias, label.FieldName, True))
                    If Not IsNothing(pageTotal) Then dialog.PageTotalsList.Add(New TotalsObject(pageTotal.TableAlias, pageTotal.FieldName))
                    If Not IsNothing(grandTotal) Then dialog.GrandTotalsList.Add(New TotalsObject(grandTotal.TableAlias, grandTotal.FieldName))
                Next
                If record.CanHaveMultipleRecords Then
                    dialog.Text = "Table Panel Wizard"
                    dialog.HostWizard(New TableWizard(True, ""))
                Else
                    dialog.Text = "Record Panel Wizard"
                    dialog.HostWizard(New RecordWizard(True, ""))
                End If
                ' One edit of the page, so that its Finish is undone and saved as one.
                editor.CallBeginEdit()
                Try
                    Return dialog.ShowDialog(owner) = DialogResult.OK
                Finally
                    editor.EndEdit(True)
                End Try
            End Using
        End Function

        Public Sub HostWizard(ByVal wizard As System.Windows.Forms.Form)
            Me.ClientSize = wizard.ClientSize
            WizardHost.Embed(Me, wizard)
            _wizard = wizard
            WatchButtons(wizard)
        End Sub

        ''' <summary>
        ''' The dialog's result. Set by the wizard's own code while it handles a click (None keeps the
        ''' dialog open after a failed finish), it takes the place of the result the wizard ends with.
        ''' </summary>
        Public Shadows Property DialogResult() As DialogResult
            Get
                Return MyBase.DialogResult
            End Get
            Set(ByVal value As DialogResult)
                _resultSetByWizardCode = True
                MyBase.DialogResult = value
            End Set
        End Property

        Private Sub WatchButtons(ByVal parent As Control)
            For Each child As Control In parent.Controls
                If TypeOf child Is Button Then AddHandler child.Click, AddressOf WizardButton_Click
                WatchButtons(child)
            Next
        End Sub

        ''' <summary>
        ''' After the wizard has handled a click of one of its buttons: when the wizard ended (finish
        ''' or cancel set its result), the dialog ends with that result, unless the wizard's code set
        ''' the dialog's result itself meanwhile.
        ''' </summary>
        Private Sub WizardButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim wizardResult As DialogResult = _wizard.DialogResult
            If wizardResult <> DialogResult.None Then
                _wizard.DialogResult = DialogResult.None
                If Not _resultSetByWizardCode Then MyBase.DialogResult = wizardResult
            End If
            _resultSetByWizardCode = False
        End Sub

        ''' <summary>The dialog now open, or Nothing once it is closed.</summary>
        Public Shared ReadOnly Property Instance() As PageBuilderWizardDialog
            Get
                Return _instance
            End Get
        End Property

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            If _instance Is Me Then _instance = Nothing
            MyBase.OnFormClosed(e)
        End Sub

        Public ReadOnly Property CurrentWizardType() As WizardType
            Get
                Return _wizardType
            End Get
        End Property

        ''' <summary>The panel record (PageBuilder.RecordInfo) the wizard fills in.</summary>
        Public ReadOnly Property Record() As Object
            Get
                Return _record
            End Get
        End Property

#Region "Tables"

        Public Sub AddTableName(ByVal tableAlias As String, ByVal table As DatabaseTable)
            DBTables(tableAlias) = table
        End Sub

        Public Sub RemoveTableName(ByVal tableAlias As String)
            DBTables.Remove(tableAlias)
        End Sub

        ''' <summary>Whether a table of this name (not alias) is in the panel, ignoring case.</summary>
        Public Function TableNameExists(ByVal tableName As String) As Boolean
            For Each table As DatabaseTable In DBTables.Values
                If String.Equals(table.TableName, tableName, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Public Function MultipleTablesUsed() As Boolean
            Return DBTables.Count > 1
        End Function

        ''' <summary>
        ''' Links into the application every table of the panel, and the named extra tables (aliases of
        ''' the panel or plain table names, e.g. child tables), that is not linked yet: each is read from
        ''' the current connection, written to its definition file and linked.
        ''' </summary>
        Public Sub EnsureAllTablesAreLinked(ByVal extraTables As ArrayList)
            Dim names As New ArrayList
            For Each table As DatabaseTable In DBTables.Values
                If Not names.Contains(table.TableName) Then names.Add(table.TableName)
            Next
            If Not IsNothing(extraTables) Then
                For Each name As String In extraTables
                    If DBTables.ContainsKey(name) Then name = CType(DBTables(name), DatabaseTable).TableName
                    If Not names.Contains(name) Then names.Add(name)
                Next
            End If
            For Each name As String In names
                If IsNothing(SchemaManager.GetCurrentlyLinkedTableDefinition(name)) Then
                    Dim definition As XmlTableDefinition = SchemaManagement.SchemaManager.GetTableSchema(name, CurrentDBConnection.ConnectionName, CurrentDBConnection)
                    ' Linked into the application: its definition file is written, and read back.
                    If Not IsNothing(definition) AndAlso ApplicationFunctions.SaveSourceXML(definition.Definition) Then
                        definition = ApplicationFunctions.GetTableData(name, False)
                        definition.Connection = CurrentDBConnection
                    End If
                    If Not IsNothing(definition) Then SchemaManager.Link(definition)
                End If
            Next
        End Sub

#End Region

#Region "Columns"

        ''' <summary>
        ''' Puts the column of the table (under its alias) at the given place in the panel's columns;
        ''' a place below 0 or past the end appends it. A column the table does not have is skipped.
        ''' </summary>
        Public Sub InsertColumnDef(ByVal tableName As String, ByVal columnName As String, ByVal tableAlias As String, ByVal orderNumber As Integer)
            Dim definition As XmlTableDefinition = PageBuilderBaseWizardStep.GetLinkedOrUnlinkedTableDef(tableName, CurrentDBConnection)
            If IsNothing(definition) Then Return
            Dim column As ColumnDefinition = definition.GetColumn(columnName, tableAlias)
            If IsNothing(column) Then column = definition.GetColumn(columnName, "")
            If IsNothing(column) Then Return
            Dim columnDef As New AliasColumnDefinition(column)
            columnDef.AliasName = tableAlias
            If orderNumber < 0 OrElse orderNumber > ColumnDefs.Count Then
                ColumnDefs.Add(columnDef)
            Else
                ColumnDefs.Insert(orderNumber, columnDef)
            End If
        End Sub

        ''' <summary>Removes the column a step's field identifier (database, table or alias, field) names.</summary>
        Public Sub RemoveColumnDef(ByVal fieldIdentifier As String)
            Dim parts() As String = Split(fieldIdentifier, FieldIdentifierSeparator)
            Dim columnDef As AliasColumnDefinition = FindColumnDef(parts(1), parts(2), ColumnDefs)
            If Not IsNothing(columnDef) Then ColumnDefs.Remove(columnDef)
        End Sub

        ''' <summary>The column of that table (by name or alias) and display name in the list, or Nothing.</summary>
        Public Function FindColumnDef(ByVal tableNameOrAlias As String, ByVal fieldName As String, ByVal columnDefList As ArrayList) As AliasColumnDefinition
            For Each columnDef As AliasColumnDefinition In columnDefList
                If String.Equals(columnDef.DisplayName, fieldName, StringComparison.OrdinalIgnoreCase) AndAlso _
                   (String.Equals(columnDef.TableAliasName, tableNameOrAlias, StringComparison.OrdinalIgnoreCase) OrElse _
                    String.Equals(columnDef.TableDef.TableName, tableNameOrAlias, StringComparison.OrdinalIgnoreCase)) Then
                    Return columnDef
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>Notes a column the panel needs (a key, or one a filter or search uses) once.</summary>
        Public Sub AddRequiredButUnselectedColumn(ByVal tableName As String, ByVal fieldName As String, ByVal tableAlias As String)
            If RequiredButUnselectedColumnExists(If(tableAlias <> "", tableAlias, tableName), fieldName) Then Return
            Dim definition As XmlTableDefinition = SchemaManager.GetCurrentlyLinkedTableDefinition(tableName)
            If IsNothing(definition) Then Return
            Dim column As ColumnDefinition = definition.GetColumn(fieldName, tableAlias)
            If IsNothing(column) Then column = definition.GetColumn(fieldName, "")
            If IsNothing(column) Then Return
            Dim columnDef As New AliasColumnDefinition(column)
            columnDef.AliasName = tableAlias
            RequiredButUnselectedColumns.Add(columnDef)
        End Sub

        Public Function RequiredButUnselectedColumnExists(ByVal tableNameOrAlias As String, ByVal fieldName As String) As Boolean
            Return Not IsNothing(FindColumnDef(tableNameOrAlias, fieldName, RequiredButUnselectedColumns))
        End Function

        ''' <summary>Whether the user made this column (table alias, display name) a virtual primary key.</summary>
        Public Function VPKColumnExists(ByVal tableAlias As String, ByVal columnName As String) As Boolean
            For Each key As String() In VPKColumns
                If String.Equals(key(0), tableAlias, StringComparison.OrdinalIgnoreCase) AndAlso _
                   String.Equals(key(1), columnName, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

#End Region

#Region "Sorts, filters and searches"

        Public Sub AddSort(ByVal sort As SortObject)
            SortList.Add(sort)
        End Sub

        Public Sub AddFilter(ByVal filter As FilterObject)
            FilterList.Add(filter)
        End Sub

        Public Sub AddSearch(ByVal fieldName As String)
            If Not SearchList.Contains(fieldName) Then SearchList.Add(fieldName)
        End Sub

#End Region

#Region "Panel record and connection"

        ''' <summary>
        ''' Asks once whether the panel may be rebuilt for this change (its hand-made layout changes are
        ''' lost); a Yes holds for the rest of the wizard.
        ''' </summary>
        Public Function OKToRebuildPanel(ByVal changedItem As String) As Boolean
            If Not _rebuildAccepted Then
                _rebuildAccepted = MessageBox.Show(Me, "Changing the " & changedItem & " selection rebuilds the panel, and changes made to its layout by hand are lost." & vbCrLf & "Do you want to continue?", _
                    "Rebuild Panel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
            End If
            Return _rebuildAccepted
        End Function

        ''' <summary>Puts the panel record back as it was when the dialog opened.</summary>
        Public Sub RestoreRecordInfo()
            If IsNothing(_record) Then Return
            CopyFields(_recordSnapshot, _record)
        End Sub

        ''' <summary>Writes the connection's changes into the application's entry of the same name.</summary>
        Public Sub SaveNewDatabaseConnection(ByVal connection As BaseClasses.Configuration.DatabaseConnection)
            If IsNothing(connection) OrElse IsNothing(DBConnectionList) Then Return
            For Each existing As BaseClasses.Configuration.DatabaseConnection In DBConnectionList.GetArrayList()
                If String.Equals(existing.ConnectionName, connection.ConnectionName, StringComparison.OrdinalIgnoreCase) Then
                    DBConnectionList.UpdateConnection(connection)
                    Exit For
                End If
            Next
        End Sub

        Private Shared Function CopyOf(ByVal source As Object) As Object
            If IsNothing(source) Then Return Nothing
            Dim copy As Object = System.Runtime.Serialization.FormatterServices.GetUninitializedObject(source.GetType())
            CopyFields(source, copy)
            Return copy
        End Function

        ''' <summary>Copies every field of the object's class and its bases; lists are copied, other objects shared.</summary>
        Private Shared Sub CopyFields(ByVal source As Object, ByVal target As Object)
            Dim type As System.Type = source.GetType()
            While Not IsNothing(type)
                For Each field As FieldInfo In type.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    Dim value As Object = field.GetValue(source)
                    ' Lists are copied too, so that changes the wizard makes to them do not reach the copy.
                    If TypeOf value Is ArrayList OrElse TypeOf value Is Hashtable Then value = CType(value, ICloneable).Clone()
                    field.SetValue(target, value)
                Next
                type = type.BaseType
            End While
        End Sub

#End Region

    End Class

End Namespace
