Namespace DesignerUI

    Partial Friend Class ButtonActionDialog

        ''' <summary>
        ''' The text picked for the button in ButtonTextPicker.
        ''' </summary>
        Friend ButtonTextValue As String = ""

        ''' <summary>
        ''' The command the checked action radio button stands for; "" while none is checked. With
        ''' Pagination checked, the command is that of the checked page radio button.
        ''' </summary>
        Friend ReadOnly Property SelectedCommand() As String
            Get
                ' The page radio buttons are tested in a fixed order and the first checked one
                ' wins. With Pagination checked but no page button checked, the result is "",
                ' although rbtnPagination_Click checks FirstPage whenever none is checked.
                If Me.RbtnPagination.Checked Then
                    If Me.RbtnPaginationFirstPage.Checked Then Return "FirstPage"
                    If Me.RbtnPaginationPreviousPage.Checked Then Return "PreviousPage"
                    If Me.RbtnPaginationNextPage.Checked Then Return "NextPage"
                    If Me.RbtnPaginationLastPage.Checked Then Return "LastPage"
                    If Me.RbtnPaginationPageSize.Checked Then Return "PageSize"
                    Return ""
                End If
                ' Otherwise the first checked button in ActionRadioButtons order gives the
                ' command. RbtnPagination is in that list, but it is unchecked here, so it never
                ' matches.
                Dim rb As RadioButton
                For Each rb In Me.ActionRadioButtons()
                    If rb.Checked Then Return CommandOf(rb)
                Next
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' The after-command actions in the order they run, as listed in LstbxActionAfterCommand.
        ''' </summary>
        Friend ReadOnly Property ActionsAfterCommand() As ArrayList
            Get
                ' A copy of the list box items, so a caller that changes the returned list leaves
                ' the dialog's list as it is.
                Return New ArrayList(Me.LstbxActionAfterCommand.Items)
            End Get
        End Property

        ''' <summary>
        ''' CheckOnly clears this one list and SelectedCommand scans it. An action radio button left
        ''' out of it stays checked when another is clicked and never yields a command.
        ''' </summary>
        Private Function ActionRadioButtons() As RadioButton()
            Return New RadioButton() {Me.RbtnSaveData, Me.RbtnSaveDataTableAndRecord, Me.RbtnRefreshData, Me.RbtnAddRecordToTable, _
                Me.RbtnDeleteRecordFromTable, Me.RbtnDeleteRecord, Me.RbtnExportDataFromTable, Me.RbtnExportDataExcelFromTable, _
                Me.RbtnReportDataFromTable, Me.RbtnWordReportFromTable, Me.RbtnImportData, Me.RbtnResetFilters, Me.RbtnSearch, _
                Me.RbtnUpdatePanels, Me.RbtnExpandCollapseRow, Me.RbtnLogOut, Me.RbtnRedirect, Me.RbtnPagination, Me.RbtnCustom}
        End Function

        ''' <summary>
        ''' Maps by reference, not by text. Two pairs share a command: SaveData and
        ''' SaveDataTableAndRecord give "UpdateData", and DeleteRecordFromTable and DeleteRecord
        ''' give "DeleteRecord". RbtnPagination, or any other button, gives "".
        ''' </summary>
        Private Function CommandOf(ByVal rb As RadioButton) As String
            If rb Is Me.RbtnSaveData OrElse rb Is Me.RbtnSaveDataTableAndRecord Then Return "UpdateData"
            If rb Is Me.RbtnRefreshData Then Return "ResetData"
            If rb Is Me.RbtnAddRecordToTable Then Return "AddRecord"
            If rb Is Me.RbtnDeleteRecordFromTable OrElse rb Is Me.RbtnDeleteRecord Then Return "DeleteRecord"
            If rb Is Me.RbtnExportDataFromTable Then Return "ExportData"
            If rb Is Me.RbtnExportDataExcelFromTable Then Return "ExportDataExcel"
            If rb Is Me.RbtnReportDataFromTable Then Return "ReportData"
            If rb Is Me.RbtnWordReportFromTable Then Return "ExportToWord"
            If rb Is Me.RbtnImportData Then Return "ImportCSV"
            If rb Is Me.RbtnResetFilters Then Return "ResetFilters"
            If rb Is Me.RbtnSearch Then Return "Search"
            If rb Is Me.RbtnUpdatePanels Then Return "UpdatePanels"
            If rb Is Me.RbtnExpandCollapseRow Then Return "ExpandCollapseRow"
            If rb Is Me.RbtnLogOut Then Return "LogOut"
            If rb Is Me.RbtnRedirect Then Return "Redirect"
            If rb Is Me.RbtnCustom Then Return "Custom"
            Return ""
        End Function

        ''' <summary>
        ''' The action radio buttons sit on one panel with the pagination panel beside it, and a
        ''' click must leave the clicked one the only one checked.
        ''' </summary>
        Private Sub CheckOnly(ByVal sender As Object)
            ' A sender that is not a RadioButton leaves every button as it was.
            Dim clicked As RadioButton = TryCast(sender, RadioButton)
            If clicked Is Nothing Then Return
            Dim rb As RadioButton
            ' Only action buttons are cleared. The page radio buttons are not in the list, so the
            ' page choice survives switching to another action and back.
            For Each rb In Me.ActionRadioButtons()
                If rb IsNot clicked Then rb.Checked = False
            Next
            ' Set explicitly so the clicked button ends checked, whatever its state before the
            ' click.
            clicked.Checked = True
        End Sub

        ''' <summary>
        ''' Enables the table and record control lists the clicked command acts on; the custom
        ''' command note shows only for Custom, the page radio buttons only for Pagination.
        ''' </summary>
        Private Sub ShowTargets(ByVal sender As Object, ByVal tableTarget As Boolean, ByVal recordTarget As Boolean)
            ' Runs first, because the Custom and Pagination tests below read the checked state
            ' this call sets.
            Me.CheckOnly(sender)
            ' tableTarget drives Panel2 and recordTarget drives Panel3; each handler below passes
            ' the pair for its command.
            Me.Panel2.Enabled = tableTarget
            Me.Panel3.Enabled = recordTarget
            Me.LblCustomCmdInfo.Visible = Me.RbtnCustom.Checked
            ' Both follow the checked buttons rather than sender, so clicking any other action
            ' hides the note and disables the page buttons.
            Me.PnlPagination.Enabled = Me.RbtnPagination.Checked
        End Sub

        ''' <summary>
        ''' Only the check state changes here; the panels, the custom note and the page buttons keep
        ''' whatever the last ShowTargets call set.
        ''' </summary>
        Private Sub RadioButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.CheckOnly(sender)
        End Sub

        ''' <summary>
        ''' Custom, UpdatePanels, LogOut and Redirect enable neither list.
        ''' </summary>
        Private Sub rbtnCustom_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ShowTargets(sender, False, False)
        End Sub

        Private Sub rbtnUpdatePanels_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ShowTargets(sender, False, False)
        End Sub

        Private Sub rbtnLogOut_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ShowTargets(sender, False, False)
        End Sub

        Private Sub rbtnRedirect_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ShowTargets(sender, False, False)
        End Sub

        ''' <summary>
        ''' SaveData enables neither list, while SaveDataTableAndRecord has the same "UpdateData"
        ''' command and enables both.
        ''' </summary>
        Private Sub rbtnSaveData_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ShowTargets(sender, False, False)
        End Sub

        Private Sub rbtnRefreshData_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ShowTargets(sender, False, False)
        End Sub

        Private Sub rbtnSaveDataTableAndRecord_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ShowTargets(sender, True, True)
        End Sub

        ''' <summary>
        ''' DeleteRecord enables only the record list, whereas DeleteRecordFromTable shares its
        ''' "DeleteRecord" command and enables only the table list.
        ''' </summary>
        Private Sub rbtnDeleteRecord_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ShowTargets(sender, False, True)
        End Sub

        ''' <summary>
        ''' AddRecord, ReportData, ImportCSV, ResetFilters and Search each enable the table list
        ''' alone.
        ''' </summary>
        Private Sub rbtnAddRecordToTable_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ShowTargets(sender, True, False)
        End Sub

        Private Sub rbtnDeleteRecordFromTable_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ShowTargets(sender, True, False)
        End Sub

        Private Sub rbtnReportDataFromTable_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ShowTargets(sender, True, False)
        End Sub

        Private Sub rbtnImportData_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ShowTargets(sender, True, False)
        End Sub

        Private Sub rbtnResetFilters_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ShowTargets(sender, True, False)
        End Sub

        Private Sub rbtnSearch_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ShowTargets(sender, True, False)
        End Sub

        Private Sub rbtnPagination_Click(ByVal sender As Object, ByVal e As EventArgs)
            Me.ShowTargets(sender, True, False)
            ' With no page button checked, FirstPage becomes the default, so SelectedCommand
            ' returns "FirstPage" rather than "". An earlier page choice is kept.
            If Not (Me.RbtnPaginationFirstPage.Checked OrElse Me.RbtnPaginationPreviousPage.Checked OrElse Me.RbtnPaginationNextPage.Checked _
                    OrElse Me.RbtnPaginationLastPage.Checked OrElse Me.RbtnPaginationPageSize.Checked) Then
                Me.RbtnPaginationFirstPage.Checked = True
            End If
        End Sub

        Private Sub ButtonTextPicker_DisplayListValuesChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' Kept in step with every text change of the picker, whether typed or chosen.
            Me.ButtonTextValue = Me.ButtonTextPicker.Text
        End Sub

        ''' <summary>
        ''' Asks for the page to go to; returns "" when the user cancels.
        ''' </summary>
        Private Function PickGoToAction() As String
            ' Any result other than OK gives "", which callers read as a cancel. A picked file
            ' gives "Go to: " followed by the selector's FileName.
            If Me.FileAspxPageSelector.ShowDialog(Me) <> DialogResult.OK Then Return ""
            Return "Go to: " & Me.FileAspxPageSelector.FileName
        End Function

        Private Sub btnAddActionAfterCommand_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim action As String = Me.PickGoToAction()
            If action = "" Then Return
            ' Items.Add returns the new item's index, so the added action becomes the selected one
            ' that Edit and Delete act on.
            Me.LstbxActionAfterCommand.SelectedIndex = Me.LstbxActionAfterCommand.Items.Add(action)
        End Sub

        Private Sub btnEditActionAfterCommand_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim index As Integer = Me.LstbxActionAfterCommand.SelectedIndex
            ' SelectedIndex is -1 with no selection, and the selector is not shown then.
            If index < 0 Then Return
            Dim action As String = Me.PickGoToAction()
            If action = "" Then Return
            ' Replaced in place, so the run order of the actions is kept; a cancelled pick leaves
            ' the old action.
            Me.LstbxActionAfterCommand.Items.Item(index) = action
        End Sub

        Private Sub lstbxActionAfterCommand_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            ' Double-clicking an action edits it, with the same no-selection and cancel rules.
            Me.btnEditActionAfterCommand_Click(sender, e)
        End Sub

        ''' <summary>
        ''' Removes the selected action and selects the one that took its place, or the new last one.
        ''' </summary>
        Private Sub btnDeleteActionAfterCommand_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim index As Integer = Me.LstbxActionAfterCommand.SelectedIndex
            If index < 0 Then Return
            Me.LstbxActionAfterCommand.Items.RemoveAt(index)
            ' Example with three actions: deleting index 0 selects the former second, now at 0.
            ' Deleting index 2 gives Min(2, 1) = 1, the new last. Deleting the only action gives
            ' Min(0, -1) = -1, which leaves nothing selected.
            Me.LstbxActionAfterCommand.SelectedIndex = Math.Min(index, Me.LstbxActionAfterCommand.Items.Count - 1)
        End Sub

        ''' <summary>
        ''' Edit and Delete act on the selected action, so they are enabled only while one is selected.
        ''' </summary>
        Private Sub lstbxActionAfterCommand_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' -1 means nothing is selected, as after the last action is deleted.
            Dim selected As Boolean = Me.LstbxActionAfterCommand.SelectedIndex >= 0
            Me.BtnEditActionAfterCommand.Enabled = selected
            Me.BtnDeleteActionAfterCommand.Enabled = selected
        End Sub

    End Class
End Namespace
