' Editing commands for the page builder's HTML editor: selection clearing, clipboard and
' undo/redo, toolbar enable state, keyboard cursor jumps, and lookups of generated tags within a
' record's panel. Undo and Redo restore several fields together (file buffer, its character array,
' component binding, source and controls code), reparse the layout, then reapply the selection and
' collapsed groups before rendering. Clipboard, undo and redo first check the current panel's
' syntax box, and the toolbar methods build a ToolbarEnableState that MainForm applies. Most
' searches walk LookupList in order, so "previous", "next" and "last" all mean positions in that
' list.
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI.Main
Imports GalvaVik.DesignerUI.PagePropertiesUI
Imports System.ComponentModel.Design

Namespace DesignerUI.PageBuilder
Partial Public Class HTMLEditor
    Inherits HTMLUpdator
#Region "Fields"

    ''' <summary>
    ''' Undo and Redo overwrite it with the source snapshot returned by the undo buffer.
    ''' </summary>
    Private _sourceCode As String 'holds all source code
    ''' <summary>
    ''' Undo and Redo replace it together with _sourceCode from the same undo or redo step.
    ''' </summary>
    Private _controlsCode As String 'holds the controls code that is inserted in the .designer.vb file

    Private _fileBuffer As String 'holds the copy of the file code that gets updated
    ''' <summary>
    ''' Undo and Redo rebuild this array from _fileBuffer straight after assigning the buffer, so
    ''' the two stay in step.
    ''' </summary>
    Private _fileBufferArray As Char() 'used to store a character array of the text in _fileBuffer

    ''' <summary>
    ''' DeselectAll clears this either directly or through the MostRecentlySelectedItem property,
    ''' depending on whether it is asked to render.
    ''' </summary>
    Private _mostRecentlySelectedItem As BaseItem

    ''' <summary>
    ''' CancelDrop does nothing unless this is set, and clears it when it cancels.
    ''' </summary>
    Private _dragAndDropInProgress As Boolean
    ''' <summary>
    ''' CancelDrop sets this when it aborts a drag; nothing in this file resets it.
    ''' </summary>
    Private _dragAndDropBeingAborted As Boolean

#End Region

#Region "Properties"

    ''' <summary>
    ''' Shared by every editor instance; Undo and Redo both switch it off once either runs.
    ''' </summary>
    Private Shared _showUndoHelpTip As Boolean

#End Region


#Region "Selection Methods"
    ''' <summary>
    ''' Returns True only when at least one item in the lookup table was selected before the call;
    ''' with nothing selected it leaves the most recent selection alone and skips rendering.
    ''' </summary>
    Public Function DeselectAll(Optional ByVal renderIt As Boolean = False) As Boolean
        DeselectAll = False
        Try
            Dim count As Integer = 0
            ' The scroll position is saved before selections change, so the view can be restored
            ' after any render.
            If Not IsNothing(_browser) Then
                _browser.SaveScrollPosition()

            End If
            Dim currentItem As BaseItem

            Dim values As System.Collections.IDictionaryEnumerator = _lookupTable.GetEnumerator()
            Dim item As Object
            While values.MoveNext()

                item = values.Current
                currentItem = CType(item.Value, BaseItem)
                If currentItem.Selected Then
                    currentItem.Selected = False
                    count += 1
                End If
            End While

            ' With renderIt the property setter is used and the view is redrawn; otherwise only
            ' the backing field is cleared and no render happens.
            If count > 0 Then
                If renderIt Then
                    MostRecentlySelectedItem = Nothing
                Else
                    _mostRecentlySelectedItem = Nothing
                End If

                If renderIt Then Render(True)
                DeselectAll = True
            End If

            ' Focus is restored whether or not anything was deselected, but it is skipped when an
            ' exception is handled.
            RestoreFocus()

        Catch e As Exception
            HandleException(e)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Copy, Cut and Paste act only on the current page builder panel's syntax box. Each returns
    ''' False when that control reports it cannot perform the action.
    ''' </summary>
    Public Function Copy() As Boolean
        If MainForm.Instance.CurrentPageBuilderPanel.SyntaxBoxControl1.CanCopy Then
            MainForm.Instance.CurrentPageBuilderPanel.SyntaxBoxControl1.Copy()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Cut is gated on CanCopy, so it needs the same selection that copying needs.
    ''' </summary>
    Public Function Cut() As Boolean
        If MainForm.Instance.CurrentPageBuilderPanel.SyntaxBoxControl1.CanCopy Then
            MainForm.Instance.CurrentPageBuilderPanel.SyntaxBoxControl1.Cut()
            Return True
        Else
            Return False
        End If
    End Function

    Public Function Paste() As Boolean
        If MainForm.Instance.CurrentPageBuilderPanel.SyntaxBoxControl1.CanPaste Then
            MainForm.Instance.CurrentPageBuilderPanel.SyntaxBoxControl1.Paste()
            Return True
        Else
            Return False
        End If
    End Function

#End Region

    ''' <summary>
    ''' Reports 0 when no browser exists. Undo and Redo pass this and ScrollTop to the undo buffer
    ''' as strings.
    ''' </summary>
    Private ReadOnly Property ScrollLeft() As Integer
        Get
            If IsNothing(_browser) Then Return 0
            Return _browser.ScrollLeft
        End Get
    End Property

    Private ReadOnly Property ScrollTop() As Integer
        Get
            If IsNothing(_browser) Then Return 0
            Return _browser.ScrollTop
        End Get
    End Property

#Region "Undo/Redo Methods"

    ''' <summary>
    ''' Returns True when the syntax box has its own undo available, without touching the page undo
    ''' buffer. Otherwise it undoes one step of page history and restores all of the saved editor
    ''' state from it.
    ''' </summary>
    Public Function Undo() As Boolean

        If Not IsEditable Then Return False

        If MainForm.Instance.CurrentPageBuilderPanel.SyntaxBoxControl1.CanUndo Then
            Return True
        End If


        Dim cursorOld As Cursor = Cursor.Current
        Try
            Cursor.Current = Cursors.WaitCursor
            _showUndoHelpTip = False
            Dim currentMainForm As MainForm = MainForm.Instance
            Dim targetFileBuffer As String = ""
            Dim targetSelectedItems As String = ""
            Dim targetComponentBinding As Designer.ComponentDefinitions.ComponentDefinition = Nothing
            Dim targetCollapsedGroups As String = ""
            Dim targetSource As String = ""
            Dim targetControlsCode As String = ""

            ' Pending snippet edits are saved into the syntax box contents only when no redo is
            ' pending and there are unsaved snippet changes.
            If Not _undoBuffer.CanRedo Then
                If (_undoBuffer.AnyChanges OrElse UnsavedSnippetChanges) Then
                    If UnsavedSnippetChanges Then
                        MainForm.Instance.CurrentPageBuilderPanel.SaveSyntaxBoxContents()
                    End If
                End If
            End If

            ' The two status-only branches fall through to RestoreFocus, and the function then
            ' returns its default of False.
            If Not _undoBuffer.AnyChanges Then
                UpdateStatusBar("No changes to undo.")
            ElseIf (_undoBuffer.CurrentChange = 0) Then
                UpdateStatusBar("All changes already undone.")
            Else
                ' The target variables are filled by the undo buffer; when it cannot go further
                ' back, the file is already at its original state and no editor fields are
                ' changed.
                If Not _undoBuffer.Undo(targetFileBuffer, targetSelectedItems, targetComponentBinding, CStr(ScrollLeft), CStr(ScrollTop), _
                                                                                                         targetCollapsedGroups, _
                                                                                                         targetSource, _
                                                                                                         targetControlsCode) _
                Then
                    UpdateStatusBar("A detailed undo edit history does not extend beyond this point; your file has been returned to its original state.")
                    Return False
                End If

                ' File state is assigned first and then reparsed, so the selection and collapsed
                ' groups are applied to the layout built from the restored buffer before the final
                ' render.
                _fileBuffer = targetFileBuffer
                _fileBufferArray = CType(_fileBuffer, Char())
                _componentBinding = targetComponentBinding
                _sourceCode = targetSource
                _controlsCode = targetControlsCode
                ParseLayoutHTML()
                SetSelectedItems(targetSelectedItems)
                SetCollapsedGroups(targetCollapsedGroups, False)
                Render(False)

                ' After an undo, CurrentChange 0 means everything is undone. For example, with
                ' NumberOfChanges 5 and CurrentChange 3, redoCount is 4 and id is 5 - 3 - 1 = 1,
                ' giving "1 change undone."
                Dim redoCount As Integer = _undoBuffer.CurrentChange + 1
                If redoCount = 1 Then
                    UpdateStatusBar("All changes undone.")
                Else
                    Dim id As Integer = (_undoBuffer.NumberOfChanges - _undoBuffer.CurrentChange - 1)

                    If id = 1 Then
                        UpdateStatusBar(CStr(id) + " change undone.")
                    Else
                        UpdateStatusBar(CStr(id) + " changes undone.")
                    End If
                End If

                Return True

            End If

            RestoreFocus()

        Catch e As Exception
            HandleException(e)
            Return False
        Finally
            ' The cursor is always put back, including on the early return after a failed undo.
            Cursor.Current = cursorOld
        End Try

    End Function


    ''' <summary>
    ''' Mirrors Undo. Returns True when the syntax box can redo, and returns False when the undo
    ''' buffer has nothing left to redo.
    ''' </summary>
    Public Function Redo() As Boolean
        If Not IsEditable Then Return False

        If MainForm.Instance.CurrentPageBuilderPanel.SyntaxBoxControl1.CanRedo Then
            Return True
        End If

        Dim cursorOld As Cursor = Cursor.Current
        Try
            Cursor.Current = Cursors.WaitCursor
            _showUndoHelpTip = False
            Dim currentMainForm As MainForm = MainForm.Instance
            Dim targetFileBuffer As String = ""
            Dim targetSelectedItems As String = ""
            Dim targetComponentBinding As Designer.ComponentDefinitions.ComponentDefinition = Nothing
            Dim targetCollapsedGroups As String = ""
            Dim targetSource As String = ""
            Dim targetControlsCode As String = ""

            ' On success the same restore order as Undo is used: buffer, character array, binding,
            ' source and controls code, then reparse, selection and collapsed groups.
            If _undoBuffer.Redo(targetFileBuffer, targetSelectedItems, targetComponentBinding, CStr(ScrollLeft), CStr(ScrollTop), _
                                                                         targetCollapsedGroups, _
                                                                         targetSource, _
                                                                         targetControlsCode) Then
                _fileBuffer = targetFileBuffer
                _fileBufferArray = CType(_fileBuffer, Char())
                _componentBinding = targetComponentBinding
                _sourceCode = targetSource
                _controlsCode = targetControlsCode
                ParseLayoutHTML()
                SetSelectedItems(targetSelectedItems)
                SetCollapsedGroups(targetCollapsedGroups, False)
                ' Counts the steps still ahead of the current position. With 5 changes and
                ' CurrentChange 3 after the redo, redos is 1; reaching the last change gives 0.
                Dim redos As Integer = _undoBuffer.NumberOfChanges - _undoBuffer.CurrentChange - 1

                Render(False)

                If redos = 0 Then
                    UpdateStatusBar("All changes redone.")
                Else
                    If redos = 1 Then
                        UpdateStatusBar(CStr(redos) + " change undone.")
                    Else
                        UpdateStatusBar(CStr(redos) + " changes undone.")
                    End If

                End If

                Return True


            Else
                UpdateStatusBar("All changes already redone.")
                Return False
            End If

        Catch e As Exception
            ' The catch block restores the cursor itself before handling the error, and the
            ' Finally block sets it again.
            Cursor.Current = cursorOld
            HandleException(e)
            Return False
        Finally
            Cursor.Current = cursorOld
        End Try

    End Function

#End Region

#Region "Toolbar Enable State"

    ''' <summary>
    ''' Builds a toolbar state with every editing action off. Save follows the shared save context,
    ''' and ComponentProperties follows the caller's flag. The configuration wizard is enabled only
    ''' when the browser control has an editor whose selected item is a GEN control.
    ''' </summary>
    Public Shared Sub UpdateToolbarEnableStateEditorInactive(ByVal allowComponentEditing As Boolean)
        Dim allowToolbarEnableState As Boolean = True
        If Not allowToolbarEnableState Then Exit Sub

        Dim currentMainForm As MainForm = MainForm.Instance

        If IsNothing(currentMainForm) Then Exit Sub

        Dim enableState As New MainForm.ToolbarEnableState()
        ' Save stays as the open page's changes ask for it (its HTML tab's edits among them).
        enableState.Save = (ContextManager.SaveContext <> ContextManager.SaveState.Disabled)
        enableState.Redo = False
        enableState.Undo = False
        enableState.MoveRight = False
        enableState.MoveLeft = False
        enableState.MoveDown = False
        enableState.MoveUp = False
        enableState.Delete = False
        enableState.InsertFilter = False
        enableState.EditHTML = False
        enableState.ComponentProperties = allowComponentEditing
        enableState.PanelProperties = False
        enableState.InsertColumn = False
        enableState.InsertRow = False
        enableState.InsertGENItem = False
        enableState.InsertPanel = False

        ' This null check lets the method run before any editor exists.
        If IsNothing(currentMainForm.objWebBrowserControl.Editor) Then
            enableState.ConfigurationWizard = False
        Else
            enableState.ConfigurationWizard = currentMainForm.objWebBrowserControl.Editor.IsSelectedItemGenControl
        End If
        enableState.CustomizationWizard = currentMainForm.objTreeView.CanCCMenuBeEnabled()

        currentMainForm.EnableOrDisableButtons(enableState)
    End Sub


    ''' <summary>
    ''' True only when there is a most recent selection and it sits inside a table.
    ''' </summary>
    Public Function IsSelectedTableFound() As Boolean
        If IsNothing(MostRecentlySelectedItem) Then
            Return False
        Else
            If IsNothing(MostRecentlySelectedItem.FindNearestTable) Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Picks the toolbar state from the visible page-properties tab. The full editor state is used
    ''' only on the Design tab when the main tab is not "Start"; source-style tabs allow component
    ''' properties, and every other case disables editing.
    ''' </summary>
    Public Sub UpdateToolbarEnableState()
        If ApplicationFunctions.GetApplicationDirectory() = "" Then
            PageBuilder.HTMLEditor.UpdateToolbarEnableStateEditorInactive(False)
            Exit Sub
        End If

        ' A missing, hidden or disabled page-properties tab control, or one with no selected tab,
        ' is treated as the editor being inactive.
        If IsNothing(WorkAreaManager.PagePropPage) OrElse _
           IsNothing(WorkAreaManager.PagePropPage.tabctrlPageProperties) OrElse _
           IsNothing(WorkAreaManager.PagePropPage.tabctrlPageProperties.SelectedTab) OrElse _
           (Not WorkAreaManager.PagePropPage.tabctrlPageProperties.Visible) OrElse _
           (Not WorkAreaManager.PagePropPage.tabctrlPageProperties.Enabled) Then
            PageBuilder.HTMLEditor.UpdateToolbarEnableStateEditorInactive(False)
            Exit Sub
        End If

        Dim currentMainForm As MainForm

        ' The matches depend on the exact tab titles, including their mnemonic ampersands, so
        ' renaming a tab changes which branch runs.
        Select Case WorkAreaManager.PagePropPage.tabctrlPageProperties.SelectedTab.Title
            Case "De&sign"
                currentMainForm = MainForm.Instance()
                ' If the main tab control or its tabs are missing, the Start check is skipped and
                ' the Design path continues.
                If Not (IsNothing(currentMainForm.objMainTabControl)) AndAlso Not (IsNothing(currentMainForm.objMainTabControl.tabctrlTabs)) Then
                    If currentMainForm.objMainTabControl.tabctrlTabs.SelectedTab.Title = "Start" Then
                        PageBuilder.HTMLEditor.UpdateToolbarEnableStateEditorInactive(False)
                        Exit Sub
                    End If
                End If
            Case "&ASCX", "&ASPX", "&Code", "HT&ML", "Previe&w", "F&iles"
                PageBuilder.HTMLEditor.UpdateToolbarEnableStateEditorInactive(True)
                Exit Sub
            Case Else
                PageBuilder.HTMLEditor.UpdateToolbarEnableStateEditorInactive(False)
                Exit Sub
        End Select

        ' The tools menu is refreshed before the IsEditable check, so a read-only editor still
        ' gets it updated but keeps the toolbar state it already had.
        UpdateToolsMenu()
        If Not IsEditable Then Exit Sub

        If IsNothing(currentMainForm) Then Exit Sub

        ' Insert Filter depends on the record of the most recent selection allowing multiple
        ' records; with no record it stays off.
        Dim record As RecordInfo = MostRecentlySelectedRecord()

        Dim enableState As New MainForm.ToolbarEnableState()
        Dim tagSelected As Boolean = False

        Dim tableSelected As Boolean = IsSelectedTableFound()

        Dim genItemSelected As Boolean = False
        Dim tableCellSelected As Boolean = False
        Dim filterAllowed As Boolean = False
        If Not IsNothing(MostRecentlySelectedItem) Then
            tagSelected = True
            If MostRecentlySelectedItem.TagName = "TD" OrElse _
                MostRecentlySelectedItem.TagName = "TH" Then
                tableCellSelected = True
            Else
                If MostRecentlySelectedItem.TagName.StartsWith("GEN:") Then
                    genItemSelected = True
                End If
            End If

            If IsSelectedTableFound() Then
                tableSelected = True
            End If
        End If

        If Not IsNothing(record) Then
            filterAllowed = record.CanHaveMultipleRecords
        End If

        ' Save is on when snippet edits are pending or the undo buffer reports unsaved changes.
        enableState.Save = (UnsavedSnippetChanges OrElse _undoBuffer.AreThereUnsavedChanges)
        enableState.Redo = CanRedo()
        enableState.Undo = CanUndo()
        enableState.MoveRight = tagSelected
        enableState.MoveLeft = tagSelected
        enableState.MoveDown = tagSelected
        enableState.MoveUp = tagSelected
        enableState.Delete = tagSelected
        enableState.InsertFilter = filterAllowed
        enableState.EditHTML = tagSelected
        ' Component properties are available when nothing is selected or when the selected item
        ' can be bound.
        enableState.ComponentProperties = If(IsNothing(MostRecentlySelectedItem) OrElse IsSelectedItemBindable(), True, False)
        ' Panel properties need both a record for the selection and a selected item inside a
        ' panel.
        enableState.PanelProperties = Not IsNothing(record) AndAlso IsSelectedItemInsidePanel()
        enableState.InsertColumn = tableSelected
        enableState.InsertRow = tableSelected
        enableState.InsertGENItem = tagSelected
        ' Insert Panel is enabled whenever the editor is editable, whatever is selected.
        enableState.InsertPanel = True


        enableState.ConfigurationWizard = currentMainForm.objWebBrowserControl.Editor.IsSelectedItemGenControl
        enableState.CustomizationWizard = currentMainForm.objTreeView.CanCCMenuBeEnabled()

        currentMainForm.EnableOrDisableButtons(enableState)

    End Sub

#End Region

    ''' <summary>
    ''' Turns every editing action off, including Save. Unlike the shared inactive variant, it reads
    ''' the browser control's editor without a null check, so it expects that editor to exist.
    ''' </summary>
    Public Sub DisableToolbarEnableState()
        Dim currentMainForm As MainForm = MainForm.Instance
        Dim enableState As New MainForm.ToolbarEnableState()
        enableState.Save = False
        enableState.Redo = False
        enableState.Undo = False
        enableState.MoveRight = False
        enableState.MoveLeft = False
        enableState.MoveDown = False
        enableState.MoveUp = False
        enableState.Delete = False
        enableState.InsertFilter = False
        enableState.EditHTML = False
        enableState.ComponentProperties = False
        enableState.PanelProperties = False
        enableState.InsertColumn = False
        enableState.InsertRow = False
        enableState.InsertGENItem = False
        enableState.InsertPanel = False
        enableState.ConfigurationWizard = currentMainForm.objWebBrowserControl.Editor.IsSelectedItemGenControl
        enableState.CustomizationWizard = currentMainForm.objTreeView.CanCCMenuBeEnabled()
        currentMainForm.EnableOrDisableButtons(enableState)
    End Sub

#Region "Keyboard Functions"

    ''' <summary>
    ''' Returns True only when a drag was actually in progress; the state flags change before the
    ''' re-render so that the render sees the drag as aborted.
    ''' </summary>
    Public Function CancelDrop() As Boolean
        CancelDrop = False
        Try
            If Not _dragAndDropInProgress Then Exit Function

            _dragAndDropBeingAborted = True
            _dragAndDropInProgress = False

            Render(True)

            UpdateStatusBar("Drag and drop canceled.")
            CancelDrop = True
        Catch e As Exception
            HandleException(e)
            CancelDrop = False
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Moves the selection to the first selectable tag under the selected item's parent. Returns
    ''' False when nothing is selected, the item has no parent, or no selectable tag is found; a
    ''' parent that is not a NestedHTMLItem fails the cast and is handled as an exception.
    ''' </summary>
    Public Function CursorHome(ByVal preserveSelection As Boolean) As Boolean
        Dim selectedItem As BaseItem
        Dim columnIndex As Integer
        Try

            selectedItem = Me.MostRecentlySelectedItem
            If IsNothing(selectedItem) Then
                Return False
            End If
            columnIndex = selectedItem.ColumnIndex()

            Dim firstSelectableItem As BaseItem
            If Not IsNothing(selectedItem.ParentItem) Then
                firstSelectableItem = CType(selectedItem.ParentItem, NestedHTMLItem).FindFirstSelectableTag()
                If Not IsNothing(firstSelectableItem) Then
                    'If first selectable tag is the same as the current item and it's genitem, then change the selectableitem to be
                    'the first selectable tag of the row we're currently in.
                    If firstSelectableItem Is selectedItem AndAlso firstSelectableItem.TagName.StartsWith("GEN:") Then
                        Dim nearestRow As NestedHTMLItem = firstSelectableItem.FindNearestRow
                        If Not IsNothing(nearestRow) Then
                            Dim firstColumnIndex As Integer = 0
                            nearestRow.FindColumnByIndex(firstColumnIndex, firstSelectableItem, False)
                        End If
                    End If
                    If (Not IsNothing(firstSelectableItem)) Then

                        ' The old selection is cleared without rendering, and the single Render
                        ' below redraws once.
                        If preserveSelection = False Then
                            DeselectAll()
                        End If
                        firstSelectableItem.Selected = True
                        Me.MostRecentlySelectedItem = firstSelectableItem

                        ' Panels set both scroll flags so that the render brings the newly
                        ' selected panel into view.
                        If firstSelectableItem.IsAPanel Then
                            _scrollIntoView = True
                            _scrollIntoViewFlag = True
                        End If
                        Render(True)
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
            Return False
        Catch e As Exception
            HandleException(e)
            Return False
        Finally
        End Try

    End Function

    ''' <summary>
    ''' The mirror of CursorHome: it jumps to the last selectable tag under the parent, or to the
    ''' last column of the row when the selected GEN item is already last.
    ''' </summary>
    Public Function CursorEnd(ByVal preserveSelection As Boolean) As Boolean
        Dim selectedItem As BaseItem
        Dim columnIndex As Integer
        Try

            selectedItem = Me.MostRecentlySelectedItem
            If IsNothing(selectedItem) Then
                Return False
            End If
            columnIndex = selectedItem.ColumnIndex()

            Dim lastSelectableItem As BaseItem
            If Not IsNothing(selectedItem.ParentItem) Then
                lastSelectableItem = CType(selectedItem.ParentItem, NestedHTMLItem).FindLastSelectableTag()
                If Not IsNothing(lastSelectableItem) Then
                    'If last selectable tag is the same as the current item and it's genitem, then change the selectableitem to be
                    'the last selectable tag of the row we're currently in.
                    If lastSelectableItem Is selectedItem AndAlso lastSelectableItem.TagName.StartsWith("GEN:") Then
                        Dim nearestRow As NestedHTMLItem = lastSelectableItem.FindNearestRow
                        If Not IsNothing(nearestRow) Then
                            ' For a row of 4 columns this asks for index 3; a row that reports no
                            ' columns gives -1, which is raised to 0.
                            Dim lastColumnIndex As Integer = nearestRow.GetNumberOfColumns - 1
                            If lastColumnIndex < 0 Then lastColumnIndex = 0
                            nearestRow.FindColumnByIndex(lastColumnIndex, lastSelectableItem, False)

                        End If
                    End If

                    If (Not IsNothing(lastSelectableItem)) Then
                        If preserveSelection = False Then
                            DeselectAll()

                        End If

                        lastSelectableItem.Selected = True
                        Me.MostRecentlySelectedItem = lastSelectableItem

                        If lastSelectableItem.IsAPanel Then
                            _scrollIntoView = True
                            _scrollIntoViewFlag = True
                        End If

                        Render(True)
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
            Return False
        Catch e As Exception
            HandleException(e)
            Return False
        Finally
        End Try

    End Function

#End Region

#Region "Add Panel Methods"

    ''' <summary>
    ''' Returns the GEN:FIELDVALUE tag that comes last in LookupList order among those whose nearest
    ''' table is the record's primary table. Returns Nothing when that table cannot be found or no
    ''' tag matches.
    ''' </summary>
    Public Function FindLastFieldValueTagInPanel(ByVal record As RecordInfo) As BaseItem
        Dim genItem As BaseItem
        FindLastFieldValueTagInPanel = Nothing

        Dim nearestTable As NestedHTMLItem = DeterminePrimaryHTMLTableForRecord(record)
        If IsNothing(nearestTable) Then Return Nothing

        Dim lastFieldValue As BaseItem = Nothing
        Dim dynamicTags As ArrayList = LookupList()

        Dim currentItem As BaseItem
        For Each genItem In dynamicTags

            currentItem = genItem
            If currentItem.TagName = "GEN:FIELDVALUE" AndAlso nearestTable Is currentItem.FindNearestTable Then
                lastFieldValue = currentItem
            End If
        Next

        FindLastFieldValueTagInPanel = lastFieldValue

    End Function

    ''' <summary>
    ''' Same pattern as FindLastFieldValueTagInPanel, but measured against the record's filter table
    ''' and matching both field and date filter tags.
    ''' </summary>
    Public Function FindLastFilterTagInPanel(ByVal record As RecordInfo) As BaseItem
        Dim genItem As BaseItem
        FindLastFilterTagInPanel = Nothing

        Dim nearestTable As NestedHTMLItem = DeterminePrimaryFilterHTMLTableForRecord(record)
        If IsNothing(nearestTable) Then Return Nothing

        Dim lastFilter As BaseItem = Nothing
        Dim dynamicTags As ArrayList = LookupList()

        Dim currentItem As BaseItem
        For Each genItem In dynamicTags

            currentItem = genItem
            If currentItem.TagName = "GEN:FIELDFILTER" OrElse _
               currentItem.TagName = "GEN:DATEFILTER" Then
                If nearestTable Is currentItem.FindNearestTable Then
                    lastFilter = currentItem
                End If
            End If
        Next

        FindLastFilterTagInPanel = lastFilter

    End Function


    ''' <summary>
    ''' The primary table only gates the search. Matching is by record panel ID and a SCOPE of
    ''' "CurrentPage", so a matching statistic outside that table still counts.
    ''' </summary>
    Public Function FindLastPageTotalTagInPanel(ByVal record As RecordInfo) As BaseItem
        Dim genItem As BaseItem
        FindLastPageTotalTagInPanel = Nothing

        Dim nearestTable As NestedHTMLItem = DeterminePrimaryHTMLTableForRecord(record)
        If IsNothing(nearestTable) Then Return Nothing

        Dim lastPageTotal As BaseItem = Nothing
        Dim dynamicTags As ArrayList = LookupList()

        Dim currentItem As BaseItem
        Dim genHTMLItem As HTMLItem

        For Each genItem In dynamicTags

            currentItem = genItem
            If currentItem.TagName = "GEN:FIELDSTATISTIC" Then
                genHTMLItem = CType(currentItem, HTMLItem)
                If genHTMLItem.RecordPanelID = record.Item.RecordPanelID AndAlso _
                   genHTMLItem.Attribute("SCOPE") = "CurrentPage" Then
                    lastPageTotal = currentItem
                End If
            End If
        Next

        FindLastPageTotalTagInPanel = lastPageTotal

    End Function

    ''' <summary>
    ''' Identical to FindLastPageTotalTagInPanel except that it matches SCOPE "AllPages", giving the
    ''' last grand-total statistic of the record's panel.
    ''' </summary>
    Public Function FindLastGrandTotalTagInPanel(ByVal record As RecordInfo) As BaseItem
        Dim genItem As BaseItem
        FindLastGrandTotalTagInPanel = Nothing

        Dim nearestTable As NestedHTMLItem = DeterminePrimaryHTMLTableForRecord(record)
        If IsNothing(nearestTable) Then Return Nothing

        Dim dynamicTags As ArrayList = LookupList()

        Dim lastGrandTotal As BaseItem = Nothing

        Dim currentItem As BaseItem
        Dim genHTMLItem As HTMLItem
        For Each genItem In dynamicTags

            currentItem = genItem
            If currentItem.TagName = "GEN:FIELDSTATISTIC" Then
                genHTMLItem = CType(currentItem, HTMLItem)
                If genHTMLItem.RecordPanelID = record.Item.RecordPanelID AndAlso _
                   genHTMLItem.Attribute("SCOPE") = "AllPages" Then
                    lastGrandTotal = currentItem
                End If
            End If
        Next

        FindLastGrandTotalTagInPanel = lastGrandTotal

    End Function


    ''' <summary>
    ''' Unlike the Find-last methods, this returns the first GEN:TEXT tag in LookupList order whose
    ''' label text equals the goal and whose panel ID matches the record. It returns Nothing when
    ''' the primary table is missing.
    ''' </summary>
    Public Function FindGENTextInPanel(ByVal record As RecordInfo, ByVal goalLabelText As String) As BaseItem

        Dim nearestTable As NestedHTMLItem = DeterminePrimaryHTMLTableForRecord(record)
        If IsNothing(nearestTable) Then Exit Function

        Dim genItem As BaseItem
        Dim dynamicTags As ArrayList = LookupList()

        Dim currentItem As BaseItem
        Dim dynamicTextTag As HTMLItem
        Dim labelText As String

        For Each genItem In dynamicTags

            currentItem = genItem
            If currentItem.TagName = "GEN:TEXT" Then
                ' The label text comes from the compositor's passthrough "Text" attribute, looked
                ' up by the tag's NAME. Tags without a name or compositor keep an empty label, so
                ' an empty goal text matches them.
                labelText = ""

                dynamicTextTag = CType(currentItem, HTMLItem)
                Dim name As String = dynamicTextTag.Attribute("NAME")
                If name <> "" Then
                    Dim compositor As Designer.ComponentDefinitions.ComponentAttributeGroup = PagePropertiesPageUtils.GetCompositor(ComponentBinding, name)
                    If (Not IsNothing(compositor)) AndAlso compositor.IsPassthroughAttributePresent("Text", True) Then
                        labelText = compositor.Attributes.GetAttribute("Text")
                    End If
                End If

                If labelText = goalLabelText AndAlso _
                   currentItem.RecordPanelID = record.Item.RecordPanelID Then
                    Return currentItem
                End If
            End If
        Next
        Return Nothing

    End Function

#End Region

    ''' <summary>
    ''' Walks LookupList up to the item whose ID equals currentItem's, remembering the latest
    ''' selectable tag before it with the same tag name. When currentItem is a GEN tag, any GEN tag
    ''' also qualifies. Returns Nothing if currentItem's ID is never reached.
    ''' </summary>
    Private Function FindPreviousSelectableTagWithTagName(ByRef currentItem As BaseItem) As BaseItem
        Dim dynamicTags As ArrayList = LookupList()
        Dim dynamicTagsEnumerator As System.Collections.IEnumerator = dynamicTags.GetEnumerator()
        Dim genItem As BaseItem
        Dim parentRecord As RecordInfo = Nothing
        Dim fieldName As String = ""
        Dim previousSelectableItemWithTagName As BaseItem = Nothing

        While dynamicTagsEnumerator.MoveNext
            genItem = CType(dynamicTagsEnumerator.Current, BaseItem)

            ' The check is by ID, not by reference, so an item with the same ID stops the scan
            ' even if it is a different object.
            If genItem.ID = currentItem.ID Then Return previousSelectableItemWithTagName
            If genItem.IsSelectable Then

                If currentItem.TagName = genItem.TagName Then
                    'we found an item with the same name, so record it
                    previousSelectableItemWithTagName = genItem
                ElseIf (currentItem.TagName.StartsWith("GEN:")) AndAlso (genItem.TagName.StartsWith("GEN:")) Then
                    previousSelectableItemWithTagName = genItem
                End If
            End If
        End While

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the first selectable tag after currentItem in LookupList order that has the same tag
    ''' name, or any GEN tag when currentItem is one. Returns Nothing when currentItem is absent or
    ''' is the last match.
    ''' </summary>
    Private Function FindNextSelectableTagWithTagName(ByRef currentItem As BaseItem) As BaseItem
        Dim dynamicTags As ArrayList = LookupList()
        Dim dynamicTagsEnumerator As System.Collections.IEnumerator = dynamicTags.GetEnumerator()
        Dim genItem As BaseItem
        Dim parentRecord As RecordInfo = Nothing
        Dim fieldName As String = ""

        Dim currentItemFound As Boolean = False
        While dynamicTagsEnumerator.MoveNext
            genItem = CType(dynamicTagsEnumerator.Current, BaseItem)

            If genItem.ID = currentItem.ID Then
                currentItemFound = True
            ElseIf currentItemFound AndAlso genItem.IsSelectable Then
                If currentItem.TagName = genItem.TagName Then
                    Return genItem
                ElseIf genItem.IsSelectable AndAlso (currentItem.TagName.StartsWith("GEN:")) AndAlso (genItem.TagName.StartsWith("GEN:")) Then
                    Return genItem
                End If
            End If


        End While
        Return Nothing
    End Function

End Class
End Namespace
