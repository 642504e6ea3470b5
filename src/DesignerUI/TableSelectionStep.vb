' Implements the wizard step where the user chooses database tables to generate pages for. Showing
' the step loads a table-selection control. Validating the step hands newly chosen tables to a
' TableSelectionThread. Deselecting tables starts a removal path: it decides which linked table
' definitions can be unlinked without stranding foreign-key children that still have pages,
' collects the matching files on disk, asks for confirmation, and runs an UnlinkTablesThread. The
' IsVisibleOnce, ForceInitialize and ShouldValidate flags, which this step shares with its base
' class, control when the selection control is reloaded and when validation actually does work.
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Definition
Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.DesignerUI.Main
Imports GalvaVik.DesignerUI
Imports GalvaVik.Designer.Licensing
Imports BaseClasses.Utils

Namespace DesignerUI
Partial Public Class TableSelectionStep
  Inherits BaseAppWizardStep

  Private errors As ArrayList

#Region " Constructors "

  ''' <summary>
  ''' In edit mode, each show of the step focuses the available-tables tree; otherwise it focuses
  ''' the servers tree. NextStep and PreviousStep name the neighbouring steps by their string keys.
  ''' </summary>
  Public Sub New(ByVal isEditMode As Boolean)
    MyBase.New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    Me.IsEditMode = isEditMode
    NextStep = "Step5"
    PreviousStep = "Step3"

    Call InitializeUI()
  End Sub

  Private Sub InitializeUI()
    Me.tableStepInfo.InfoText = "GalvaVik Designer accelerates your application development by giving you standard" & _
      " Show Table, <br>" & _
      "Add Record, Edit Record, and Show Record pages for any database table, database view, or named <br>" & _
      "query in your application.  After creating an initial set of web pages, you can further customize <br>" & _
      "them with GalvaVik Designer."
  End Sub

#End Region


#Region " Step Overridden Methods "

  ''' <summary>
  ''' Layout is suspended while the selection control loads. The cursor is reset in Finally, so it
  ''' returns to default even if loading throws. Any exception is shown as a message instead of
  ''' being propagated, so the step still appears.
  ''' </summary>
  Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
    Try
      MyBase.OnShowStep(e)
      Me.Wizard.Cursor = Cursors.WaitCursor
      Me.SuspendLayout()

      Call Initialize()

      ' Finish is enabled whenever this step is shown, whether or not any table is selected yet.
      Me.Wizard.FinishEnabled = True
      If (Me.IsEditMode) Then
        userDatabaseTableSelection.SelectAvailableTablesTree()
      Else
        userDatabaseTableSelection.SelectServersTree()
      End If

      CType(Me.Wizard, AppWizard).lblNextDescription.Text = "Click Next to create web pages for each selected database table."

      Me.ResumeLayout(True)
    Catch ex As Exception
      Call DesignerUtilities2.ShowMessage(Me.Wizard.Parent, "Application Wizard", ex.Message)
    Finally
      Me.Wizard.Cursor = Cursors.Default
    End Try
  End Sub

  ''' <summary>
  ''' Reloads the selection control only on first display or when ForceInitialize is set, so the
  ''' repeated calls from OnShowStep, OnValidateStep and GetSelectedTables(True) keep the user's
  ''' current choices. Tables that already have predefined pages are passed in as the initial
  ''' selection.
  ''' </summary>
  Private Sub Initialize()
    ' This function is supposed to be called every time the previous or next
    ' step is called, and is called in edit mode when FinishNext is pressed

    Dim appWizardForm As AppWizard = CType(Wizard, AppWizard)

    Dim defaultConnections() As BaseClasses.Configuration.DatabaseConnection = appWizardForm.DefaultConnections

    If ((Not IsVisibleOnce) Or ForceInitialize) Then

      userDatabaseTableSelection.Initialize(defaultConnections, appWizardForm.SchemaMgr, appWizardForm.PredefinedMgr.GetSelectedDatabaseTables(appWizardForm.SchemaMgr), _
                                            False, False)
      IsVisibleOnce = True
      ForceInitialize = False

      ' After a reload the selection may differ from what was last processed, so the next
      ' OnValidateStep must do its work again.
      ShouldValidate = True
    End If
  End Sub

#End Region


#Region " Selected Tables Add/Remove Processing "
  ''' <summary>
  ''' Pressing Enter on the step or its info panel acts like Next. Marking the key handled stops it
  ''' from reaching further handlers.
  ''' </summary>
  Public Sub GenericEnterHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
  Handles MyBase.KeyDown, tableStepInfo.KeyDown
    If e.KeyCode = Keys.Enter Then
      MyBase.OnNext()
      e.Handled = True
    End If
  End Sub

#End Region

#Region " Selected Tables Add/Remove Processing "

  ''' <summary>
  ''' Works out what removing the given deselected tables means on disk. Tables with no linked
  ''' definition are not deleted. For linked tables, only non-virtual definitions that pass
  ''' CheckCanUnlinkTables are queued for deletion, but pages are queued for every linked
  ''' definition. If anything is queued, the user confirms in a dialog and a background unlink
  ''' thread does the work; if nothing is queued, the done handler runs at once. Returns False when
  ''' the user declines or an error occurs. True means removal was started or finished, not that it
  ''' succeeded.
  ''' </summary>
  Private Function ProcessSelectedTablesRemove(ByVal tablesToRemoveList As ArrayList) As Boolean
    Dim logDetails As Boolean
    Dim success As Boolean = True

    Dim tableDef As XmlTableDefinition
    Dim tableDefsToDeleteList As New ArrayList(50)
    Dim pagesToDeleteList As New ArrayList(50)
    Dim tableDefsToDeleteMap As New Hashtable(50)

    Dim appWizardForm As AppWizard = CType(Wizard, AppWizard)

    Dim linkedTableDefsList As ArrayList

    Try
      Me.Wizard.Cursor = Cursors.WaitCursor

      linkedTableDefsList = New ArrayList(25)

      ' tableDefsToDeleteMap is keyed by definition hash code. It is the set of tables being
      ' removed, which CheckCanUnlinkTables checks child tables against.
      For Each table As DatabaseTable In tablesToRemoveList
        tableDef = Nothing
        tableDef = appWizardForm.SchemaMgr.GetCurrentlyLinkedTableDefinition(table.DatabaseServer, table.DatabaseName, table.TableName)
        If (tableDef IsNot Nothing) Then
          linkedTableDefsList.Add(tableDef)
          ' Hashtable.Add throws on a repeated key. If two deselected entries resolve to the same
          ' definition object, execution ends in the Catch below.
          tableDefsToDeleteMap.Add(tableDef.GetHashCode(), "")
        End If
      Next

      If (linkedTableDefsList.Count > 0) Then
        ' Check which tables can be unlinked (if there are selected tables which
        ' have foreignkey references to an unselected table)

        Dim canUnlinkTableDefsMap As Hashtable = CheckCanUnlinkTables(CType(linkedTableDefsList.ToArray(GetType(XmlTableDefinition)), XmlTableDefinition()), _
                                                                      tableDefsToDeleteMap)

        Dim processedTableMap As New Hashtable(100)
        For Each tableDef In linkedTableDefsList
          ' A virtual definition is never queued for deletion, but its pages still are.
          If (tableDef.Type <> TABLETYPES.VIRTUAL) AndAlso _
             canUnlinkTableDefsMap.ContainsKey(tableDef.GetHashCode()) Then
            tableDefsToDeleteList.Add(tableDef)
          End If

          ' The table is removed, so its pages are deleted as well
          Dim pagesList As PreDefinedPageProperties() = appWizardForm.PredefinedMgr.GetTablePages(tableDef, appWizardForm.SchemaMgr)
          Dim pageProps As PreDefinedPageProperties
          For Each pageProps In pagesList
            pagesToDeleteList.Add(pageProps)
          Next
        Next

        ' Both lists are sorted so the dialog shows them in order. Page paths include only files
        ' that exist now. Table paths hold one FilePath per queued definition, with no check that
        ' the file exists.
        Dim allPagesFullPathToDelete() As String = GetAllPagesFullPathToDelete(pagesToDeleteList)
        Array.Sort(allPagesFullPathToDelete)
        Dim allTablesFullPathToDelete() As String = GetAllTablesFullPathToDelete(tableDefsToDeleteList)
        Array.Sort(allTablesFullPathToDelete)

        ' Because there is one table path per queued definition, this branch is taken whenever any
        ' definition is queued or any page file exists.
        If (allPagesFullPathToDelete.Length > 0) OrElse _
           (allTablesFullPathToDelete.Length > 0) Then

          Dim distinctTableList As String = ""

          ' Display the warning message and pages/tables to be deleted
          Dim unlinkTableDlg As New UnlinkTablesDlg("Delete Pages", allPagesFullPathToDelete, allTablesFullPathToDelete)
          ' The dialog is modal, and only a Yes result goes ahead with the removal.
          Dim dialogStatus As System.Windows.Forms.DialogResult = unlinkTableDlg.ShowDialog(Me)
          If (dialogStatus = DialogResult.Yes) Then
            Me.Wizard.Cursor = Cursors.WaitCursor

            ' First of all, disable wizard finish or next button
            appWizardForm.EnableWizardFinish(False)

            ' Display progress
            Dim unlinkTableThread As New UnlinkTablesThread(appWizardForm, Me, tableDefsToDeleteList, allPagesFullPathToDelete, _
                                   CType(pagesToDeleteList.ToArray(GetType(PreDefinedPageProperties)), PreDefinedPageProperties()), _
                                   tablesToRemoveList)
            ' The thread runs asynchronously, so this method returns True before the deletion is
            ' done. The Finish button stays disabled until the done handler's Finally turns it
            ' back on.
            unlinkTableThread.Start()
          Else
            Me.Wizard.Cursor = Cursors.Default
            ' When the user declines, the done handler is skipped, so this code does not update
            ' the selected-tables list.
            success = False
          End If
        Else
          If (tableDefsToDeleteList.Count > 0) Then
            Dim unlinkTableThread As New UnlinkTablesThread(appWizardForm, Me, tableDefsToDeleteList, allPagesFullPathToDelete, _
                                   CType(pagesToDeleteList.ToArray(GetType(PreDefinedPageProperties)), PreDefinedPageProperties()), _
                                   tablesToRemoveList)
            unlinkTableThread.Start()
          Else
            ' Nothing exists on disk to delete, so the selection and page records are updated
            ' directly without a thread.
            Me.HandleUnlinkTablesProcessingDoneDelegate(True, New ArrayList(), tablesToRemoveList)
          End If
        End If
      Else
        ' None of the deselected tables has a linked definition, so there are no files to
        ' consider.
        Me.HandleUnlinkTablesProcessingDoneDelegate(True, New ArrayList(), tablesToRemoveList)
      End If
    Catch ex As Exception
      ' Restores the cursor and the Finish button here, because the done handler that would
      ' normally restore them is never reached.
      Call DesignerUtilities2.ShowMessage(Me.Wizard.Parent, "Application Wizard", "Failed to remove selected tables.")
      DesignerUtilities.WriteEventLog("Failed to remove selected tables.", ex.Message, CStr(logDetails), ex, EventLogEntryType.Error)

      Me.Wizard.Cursor = Cursors.Default
      appWizardForm.EnableWizardFinish(True)
      success = False
    End Try

    Return success
  End Function

  ''' <summary>
  ''' A single delegate instance is bound to the completion handler. The public property exposes it
  ''' so code outside this class can signal the end of an unlink run.
  ''' </summary>
  Private m_UnlinkTablesProcessingDone As New UnlinkTablesProcessingDoneDelegate(AddressOf Me.HandleUnlinkTablesProcessingDoneDelegate)
  Public Delegate Sub UnlinkTablesProcessingDoneDelegate(ByVal success As Boolean, ByVal errors As ArrayList, ByVal tablesList As ArrayList)
  Public ReadOnly Property UnlinkTablesProcessingDone() As UnlinkTablesProcessingDoneDelegate
    Get
      Return m_UnlinkTablesProcessingDone
    End Get
  End Property

  ''' <summary>
  ''' On failure, shows the error list and stops. On success, removes the deselected tables from the
  ''' control, deletes each table's page records and sets ShouldValidate. It then raises Deleted
  ''' events for bindings, layouts and tables, followed by Changed events for tables, menu and start
  ''' page, so other views refresh. The Finally always re-enables Finish, resets the cursor and
  ''' focuses a tree.
  ''' </summary>
  Private Sub HandleUnlinkTablesProcessingDoneDelegate(ByVal success As Boolean, ByVal errors As ArrayList, ByVal tablesList As ArrayList)
    Dim appWizardForm As AppWizard = CType(Wizard, AppWizard)

    Try
      If (Not success) Then
        ' Display the errors
        DesignerUtilities2.ShowErrorList(Wizard.Parent, "Application Wizard", errors)
        ' Exit Sub inside the Try still runs the Finally block below.
        Exit Sub
      End If

      ' Remove the deleted tables from the selected tables list and display
      ' the available tables list
      userDatabaseTableSelection.RemoveSelectedTablesFromSelectedTablesList()

      ' Remove the pages of the removed tables
      For Each table As DatabaseTable In tablesList
        Me.RemoveSelectedNodePage(table)
      Next

      ShouldValidate = True

      ' Raise entity change events for the rebuilt pages and tables so that the
      ' tree can get refreshed
      RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.PageBindings, EntityChangeEventArgs.EntityAction.Deleted, "", False)
      RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.PageLayout, EntityChangeEventArgs.EntityAction.Deleted, "", False)
      RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.Table, EntityChangeEventArgs.EntityAction.Deleted, "", False)

      RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.Table, EntityChangeEventArgs.EntityAction.Changed, "", False)
      RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.Menu, EntityChangeEventArgs.EntityAction.Changed, "", False)
      RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.StartPage, EntityChangeEventArgs.EntityAction.Changed, "", False)
    Catch ex As Exception
      DesignerUtilities2.ShowMessage(Wizard.Parent, "Application Wizard", "Failed to remove tables " & _
                            "Error: " & ex.Message)
    Finally
      ' Focuses the selected-tables tree if any tables remain selected, and the available-tables
      ' tree otherwise.
      Dim selectTables() As DatabaseTable = userDatabaseTableSelection.GetSelectedTables()
      If (selectTables.Length > 0) Then
        userDatabaseTableSelection.SelectSelectedTablesTree()
      Else
        userDatabaseTableSelection.SelectAvailableTablesTree()
      End If
      appWizardForm.EnableWizardFinish(True)
      Me.Wizard.Cursor = Cursors.Default
    End Try
  End Sub

  ''' <summary>
  ''' Collects the files on disk that belong to the given pages. These are the layout and CDF
  ''' destinations and, when FileManager maps the layout path to a generated-file path, that file
  ''' plus the generated class file, the page code-behind and the controls file. A candidate is
  ''' added only if it exists, so the result can be empty. Duplicates are not removed, so pages that
  ''' share files can list a path twice.
  ''' </summary>
  Private Function GetAllPagesFullPathToDelete(ByVal pagesToDeleteList As ArrayList) As String()
    Dim allPagesFullPathToDeleteList As New ArrayList(50)

    Dim pageProps As PreDefinedPageProperties
    For Each pageProps In pagesToDeleteList
      Dim destLayoutFullPath As String = pageProps.DestinationLaoutPageFullPath
      Dim destCdfFullPath As String = pageProps.DestinationCDFFullPath
      If (System.IO.File.Exists(destLayoutFullPath)) Then
        allPagesFullPathToDeleteList.Add(destLayoutFullPath)
      End If
      If (System.IO.File.Exists(destCdfFullPath)) Then
        allPagesFullPathToDeleteList.Add(destCdfFullPath)
      End If

      Dim genFilePathAcrossFS As String = FileManager.GetGenFilePath(destLayoutFullPath)

      ' When no generated path is returned, only the two destination files are considered for this
      ' page.
      If Not IsNothing(genFilePathAcrossFS) Then

        If (System.IO.File.Exists(genFilePathAcrossFS)) Then
          allPagesFullPathToDeleteList.Add(genFilePathAcrossFS)
        End If

        ' All later file names come from the generated file's base name. For example, a generated
        ' path of Gen\Orders.vb gives table Orders and directory Gen.
        Dim table As String = System.IO.Path.GetFileNameWithoutExtension(genFilePathAcrossFS)
        Dim tableLayoutFileName As String = NamingPolicy.GetGenCodeBehindClassName(table)

        ' Use the directory across the file system to find pages, and the application
        ' directory for the controls file
        Dim genFileDirAcrossFS As String = System.IO.Path.GetDirectoryName(genFilePathAcrossFS)
        Dim extension As String = DesignerUtilities.GetCodeLanguageExtension(ApplicationFunctions.GetApplicationCodeLanguage())

        Dim genFileDirForApp As String = genFileDirAcrossFS
        ' For any framework setting other than v1_1, the controls file is looked for in the
        ' location CommonUtils.GetApplicationPath returns for App_Code and the generated
        ' directory's last segment. For v1_1 it is looked for beside the generated file.
        If CType(DesignerApplicationSettings.Current, DesignerApplicationSettings).FrameworkVersion <> DesignerSettings.WhichFrameworkVersion.v1_1 Then
          genFileDirForApp = CommonUtils.GetApplicationPath("App_Code", System.IO.Path.GetFileName(genFileDirAcrossFS))
        End If

        ' Delete gen file
        Dim tableFullPath As String = genFileDirAcrossFS & "\" & tableLayoutFileName

        If (System.IO.File.Exists(tableFullPath & "." & extension)) Then
          allPagesFullPathToDeleteList.Add(tableFullPath & "." & extension)
        ElseIf (System.IO.File.Exists(tableFullPath & "." & extension)) Then
          allPagesFullPathToDeleteList.Add(tableFullPath & "." & extension)
        End If

        Dim basicfileName As String = NamingPolicy.GetSafeCodeBehindClassName(table)

        ' Delete *.aspx.vb gen CDF file
        Dim codeBehindFilePath As String = genFileDirAcrossFS & "\" & basicfileName
        ' The page code-behind with the .aspx extension is tried first, then the .ascx one used by
        ' user controls. At most one of them is added.
        If (System.IO.File.Exists(codeBehindFilePath & ".aspx." & extension)) Then
          allPagesFullPathToDeleteList.Add(codeBehindFilePath & ".aspx." & extension)
        ElseIf (System.IO.File.Exists(codeBehindFilePath & ".ascx." & extension)) Then
          allPagesFullPathToDeleteList.Add(codeBehindFilePath & ".ascx." & extension)
        End If

        ' Delete *.vb file
        Dim fieldsFile As String = genFileDirForApp & "\" & table & ".Controls." & extension

        ' For example, table Orders with an extension of vb gives Orders.Controls.vb in
        ' genFileDirForApp.
        If (System.IO.File.Exists(fieldsFile)) Then
          allPagesFullPathToDeleteList.Add(fieldsFile)
        End If

      End If

    Next

    Return CType(allPagesFullPathToDeleteList.ToArray(GetType(String)), String())
  End Function

  ''' <summary>
  ''' Returns one FilePath per definition with no existence check, so the count always equals the
  ''' number of queued definitions.
  ''' </summary>
  Private Function GetAllTablesFullPathToDelete(ByVal tableDefsToDeleteList As ArrayList) As String()
    Dim allTablesFullPathToDeleteList As New ArrayList(10)

    Dim tableDef As XmlTableDefinition
    For Each tableDef In tableDefsToDeleteList
      allTablesFullPathToDeleteList.Add(tableDef.FilePath)
    Next

    Return CType(allTablesFullPathToDeleteList.ToArray(GetType(String)), String())
  End Function

  ''' <summary>
  ''' Returns the set of linked definitions that may be unlinked, keyed by hash code. A definition
  ''' with no foreign-key references qualifies immediately. Otherwise, every referencing child table
  ''' must pass CanUnlinkChildTable. Each foreign key starts with a fresh visited map. Example:
  ''' deselect Orders while its child OrderLines, which has pages, stays selected. OrderLines is not
  ''' in the removal set, so Orders gets no entry; its definition is kept but its pages are still
  ''' deleted.
  ''' </summary>
  Private Function CheckCanUnlinkTables(ByVal linkedTablesList() As XmlTableDefinition, _
ByVal selectedTablesMap As Hashtable) As Hashtable
    Dim canUnlinkTableDefsMap As New Hashtable(25)

    Dim tableDef As XmlTableDefinition

    Dim appWizardForm As AppWizard = CType(Wizard, AppWizard)

    For Each tableDef In linkedTablesList
      Dim fKeys() As ForeignKey = appWizardForm.SchemaMgr.GetTableLinkedForeignKeyReferences(tableDef.Connection.DatabaseServer, tableDef.Connection.DatabaseName, tableDef.TableName)
      If (fKeys.Length = 0) Then
        canUnlinkTableDefsMap.Add(tableDef.GetHashCode(), "")
        Continue For
      End If

      Dim canDeleteTable As Boolean = True

      Dim fKey As ForeignKey
      For Each fKey In fKeys
        ' Check if the childTable can be unlinked with this table
        Dim processedTableMap As New Hashtable(50)
        If (Not Me.CanUnlinkChildTable(fKey.ChildTable, processedTableMap, selectedTablesMap)) Then
          canDeleteTable = False
          Exit For
        End If
      Next

      If (canDeleteTable = True) Then
        canUnlinkTableDefsMap.Add(tableDef.GetHashCode(), "")
      End If
    Next

    Return canUnlinkTableDefsMap
  End Function

  ''' <summary>
  ''' Recursively checks one child definition and its descendants. A child already in
  ''' processedTablesMap passes, which ends cycles. A child that has pages blocks unlinking unless
  ''' it is also being removed. A child without pages does not block by itself, but its own children
  ''' are checked in turn. Returns True only when no descendant it reaches blocks.
  ''' </summary>
  Private Function CanUnlinkChildTable(ByVal linkedTable As XmlTableDefinition, ByVal processedTablesMap As Hashtable, _
ByVal selectedTablesMap As Hashtable) As Boolean

    Dim appWizardForm As AppWizard = CType(Wizard, AppWizard)

    If (processedTablesMap.ContainsKey(linkedTable.GetHashCode())) Then
      Return True
    End If

    If (appWizardForm.PredefinedMgr.GetTablePages(linkedTable, appWizardForm.SchemaMgr).Length > 0) Then
      If Not (selectedTablesMap.ContainsKey(linkedTable.GetHashCode())) Then
        ' The table has a master/detail FK with a table which was not selected
        Return False
      End If
    End If

    Dim fKeys() As ForeignKey = appWizardForm.SchemaMgr.GetTableLinkedForeignKeyReferences(linkedTable.Connection.DatabaseServer, linkedTable.Connection.DatabaseName, linkedTable.TableName)
    If (fKeys.Length = 0) Then
      Return True
    End If

    Dim fKey As ForeignKey
    For Each fKey In fKeys
      ' The table is marked as visited before recursing, so a self-reference or a cycle back to it
      ' returns True instead of recursing without end.
      If (Not processedTablesMap.ContainsKey(linkedTable.GetHashCode())) Then
        processedTablesMap.Add(linkedTable.GetHashCode(), linkedTable)
      End If

      If Not CanUnlinkChildTable(fKey.ChildTable, processedTablesMap, selectedTablesMap) Then
        Return False
      End If
    Next

    Return True
  End Function

  ''' <summary>
  ''' Null entries are skipped. Otherwise the page manager deletes the table's pages, found by
  ''' server, database and table name.
  ''' </summary>
  Private Sub RemoveSelectedNodePage(ByVal table As DatabaseTable)
    If (table Is Nothing) Then
      Exit Sub
    End If

    ' Delete the pages of the table
    Dim appWizardForm As AppWizard = CType(Wizard, AppWizard)

    Dim predefinedManager As PredefinedPageManger = appWizardForm.PredefinedMgr
    predefinedManager.DeleteSelectedTablePages(table.DatabaseServer, table.DatabaseName, table.TableName)
  End Sub

#End Region


#Region " Start Table Selection process "

  ''' <summary>
  ''' Does work only while ShouldValidate is set. Builds the tables to manage from the current
  ''' selection. An empty selection or one over the license table limit is rejected, with errors
  ''' reported through HandleProcessingDone and navigation cancelled. Only tables with no linked
  ''' definition or no pages yet are kept. If none remain, ShouldValidate is cleared and navigation
  ''' continues. Otherwise a TableSelectionThread starts and this navigation attempt is cancelled.
  ''' </summary>
  Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
    ' IsValidated is set before any check, so the early return when ShouldValidate is off counts
    ' as validated. Only the two error branches and the Catch below reset it.
    IsValidated = True
    ' Once the thread has started, this method leaves the wizard's Enabled state as it is. In
    ' every other outcome, the Finally block sets Enabled back to True.
    Dim threadStarted As Boolean = False

    Try
      If Not ShouldValidate() Then
        Return
      End If

      Me.Wizard.Cursor = Cursors.WaitCursor

      ' IF YOU DON'T DO anything else DON'T remove below.  if page was never visible so init didn't run 
      ' first time then may be here but with stale values.  force init now.
      If (Not IsVisibleOnce) Then
        Call Initialize()
      End If

      Dim currentMainForm As MainForm = MainForm.Instance
      currentMainForm.objMainStatusBar.Text = ""

      Dim appWizardForm As AppWizard = CType(Wizard, AppWizard)

      ' Through GetSelectedTables(True), this refreshes the wizard's objects and may reload the
      ' control before the selection is read.
      Dim tablesToMan As ArrayList = GetTablesToMan()

      ' A limit of zero or less skips the license check below.
      Dim tableLimit As Integer = LicenseManager.GetCurrentLimitValue(LicenseManager.LimitType.Tables)

      ' Example: with a limit of 10 and 12 tables selected, IsWithinLimit is asked about 12. If it
      ' rejects that count, the limit message becomes the only error.
      If (tablesToMan.Count = 0) Then
        Dim errors As New ArrayList(10)
        errors.Add("There are no tables selected.")
        IsValidated = False
        e.Cancel = True

        Me.Wizard.Cursor = Cursors.Default
        HandleProcessingDone(False, errors)
        Exit Sub
      ElseIf (tableLimit > 0 AndAlso Not LicenseManager.IsWithinLimit(LicenseManager.LimitType.Tables, tablesToMan.Count)) Then
        Dim errors As New ArrayList(10)
        Dim limitMsg As String = LicenseManager.LimitMessage(LicenseManager.LimitType.Tables, tablesToMan.Count)
        errors.Add(limitMsg)
        IsValidated = False
        e.Cancel = True

        Me.Wizard.Cursor = Cursors.Default
        HandleProcessingDone(False, errors)
        Exit Sub
      End If

      Dim tablesToProcess As New ArrayList(100)

      ' Tables that already have linked pages are left out, so revisiting the step after
      ' generation only processes new tables. Example: selecting A, which has pages, and B, which
      ' has no definition, gives tablesToProcess containing only B.
      For Each tableToAddOrEdit As SchemaManagement.TableToManage In tablesToMan
        Dim tableDef As XmlTableDefinition = appWizardForm.SchemaMgr.GetCurrentlyLinkedTableDefinition(tableToAddOrEdit.Connection.DatabaseServer, tableToAddOrEdit.Connection.DatabaseName, tableToAddOrEdit.TableName)
        If (tableDef Is Nothing OrElse _
          appWizardForm.PredefinedMgr.GetTablePages(tableDef, appWizardForm.SchemaMgr).Length = 0) Then
          tablesToProcess.Add(tableToAddOrEdit)
        End If
      Next

      ' With nothing new to process, clearing ShouldValidate makes later validations return early.
      ' e.Cancel stays False, so the wizard advances.
      If (tablesToProcess.Count = 0) Then
        Me.Wizard.Cursor = Cursors.Default
        Me.ShouldValidate = False
        Return
      End If

      ContextManager.SetOpenApplicationMenus()
      RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.Table, EntityChangeEventArgs.EntityAction.Added, "", False)
      RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.PageLayout, EntityChangeEventArgs.EntityAction.Added, "", False)
      RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.PageBindings, EntityChangeEventArgs.EntityAction.Added, "", False)

      Dim selectionThread As New TableSelectionThread(CType(Me.Wizard, AppWizard), Me, tablesToProcess)
      selectionThread.Start()
      threadStarted = True

      ' The thread does its work asynchronously, so this navigation attempt is cancelled.
      e.Cancel = True
    Catch ex As System.Exception
      IsValidated = False
      e.Cancel = True
      Me.Wizard.Cursor = Cursors.Default
      DesignerUtilities2.ShowMessage(Me.Wizard.Parent, "Application Wizard", ex.Message)
    Finally
      If Not threadStarted Then
        Me.Wizard.Enabled = True
      End If
    End Try
  End Sub

  ''' <summary>
  ''' On failure, the schema manager's scanned tables are cleared so the next scan rebuilds the full
  ''' model, and any error during that step is swallowed. In every case, both managers'
  ''' ReportStatusProc callbacks are cleared before the base class handles the result.
  ''' </summary>
  Protected Friend Overrides Sub HandleProcessingDone(ByVal success As Boolean, ByVal errors As ArrayList)
    Dim appWizardForm As AppWizard = CType(Wizard, AppWizard)

    If Not success Then
      Try
        ' Clear scanned dbs also so they do not contain partial model information
        ' forcing a rescan of the full model. This gives a consistent environment.
        Dim defaultConnections() As BaseClasses.Configuration.DatabaseConnection = appWizardForm.DefaultConnections
        appWizardForm.SchemaMgr.ClearScannedTables()

        Dim tablesToMan As ArrayList = GetTablesToMan()
      Catch ex As Exception
        ' Do nothing
      End Try
    End If

    appWizardForm.SchemaMgr.ReportStatusProc = Nothing
    appWizardForm.PredefinedMgr.ReportStatusProc = Nothing

    MyBase.HandleProcessingDone(success, errors)
  End Sub

  ''' <summary>
  ''' When the start page contains /Default.aspx or \Default.aspx (compared case-insensitively),
  ''' switches to edit mode and tries to replace it with a menu page, then calls
  ''' InitializeAfterTableStepProcessing. In every case, stores the selected theme and raises Added
  ''' or Changed events for tables, layouts and menus.
  ''' </summary>
  Protected Overrides Sub SuccessfulProcessingCleanup()
    Dim appWizardForm As AppWizard = CType(Wizard, AppWizard)

    Dim startPage As String = ApplicationFunctions.GetStartPage()
    If ((StringUtils.InvariantUCase(startPage).IndexOf(StringUtils.InvariantUCase("/Default.aspx")) >= 0) OrElse _
      (StringUtils.InvariantUCase(startPage).IndexOf(StringUtils.InvariantUCase("\Default.aspx")) >= 0)) Then
      ' Even though we processed and added pages, didn't redefine a start page, so maybe 
      ' should modify existing start page set up to include the new menu headings.
      IsVisibleOnce = True
      ' With these flags set, the next show skips reloading the control and focuses the
      ' available-tables tree.
      IsEditMode = True

      If (appWizardForm.PredefinedMgr.MenuBuilder IsNot Nothing AndAlso _
        appWizardForm.PredefinedMgr.MenuBuilder.MenuPropertiesList.Count > 0) Then

        ' Look for the Show page
        Dim mainMenuProps As Designer.MenuProperties
        Dim pagesAdded As Boolean = False
        For Each mainMenuProps In appWizardForm.PredefinedMgr.MenuBuilder.MenuPropertiesList
          If (mainMenuProps.RedirectURL.IndexOf("/Show") >= 0) AndAlso (mainMenuProps.RedirectURL.IndexOf("Table") >= 0) Then
            ApplicationFunctions.SetStartPage(mainMenuProps.RedirectURL)
            pagesAdded = True
            Exit For
          End If
        Next

        ' Look for the Edit page
        If (pagesAdded = False) Then
          For Each mainMenuProps In appWizardForm.PredefinedMgr.MenuBuilder.MenuPropertiesList
            If (mainMenuProps.RedirectURL.IndexOf("/Edit") >= 0) AndAlso (mainMenuProps.RedirectURL.IndexOf("Table") >= 0) Then
              ApplicationFunctions.SetStartPage(mainMenuProps.RedirectURL)
              pagesAdded = True
              Exit For
            End If
          Next
        End If

        ' We could do others but think these should suffice.  Otherwise could just randomly set to 
        '  one that starts with "/" but that would look ugly.

        If (pagesAdded = False) Then
          mainMenuProps = CType(appWizardForm.PredefinedMgr.MenuBuilder.MenuPropertiesList(0), Designer.MenuProperties)
        End If

      End If

      ' Since we are done with the selected item page, do other stuff that has to be done

      appWizardForm.InitializeAfterTableStepProcessing()
    End If

    DesignerApplicationSettings.Current.Theme = appWizardForm.SelectedTheme

    ' Raise entity change events for the new pages and tables so that the
    ' tree can get refreshed
    RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.Table, EntityChangeEventArgs.EntityAction.Added, "", False)
    RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.PageLayout, EntityChangeEventArgs.EntityAction.Added, "", False)
    RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.Menu, EntityChangeEventArgs.EntityAction.Changed, "", False)
  End Sub

  ''' <summary>
  ''' Turns each selected table into a TableToManage using the wizard's default connection for the
  ''' table's server and database. That connection's DatabaseName is set to the table's database
  ''' first.
  ''' </summary>
  Private Function GetTablesToMan() As ArrayList
    Dim tablesToMan As New ArrayList(25)

    Dim appWizardForm As AppWizard = CType(Wizard, AppWizard)

    Dim table As DatabaseTable
    Dim dbConn As BaseClasses.Configuration.DatabaseConnection
    For Each table In GetSelectedTables()
      dbConn = Nothing
      dbConn = appWizardForm.DefaultConnection(table.DatabaseServer, table.DatabaseName)
      dbConn.DatabaseName = table.DatabaseName
      Dim tableToMan As New SchemaManagement.TableToManage(table.TableName, dbConn, False)
      tablesToMan.Add(tableToMan)
    Next

    Return tablesToMan
  End Function

  ''' <summary>
  ''' The public overload always refreshes the wizard's objects before reading the selection.
  ''' </summary>
  Public Function GetSelectedTables() As DatabaseTable()
    Return GetSelectedTables(True)
  End Function

  ''' <summary>
  ''' With init set, the wizard refreshes its objects and Initialize runs; Initialize reloads the
  ''' control only on first use or when forced. The selection is then read from the control.
  ''' </summary>
  Private Function GetSelectedTables(ByVal init As Boolean) As DatabaseTable()
    Dim tableList As New ArrayList(25)

    If (init) Then
      Dim appWizardForm As AppWizard = CType(Wizard, AppWizard)
      appWizardForm.RefreshObjects()
      Call Initialize()
    End If

    Return userDatabaseTableSelection.GetSelectedTables()
  End Function

#End Region


#Region " Overrides "

  ''' <summary>
  ''' Ignores events this step raised itself. Changes to servers, connections, tables, page
  ''' bindings, page layouts or everything set the wizard's ShouldReinitialize flag and return True.
  ''' Other types, such as Menu or StartPage, return False.
  ''' </summary>
  Protected Overrides Function ShouldEntityChangeForceReinitalize(ByVal sender As Object, ByVal e As EntityChangeEventArgs) As Boolean
    If (sender IsNot Me) Then
      Select Case e.Type
        Case EntityChangeEventArgs.EntityType.DBServer, _
             EntityChangeEventArgs.EntityType.DBConnection, _
             EntityChangeEventArgs.EntityType.Table, _
             EntityChangeEventArgs.EntityType.PageBindings, _
             EntityChangeEventArgs.EntityType.PageLayout, _
             EntityChangeEventArgs.EntityType.All

          Dim appWizardForm As AppWizard = CType(Wizard, AppWizard)

          If (e.Type <> EntityChangeEventArgs.EntityType.All) AndAlso _
              (e.Type <> EntityChangeEventArgs.EntityType.DBConnection) Then
          End If

          appWizardForm.ShouldReinitialize = True
          Return True
      End Select
    End If
    Return False
  End Function


#End Region

#Region " User Interaction methods "

   ''' <summary>
   ''' Asks whether the menu layout file may be overwritten, but only when the menu builder reports
   ''' it read-only. The prompt can appear only while the session value
   ''' APP_WIZARD_ASK_OVERWRITE_MENUS is missing, blank or YES. Once the user ticks the
   ''' always-overwrite box, the value becomes NO and later calls stay silent. isSelected only
   ''' chooses between the add and the deselect wording.
   ''' </summary>
   Private Sub ConfirmRebuildingMenus(ByVal isSelected As Boolean)
    Dim askConfirmOverwrite As String = CStr(SessionState.Item("APP_WIZARD_ASK_OVERWRITE_MENUS"))
    If (askConfirmOverwrite Is Nothing) OrElse (askConfirmOverwrite.Trim() = "") OrElse _
      StringUtils.InvariantUCase(askConfirmOverwrite).Equals(StringUtils.InvariantUCase("YES")) Then       

      Dim message As String = "Menus cannot be added for the selected tables because the menu layout file has been modified externally since the last time it was created by the Menu step of the Application Wizard." & vbCrLf & vbCrLf & _
      "Click Yes to add tables and overwrite menu layout file. Click No to add tables without overwriting menu layout file." & vbCrLf & vbCrLf & _
      "Are you sure you want to overwrite the menu layout file and lose any changes you might have made?"

      If Not isSelected Then
        message = "Menus cannot be removed for the deselected tables because the menu layout file has been modified externally since the last time it was created by the Menu step of the Application Wizard." & vbCrLf & vbCrLf & _
        "Click Yes to deselect tables and overwrite menu layout file. Click No to deselect tables without overwriting menu layout file." & vbCrLf & vbCrLf & _
        "Are you sure you want to overwrite the menu layout file and lose any changes you might have made?"
      End If

      ' If the user has modified the menuLayout.xml file then ask whether it
      ' may be overwritten
      Dim appWizardForm As AppWizard = CType(Wizard, AppWizard)
      If (appWizardForm.PredefinedMgr.MenuBuilder IsNot Nothing) AndAlso (appWizardForm.PredefinedMgr.MenuBuilder.IsReadonly) Then
        Dim overwriteDlg As New OverwriteLayoutDlg
        overwriteDlg.Text = "Confirm Menu Overwrite"
        ' The message is appended to the label's existing text, and the controls below are shifted
        ' by fixed offsets to make room for the longer text.
        overwriteDlg.lblErrorMessage.Text = overwriteDlg.lblErrorMessage.Text & message
        overwriteDlg.lblErrorMessage.Location = New Point(overwriteDlg.lblErrorMessage.Location.X, overwriteDlg.lblErrorMessage.Location.Y - 8)
        overwriteDlg.lblErrorMessage.Size = New Size(overwriteDlg.lblErrorMessage.Size.Width, overwriteDlg.lblErrorMessage.Size.Height + 80)

        overwriteDlg.cbxAlwaysOverwrite.Location = New Point(overwriteDlg.cbxAlwaysOverwrite.Location.X, overwriteDlg.cbxAlwaysOverwrite.Location.Y + 70)
        overwriteDlg.btnNo.Location = New Point(overwriteDlg.btnNo.Location.X, overwriteDlg.btnNo.Location.Y + 64)
        overwriteDlg.btnYes.Location = New Point(overwriteDlg.btnYes.Location.X, overwriteDlg.btnYes.Location.Y + 64)
        overwriteDlg.Size = New Size(overwriteDlg.Size.Width, overwriteDlg.Size.Height + 60)

        Dim dialogStatus As System.Windows.Forms.DialogResult = overwriteDlg.ShowDialog(Me)
        ' Only an OK result sets OverwriteReadonly. Any other result leaves it unchanged.
        If (dialogStatus = DialogResult.OK) Then
          appWizardForm.PredefinedMgr.MenuBuilder.OverwriteReadonly = True
        End If

        ' YES is written every time the dialog is shown, so the prompt repeats unless the
        ' always-overwrite box was ticked.
        SessionState.Item("APP_WIZARD_ASK_OVERWRITE_MENUS") = "YES"
        If (overwriteDlg.cbxAlwaysOverwrite.Checked = True) Then
          SessionState.Item("APP_WIZARD_ASK_OVERWRITE_MENUS") = "NO"
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Runs before the control applies a selection change. Adding tables confirms the menu overwrite
  ''' and sets ShouldValidate so the next Next processes them. Removing tables confirms the
  ''' overwrite, starts removal and always cancels the control's own change. Deselected tables leave
  ''' the list only through the done handler after a successful removal.
  ''' </summary>
  Private Sub TablesChanging(ByVal sender As Object, ByVal e As TablesSelectionEventsArgs) Handles userDatabaseTableSelection.TablesSelectionChanging
    If (e.Action = TablesSelectionEventsArgs.ChangeAction.Add) Then
      ConfirmRebuildingMenus(True)
      ShouldValidate = True
    Else
      ConfirmRebuildingMenus(False)
      Call ProcessSelectedTablesRemove(e.Tables)

      ' Done with the thread so set the cancel to true
      e.Cancel = True
      Return
    End If
  End Sub

#End Region

End Class
End Namespace
