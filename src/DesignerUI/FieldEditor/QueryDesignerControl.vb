' Hosts the query designer panel, which shows a query's selected columns, its tables with their
' aliases and one editor per where clause, and saves the edited query back to its source document.
' RefreshAll rebuilds the three views from SourceDocumentValue and QueryDefinitionValue, which
' must be set for the lists to fill. SaveQuery registers new table aliases, serializes the query
' into the source document, validates it and commits the transaction. It then reloads the
' settings, source document and parsed query, so after a successful save those three fields hold
' fresh objects.
#Region " Imports "

Imports GalvaVik.Designer
Imports GalvaVik.Designer.Schema

#End Region

Namespace DesignerUI.FieldEditor

	Partial Friend Class QueryDesignerControl
		Inherits System.Windows.Forms.UserControl

#Region " Designer generated code "

		''' <summary> 
		''' Required designer variable.
		''' </summary>
		Friend ComponentContainer As System.ComponentModel.IContainer

		''' <summary> 
		''' Clean up any resources being used.
		''' </summary>
		Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
			' Only a managed dispose releases the component container; the base dispose runs in
			' both cases.
			If disposing Then
				If Not (ComponentContainer Is Nothing) Then
					ComponentContainer.Dispose()
				End If
			End If
			MyBase.Dispose(disposing)
		End Sub
		Friend WithEvents pnlShortcutToWebPage As PageToolbarControl
		Friend WithEvents tbxViewSource As System.Windows.Forms.RichTextBox

#End Region

#Region " Constructors "

		Friend ClauseHost As TypedTreeNode
		Friend SuppressRefresh As Boolean
		Friend PendingTableName As String
		Friend CurrentClauseControl As System.Windows.Forms.UserControl
		Friend TableSettingsValue As DesignerOptions
		Friend TableProperties As TableSettingsPage
		Friend WithEvents ViewPropertiesSourceArea As System.Windows.Forms.Panel
		Friend WithEvents pnlMiddle As System.Windows.Forms.Panel
		Friend WithEvents pnlTop As System.Windows.Forms.Panel
		Friend WithEvents pictTableType As System.Windows.Forms.PictureBox
		Friend WithEvents lblTableName As System.Windows.Forms.Label
		Friend WithEvents pnlSelectRecords As System.Windows.Forms.Panel
		Friend WithEvents Label2 As System.Windows.Forms.Label
		Friend WithEvents pnlSelectTop As System.Windows.Forms.Panel
		Friend WithEvents btnSelectFields As System.Windows.Forms.Button
		Friend WithEvents lbSelect As System.Windows.Forms.ListBox
		Friend WithEvents lblSelectRecordsText1 As System.Windows.Forms.Label
		Friend WithEvents SelectBottomPanel As System.Windows.Forms.Panel
		Friend WithEvents AddClauseButton As System.Windows.Forms.Button
		Friend WithEvents pnlWhere As System.Windows.Forms.Panel
		Friend WithEvents lblWhere As System.Windows.Forms.Label
		Friend WithEvents pnlSelectMiddle As System.Windows.Forms.Panel
		Friend WithEvents btnSelectTables As System.Windows.Forms.Button
		Friend WithEvents lbFrom As System.Windows.Forms.ListBox
		Friend WithEvents lblSelectRecordsFromText As System.Windows.Forms.Label
		Friend WithEvents btnReturnToTree As System.Windows.Forms.Button
		Friend WithEvents btnReturnToTree2 As System.Windows.Forms.Button
		Friend QueryDefinitionValue As ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition
		Friend QueryStateValue As ApplicationDataCache
		Friend SourceDocumentValue As GalvaVik.Designer.Schema.TableDefinition2

		Friend Sub New(ByRef tableProperties As TableSettingsPage)
			MyBase.New()

			' This call is required by the Windows Form Designer.
			Me.InitializeComponent()

			' Add any initialization after the InitializeComponent() call


			Me.TableProperties = tableProperties
		End Sub

#End Region

#Region " Appearance methods "

		Private Sub SetWhereCommand()

			' Clauses come from a SortedList, so the editors are built in key order.
			Dim whereClauseList As SortedList = Me.QueryDefinitionValue.whereClauses
			Dim lastClause As Boolean = False

			Dim index As Integer = 0

			' Focus moves to the panel itself before its child editors are disposed.
			Me.pnlWhere.Focus()
			' Disposing a control removes it from its parent's Controls, so the count drops on
			' each pass and the loop ends with the panel empty.
			While Me.pnlWhere.Controls.Count > 0
				Me.pnlWhere.Controls(0).Dispose()
			End While

			Dim whereClauseArrayList As ArrayList = New ArrayList()
			Dim whereClauseControl As System.Windows.Forms.UserControl
			Dim clauseEditor As WhereClauseEditor
			Dim de As DictionaryEntry

			Dim enumer As IDictionaryEnumerator = whereClauseList.GetEnumerator
			While enumer.MoveNext
				de = CType(enumer.Current, DictionaryEntry)

				index = index + 1
				' Only the final entry gets lastClause True. With three clauses, index runs 1, 2,
				' 3 and the third editor is the last.
				lastClause = (index = whereClauseList.Count)

				' The key must be a string that holds an integer, because Integer.Parse turns it
				' into the clause number; any other key raises an exception.
				whereClauseControl = New WhereClauseEditor(Me, Me.TableSettingsValue, Me.SourceDocumentValue, Me.QueryDefinitionValue, lastClause, Integer.Parse(CType(de.Key, String)))
				' Editors stay hidden until they are docked below.
				whereClauseControl.Visible = False
				whereClauseArrayList.Add(whereClauseControl)
			End While

			Dim ctls() As WhereClauseEditor = CType(whereClauseArrayList.ToArray(GetType(WhereClauseEditor)), WhereClauseEditor())
			' With Dock set to Top, the control added last docks at the very top. Adding the
			' editors from last to first therefore leaves the first clause at the top of the
			' panel, in key order.
			For i As Int32 = ctls.Length - 1 To 0 Step -1
				clauseEditor = ctls(i)

				clauseEditor.Parent = Me.pnlWhere
				clauseEditor.Dock = System.Windows.Forms.DockStyle.Top
				clauseEditor.Visible = True
			Next

		End Sub

		Friend Sub RefreshAll()

			' Rebuilds the select list, then the from list, then the where editors, each from the
			' current query fields.
			Me.SetSelectValues()
			Me.SetFromCommand()
			Me.SetWhereCommand()

		End Sub

#End Region

#Region " Data management methods "

		Friend Function CanSaveQuery(ByVal dataCache As ApplicationDataCache, ByVal options As DesignerOptions) As Boolean

			' Always allows saving, without checking the arguments.
			Return True
		End Function

		Friend Function SaveQuery(ByRef dataCache As ApplicationDataCache, ByRef options As DesignerOptions, _
			ByRef needToReturnToNavigation As Boolean) As Boolean
			Dim transaction As BaseClasses.Data.SqlProvider.SqlTransaction = Nothing
			Try
				' The transaction is committed only after validation passes. Every exit, including
				' the early return and any exception, releases it in Finally.
				transaction = BaseClasses.Data.SqlProvider.SqlTransaction.GetOrCreateTransaction("UpdateDatabaseQueryTab")

				Dim prevTableAliasName As DictionaryEntry
				Dim allTables As IDictionary = Me.QueryDefinitionValue.GetAllTableAliases()
				For Each prevTableAliasName In allTables
					' An alias value other than the current table alias, and not yet present for
					' the component, is counted and forces a return to navigation.
					' needToReturnToNavigation is only ever set True here, so the caller's
					' starting value stands when no alias is new.
					If CType(prevTableAliasName.Value, String) <> Me.TableSettingsValue.TableAlias AndAlso Not SchemaHelpers.ValueExists(CType(prevTableAliasName.Value, String), Me.TableSettingsValue.ComponentName) Then
						needToReturnToNavigation = True
						SchemaHelpers.IncrementCountOfValue(CType(prevTableAliasName.Value, String), Me.TableSettingsValue.ComponentName, True)
					End If
				Next

				' commit dialog related changes in the important buffers so that it is not overwritten by a possible custom method when the final template is generated
				Me.SourceDocumentValue.SetQueryDefinition(GalvaVik.Designer.V.QueryDefinitionParser.Serialize(Me.QueryDefinitionValue))

				' A failed validation shows a message and returns False before Commit, so the
				' transaction is released uncommitted.
				If Not DesignerContext.TryRunValidation(Me.SourceDocumentValue) Then
					MessageBox.Show("Unable to save table settings due to problem in SaveSourceXML.")
					Return False
				End If

				' Since everything is fine commit all the changes
				transaction.Commit()

				' change view to use bufferroot node for node instantiation
				Me.TableSettingsValue = Me.QueryStateValue.GetDataSource(Me.TableSettingsValue.TableAlias, Me.TableSettingsValue.ComponentName)
				' After the commit, the settings are fetched again by alias and component name,
				' and the source document is taken from them. The query is then re-parsed from
				' that document, so later edits work on the saved state.
				Me.SourceDocumentValue = Me.TableSettingsValue(True)
				Me.QueryDefinitionValue = GalvaVik.Designer.V.QueryDefinitionParser.Parse(Me.SourceDocumentValue.GetQueryDefinition())

				Return True

			Catch ex As Exception

				' Any exception makes the save return False without a message.
				Return False
			Finally
				If transaction IsNot Nothing Then
					transaction.Release()
				End If
			End Try
		End Function

#End Region

#Region "Kludge Methods"

		Friend Sub NotifyTableChanged(ByVal selectPropertyPanel As String, ByVal dataCache As ApplicationDataCache, ByVal options As DesignerOptions, ByVal tableName As String)

		End Sub

#End Region

#Region "Support Functions"

		Private Sub ShowWaitCursor()
			' ShowWaitCursor and ResetWaitCursor change the cursor of this control only.
			Me.Cursor = Cursors.WaitCursor
		End Sub

		Private Sub ResetWaitCursor()
			Me.Cursor = Cursors.Default
		End Sub

#End Region

	    'Required by the Windows Form Designer: creates the controls the class uses.
	    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
	        Me.ComponentContainer = New System.ComponentModel.Container()
	        Me.tbxViewSource = New System.Windows.Forms.RichTextBox()
	        Me.CurrentClauseControl = New System.Windows.Forms.UserControl()
	        Me.ViewPropertiesSourceArea = New System.Windows.Forms.Panel()
	        Me.pnlMiddle = New System.Windows.Forms.Panel()
	        Me.pnlTop = New System.Windows.Forms.Panel()
	        Me.pictTableType = New System.Windows.Forms.PictureBox()
	        Me.lblTableName = New System.Windows.Forms.Label()
	        Me.pnlSelectRecords = New System.Windows.Forms.Panel()
	        Me.Label2 = New System.Windows.Forms.Label()
	        Me.pnlSelectTop = New System.Windows.Forms.Panel()
	        Me.btnSelectFields = New System.Windows.Forms.Button()
	        Me.lbSelect = New System.Windows.Forms.ListBox()
	        Me.lblSelectRecordsText1 = New System.Windows.Forms.Label()
	        Me.SelectBottomPanel = New System.Windows.Forms.Panel()
	        Me.AddClauseButton = New System.Windows.Forms.Button()
	        Me.pnlWhere = New System.Windows.Forms.Panel()
	        Me.lblWhere = New System.Windows.Forms.Label()
	        Me.pnlSelectMiddle = New System.Windows.Forms.Panel()
	        Me.btnSelectTables = New System.Windows.Forms.Button()
	        Me.lbFrom = New System.Windows.Forms.ListBox()
	        Me.lblSelectRecordsFromText = New System.Windows.Forms.Label()
	        Me.btnReturnToTree = New System.Windows.Forms.Button()
	        Me.btnReturnToTree2 = New System.Windows.Forms.Button()
	        Me.SuspendLayout()
	        '
	        'tbxViewSource
	        '
	        Me.tbxViewSource.Name = "tbxViewSource"
	        Me.tbxViewSource.Location = New System.Drawing.Point(8, 8)
	        Me.tbxViewSource.Size = New System.Drawing.Size(320, 96)
	        Me.tbxViewSource.TabIndex = 0
	        Me.Controls.Add(Me.tbxViewSource)
	        '
	        'CurrentClauseControl
	        '
	        Me.CurrentClauseControl.Name = "CurrentClauseControl"
	        Me.CurrentClauseControl.Location = New System.Drawing.Point(8, 110)
	        Me.CurrentClauseControl.Size = New System.Drawing.Size(320, 96)
	        Me.CurrentClauseControl.TabIndex = 1
	        Me.Controls.Add(Me.CurrentClauseControl)
	        '
	        'ViewPropertiesSourceArea
	        '
	        Me.ViewPropertiesSourceArea.Name = "ViewPropertiesSourceArea"
	        Me.ViewPropertiesSourceArea.Location = New System.Drawing.Point(8, 212)
	        Me.ViewPropertiesSourceArea.Size = New System.Drawing.Size(320, 96)
	        Me.ViewPropertiesSourceArea.TabIndex = 2
	        Me.Controls.Add(Me.ViewPropertiesSourceArea)
	        '
	        'pnlMiddle
	        '
	        Me.pnlMiddle.Name = "pnlMiddle"
	        Me.pnlMiddle.Location = New System.Drawing.Point(8, 314)
	        Me.pnlMiddle.Size = New System.Drawing.Size(320, 96)
	        Me.pnlMiddle.TabIndex = 3
	        Me.Controls.Add(Me.pnlMiddle)
	        '
	        'pnlTop
	        '
	        Me.pnlTop.Name = "pnlTop"
	        Me.pnlTop.Location = New System.Drawing.Point(8, 416)
	        Me.pnlTop.Size = New System.Drawing.Size(320, 96)
	        Me.pnlTop.TabIndex = 4
	        Me.Controls.Add(Me.pnlTop)
	        '
	        'pictTableType
	        '
	        Me.pictTableType.Name = "pictTableType"
	        Me.pictTableType.Location = New System.Drawing.Point(8, 518)
	        Me.pictTableType.Size = New System.Drawing.Size(16, 16)
	        Me.pictTableType.TabIndex = 5
	        Me.Controls.Add(Me.pictTableType)
	        '
	        'lblTableName
	        '
	        Me.lblTableName.Name = "lblTableName"
	        Me.lblTableName.Location = New System.Drawing.Point(8, 540)
	        Me.lblTableName.Size = New System.Drawing.Size(320, 20)
	        Me.lblTableName.TabIndex = 6
	        Me.lblTableName.Text = "Table Name"
	        Me.Controls.Add(Me.lblTableName)
	        '
	        'pnlSelectRecords
	        '
	        Me.pnlSelectRecords.Name = "pnlSelectRecords"
	        Me.pnlSelectRecords.Location = New System.Drawing.Point(8, 566)
	        Me.pnlSelectRecords.Size = New System.Drawing.Size(320, 96)
	        Me.pnlSelectRecords.TabIndex = 7
	        Me.Controls.Add(Me.pnlSelectRecords)
	        '
	        'Label2
	        '
	        Me.Label2.Name = "Label2"
	        Me.Label2.Location = New System.Drawing.Point(8, 668)
	        Me.Label2.Size = New System.Drawing.Size(320, 20)
	        Me.Label2.TabIndex = 8
	        Me.Label2.Text = "Label2"
	        Me.Controls.Add(Me.Label2)
	        '
	        'pnlSelectTop
	        '
	        Me.pnlSelectTop.Name = "pnlSelectTop"
	        Me.pnlSelectTop.Location = New System.Drawing.Point(8, 694)
	        Me.pnlSelectTop.Size = New System.Drawing.Size(320, 96)
	        Me.pnlSelectTop.TabIndex = 9
	        Me.Controls.Add(Me.pnlSelectTop)
	        '
	        'btnSelectFields
	        '
	        Me.btnSelectFields.Name = "btnSelectFields"
	        Me.btnSelectFields.Location = New System.Drawing.Point(8, 796)
	        Me.btnSelectFields.Size = New System.Drawing.Size(90, 24)
	        Me.btnSelectFields.TabIndex = 10
	        Me.btnSelectFields.Text = "Select Fields"
	        Me.Controls.Add(Me.btnSelectFields)
	        '
	        'lbSelect
	        '
	        Me.lbSelect.Name = "lbSelect"
	        Me.lbSelect.Location = New System.Drawing.Point(8, 826)
	        Me.lbSelect.Size = New System.Drawing.Size(320, 96)
	        Me.lbSelect.TabIndex = 11
	        Me.Controls.Add(Me.lbSelect)
	        '
	        'lblSelectRecordsText1
	        '
	        Me.lblSelectRecordsText1.Name = "lblSelectRecordsText1"
	        Me.lblSelectRecordsText1.Location = New System.Drawing.Point(8, 928)
	        Me.lblSelectRecordsText1.Size = New System.Drawing.Size(320, 20)
	        Me.lblSelectRecordsText1.TabIndex = 12
	        Me.lblSelectRecordsText1.Text = "Select Records Text1"
	        Me.Controls.Add(Me.lblSelectRecordsText1)
	        '
	        'SelectBottomPanel
	        '
	        Me.SelectBottomPanel.Name = "SelectBottomPanel"
	        Me.SelectBottomPanel.Location = New System.Drawing.Point(8, 954)
	        Me.SelectBottomPanel.Size = New System.Drawing.Size(320, 96)
	        Me.SelectBottomPanel.TabIndex = 13
	        Me.Controls.Add(Me.SelectBottomPanel)
	        '
	        'AddClauseButton
	        '
	        Me.AddClauseButton.Name = "AddClauseButton"
	        Me.AddClauseButton.Location = New System.Drawing.Point(8, 1056)
	        Me.AddClauseButton.Size = New System.Drawing.Size(90, 24)
	        Me.AddClauseButton.TabIndex = 14
	        Me.AddClauseButton.Text = "Add Clause"
	        Me.Controls.Add(Me.AddClauseButton)
	        '
	        'pnlWhere
	        '
	        Me.pnlWhere.Name = "pnlWhere"
	        Me.pnlWhere.Location = New System.Drawing.Point(8, 1086)
	        Me.pnlWhere.Size = New System.Drawing.Size(320, 96)
	        Me.pnlWhere.TabIndex = 15
	        Me.Controls.Add(Me.pnlWhere)
	        '
	        'lblWhere
	        '
	        Me.lblWhere.Name = "lblWhere"
	        Me.lblWhere.Location = New System.Drawing.Point(8, 1188)
	        Me.lblWhere.Size = New System.Drawing.Size(320, 20)
	        Me.lblWhere.TabIndex = 16
	        Me.lblWhere.Text = "Where"
	        Me.Controls.Add(Me.lblWhere)
	        '
	        'pnlSelectMiddle
	        '
	        Me.pnlSelectMiddle.Name = "pnlSelectMiddle"
	        Me.pnlSelectMiddle.Location = New System.Drawing.Point(8, 1214)
	        Me.pnlSelectMiddle.Size = New System.Drawing.Size(320, 96)
	        Me.pnlSelectMiddle.TabIndex = 17
	        Me.Controls.Add(Me.pnlSelectMiddle)
	        '
	        'btnSelectTables
	        '
	        Me.btnSelectTables.Name = "btnSelectTables"
	        Me.btnSelectTables.Location = New System.Drawing.Point(8, 1316)
	        Me.btnSelectTables.Size = New System.Drawing.Size(90, 24)
	        Me.btnSelectTables.TabIndex = 18
	        Me.btnSelectTables.Text = "Select Tables"
	        Me.Controls.Add(Me.btnSelectTables)
	        '
	        'lbFrom
	        '
	        Me.lbFrom.Name = "lbFrom"
	        Me.lbFrom.Location = New System.Drawing.Point(8, 1346)
	        Me.lbFrom.Size = New System.Drawing.Size(320, 96)
	        Me.lbFrom.TabIndex = 19
	        Me.Controls.Add(Me.lbFrom)
	        '
	        'lblSelectRecordsFromText
	        '
	        Me.lblSelectRecordsFromText.Name = "lblSelectRecordsFromText"
	        Me.lblSelectRecordsFromText.Location = New System.Drawing.Point(8, 1448)
	        Me.lblSelectRecordsFromText.Size = New System.Drawing.Size(320, 20)
	        Me.lblSelectRecordsFromText.TabIndex = 20
	        Me.lblSelectRecordsFromText.Text = "Select Records From Text"
	        Me.Controls.Add(Me.lblSelectRecordsFromText)
	        '
	        'btnReturnToTree
	        '
	        Me.btnReturnToTree.Name = "btnReturnToTree"
	        Me.btnReturnToTree.Location = New System.Drawing.Point(8, 1474)
	        Me.btnReturnToTree.Size = New System.Drawing.Size(90, 24)
	        Me.btnReturnToTree.TabIndex = 21
	        Me.btnReturnToTree.Text = "Return To Tree"
	        Me.Controls.Add(Me.btnReturnToTree)
	        '
	        'btnReturnToTree2
	        '
	        Me.btnReturnToTree2.Name = "btnReturnToTree2"
	        Me.btnReturnToTree2.Location = New System.Drawing.Point(8, 1504)
	        Me.btnReturnToTree2.Size = New System.Drawing.Size(90, 24)
	        Me.btnReturnToTree2.TabIndex = 22
	        Me.btnReturnToTree2.Text = "Return To Tree2"
	        Me.Controls.Add(Me.btnReturnToTree2)
	        '
	        'QueryDesignerControl
	        '
	        Me.pnlShortcutToWebPage = New PageToolbarControl()
	        Me.pnlShortcutToWebPage.Name = "pnlShortcutToWebPage"
	        Me.pnlShortcutToWebPage.Location = New System.Drawing.Point(8, 1636)
	        Me.pnlShortcutToWebPage.Size = New System.Drawing.Size(320, 96)
	        Me.Controls.Add(Me.pnlShortcutToWebPage)
	        Me.AutoScroll = True
	        Me.Size = New System.Drawing.Size(480, 640)
	        Me.Name = "QueryDesignerControl"
	        Me.ResumeLayout(False)
	    End Sub

		''' <summary>
		''' Lists the query's columns as "alias.column" (a column of no alias shows its name alone) and
		''' puts the query's name and table type at the top.
		''' </summary>
		Private Sub SetSelectValues()
			' The list is cleared first, so stale entries go even when there is no source document
			' to read.
			Me.lbSelect.Items.Clear()
			If IsNothing(Me.SourceDocumentValue) Then
				Return
			End If
			Me.lblTableName.Text = Me.SourceDocumentValue.Name
			' The icon is always set for the virtual table type, whatever the document holds.
			SchemaHelpers.SetTableTypeIcon(GalvaVik.Designer.TableDefinition2.TABLETYPES.VIRTUAL, Me.pictTableType)
			Dim columns() As GalvaVik.Designer.Schema.ColumnDefinition = Me.SourceDocumentValue.ColumnDefinitions
			If IsNothing(columns) Then
				Return
			End If
			For Each column As GalvaVik.Designer.Schema.ColumnDefinition In columns
				' A Nothing alias compares equal to an empty string in VB, so it is treated as no
				' alias. An alias "o" with column "Id" shows as "o.Id".
				If column.TableAliasName <> "" Then
					Me.lbSelect.Items.Add(column.TableAliasName & "." & column.DisplayName)
				Else
					Me.lbSelect.Items.Add(column.DisplayName)
				End If
			Next
		End Sub

		''' <summary>
		''' Lists the query's tables as "table alias", or the table alone where alias and table are
		''' one name. The query's own entry (its name under its name) is left out.
		''' </summary>
		Private Sub SetFromCommand()
			Me.lbFrom.Items.Clear()
			If IsNothing(Me.QueryDefinitionValue) Then
				Return
			End If
			' With no source document the name stays empty, so only an empty alias is skipped.
			Dim queryName As String = ""
			If Not IsNothing(Me.SourceDocumentValue) Then
				queryName = Me.SourceDocumentValue.Name
			End If
			For Each entry As DictionaryEntry In Me.QueryDefinitionValue.GetAllTableAliases()
				Dim aliasName As String = CStr(entry.Key)
				Dim tableName As String = CStr(entry.Value)
				' Comparisons ignore case. Alias "c" on table "Customers" shows "Customers c",
				' while alias "ORDERS" on table "Orders" shows just "Orders".
				If String.Equals(aliasName, queryName, StringComparison.OrdinalIgnoreCase) Then
					Continue For
				End If
				If String.Equals(aliasName, tableName, StringComparison.OrdinalIgnoreCase) Then
					Me.lbFrom.Items.Add(tableName)
				Else
					Me.lbFrom.Items.Add(tableName & " " & aliasName)
				End If
			Next
		End Sub

	End Class

End Namespace
