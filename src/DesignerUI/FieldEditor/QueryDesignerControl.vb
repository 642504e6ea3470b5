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
			' Child components are disposed only on an explicit Dispose, not from the finalizer.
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

			Dim whereClauseList As SortedList = Me.QueryDefinitionValue.whereClauses
			Dim lastClause As Boolean = False

			Dim index As Integer = 0

			Me.pnlWhere.Focus()
			' An empty clause list leaves the panel with no controls.
			Me.pnlWhere.Controls.Clear()

			Dim whereClauseArrayList As ArrayList = New ArrayList()
			Dim whereClauseControl As System.Windows.Forms.UserControl
			Dim clauseEditor As WhereClauseEditor
			Dim de As DictionaryEntry

			' SortedList enumeration yields the clauses in key order.
			Dim enumer As IDictionaryEnumerator = whereClauseList.GetEnumerator
			While enumer.MoveNext
				de = CType(enumer.Current, DictionaryEntry)

				index = index + 1
				lastClause = (index = whereClauseList.Count)

				' Keys must be strings holding integers, or Integer.Parse throws. Only the final
				' entry gets lastClause True; with three clauses, only the third does.
				whereClauseControl = New WhereClauseEditor(Me, Me.TableSettingsValue, Me.SourceDocumentValue, Me.QueryDefinitionValue, lastClause, Integer.Parse(CType(de.Key, String)))
				whereClauseControl.Visible = False
				whereClauseArrayList.Add(whereClauseControl)
			End While

			Dim ctls() As WhereClauseEditor = CType(whereClauseArrayList.ToArray(GetType(WhereClauseEditor)), WhereClauseEditor())
			' Controls are attached in reverse because with DockStyle.Top the one added last ends
			' up highest, so the first clause appears at the top.
			For i As Int32 = ctls.Length - 1 To 0 Step -1
				clauseEditor = ctls(i)

				clauseEditor.Parent = Me.pnlWhere
				clauseEditor.Dock = System.Windows.Forms.DockStyle.Top
				clauseEditor.Visible = True
			Next

		End Sub

		Friend Sub RefreshAll()

			' The select, from and where sections are rebuilt in that order.
			Me.SetSelectValues()
			Me.SetFromCommand()
			Me.SetWhereCommand()

		End Sub

#End Region

#Region " Data management methods "

		''' <summary>
		''' Always True; the arguments are not examined.
		''' </summary>
		Friend Function CanSaveQuery(ByVal dataCache As ApplicationDataCache, ByVal options As DesignerOptions) As Boolean

			Return True
		End Function

		Friend Function SaveQuery(ByRef dataCache As ApplicationDataCache, ByRef options As DesignerOptions, _
			ByRef needToReturnToNavigation As Boolean) As Boolean
			Dim transaction As BaseClasses.Data.SqlProvider.SqlTransaction = Nothing
			Try
				transaction = BaseClasses.Data.SqlProvider.SqlTransaction.GetOrCreateTransaction("UpdateDatabaseQueryTab")

				Dim prevTableAliasName As DictionaryEntry
				Dim allTables As IDictionary = Me.QueryDefinitionValue.GetAllTableAliases()
				For Each prevTableAliasName In allTables
					' Aliases other than this table's own that are not yet registered get added,
					' and the caller is told to return to navigation.
					If CType(prevTableAliasName.Value, String) <> Me.TableSettingsValue.TableAlias AndAlso Not SchemaHelpers.ValueExists(CType(prevTableAliasName.Value, String), Me.TableSettingsValue.ComponentName) Then
						' The flag is only ever set True here and never cleared, so the caller
						' must reset it before calling.
						needToReturnToNavigation = True
						SchemaHelpers.IncrementCountOfValue(CType(prevTableAliasName.Value, String), Me.TableSettingsValue.ComponentName, True)
					End If
				Next

				' commit dialog related changes in the important buffers so that it is not overwritten by a possible custom method when the final template is generated
				Me.SourceDocumentValue.SetQueryDefinition(GalvaVik.Designer.V.QueryDefinitionParser.Serialize(Me.QueryDefinitionValue))

				' A failed validation returns before Commit is reached, and Finally still releases
				' the transaction.
				If Not DesignerContext.TryRunValidation(Me.SourceDocumentValue) Then
					MessageBox.Show("Unable to save table settings due to problem in SaveSourceXML.")
					Return False
				End If

				' Since everything is fine commit all the changes
				transaction.Commit()

				' change view to use bufferroot node for node instantiation
				Me.TableSettingsValue = Me.QueryStateValue.GetDataSource(Me.TableSettingsValue.TableAlias, Me.TableSettingsValue.ComponentName)
				' After the commit, the settings, source document and parsed query are reloaded
				' from the data cache, so later edits start from the saved state.
				Me.SourceDocumentValue = Me.TableSettingsValue(True)
				Me.QueryDefinitionValue = GalvaVik.Designer.V.QueryDefinitionParser.Parse(Me.SourceDocumentValue.GetQueryDefinition())

				Return True

			Catch ex As Exception

				' Any exception ends in False with no message, and when it occurs before Commit
				' the changes stay uncommitted.
				Return False
			Finally
				' Release runs on every path, including the early False returns.
				transaction.Release()
			End Try
		End Function

#End Region

#Region "Kludge Methods"

		Friend Sub NotifyTableChanged(ByVal selectPropertyPanel As String, ByVal dataCache As ApplicationDataCache, ByVal options As DesignerOptions, ByVal tableName As String)

		End Sub

#End Region

#Region "Support Functions"

		Private Sub ShowWaitCursor()
			Me.Cursor = Cursors.WaitCursor
		End Sub

		Private Sub ResetWaitCursor()
			Me.Cursor = Cursors.Default
		End Sub

#End Region
	End Class

End Namespace
