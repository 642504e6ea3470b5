' Presents the application's menu items as a stack of row controls, with an HTML preview of the
' generated menu page, and lets the user reorder, insert, edit, delete and sort them. Each edit is
' applied both to the menu builder owned by the wizard's predefined page manager and to the row
' controls, whose RowIndex values must match positions in the builder's list. After an edit the
' menus are rebuilt and the preview is reloaded. Three private flags coordinate deferred work
' between the button handlers, VisibleChanged and SaveCurrentChanges. Change events for menus,
' page bindings and page layout tell other steps about edits, while change events from other
' senders force this step to reinitialize.
Imports TSWizards
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI.PageBuilder
Imports GalvaVik.DesignerUI.Main

Namespace DesignerUI
Partial Public Class MenuConfigurationStep
    Inherits BaseAppWizardStep

    'Constants that we use. 
    Private Const _refreshMessage As String = "Press the menu refresh button to save and view your menu changes"

    ''' <summary>
    ''' Stores the edit-mode flag, hides the preview browser's header, gives the browser the
    ''' menu-preview context menu and hides the step description label.
    ''' </summary>
    Public Sub New(ByVal isEditMode As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.IsEditMode = isEditMode

        ' Hide the browser control's header.
        Me.userWebBrowserControl.pnlHeader.Visible = False

        ' do not want the users to see the printer, custom, iframe so added that here
        Me.userWebBrowserControl.SetContextMenu(WebBrowserControl.ContextMenuType.MenuPreview)

        Me.lblStepDescription.Visible = False

    End Sub

    ''' <summary>
    ''' Set by the Edit handler so that the next refresh rebuilds the menus with page binding;
    ''' btnRefresh_Click resets it, so only the rebuild that directly follows an edit gets the value
    ''' True.
    ''' </summary>
    Private _bindMenuPages As Boolean = False
    ''' <summary>
    ''' Set by InitializeUI when rows were built while the step was hidden; VisibleChanged consumes
    ''' it on the next show to refresh the preview.
    ''' </summary>
    Private _initializeOnShow As Boolean = False
    ''' <summary>
    ''' Set by Move Up and Move Down and cleared by btnRefresh_Click. While it is True, hiding the
    ''' step or calling SaveCurrentChanges rebuilds the menus and refreshes the preview.
    ''' </summary>
    Private _raiseRefreshEventOnHide As Boolean = False

    ''' <summary>
    ''' Replaces every row control with one new row per entry of menuList, rebuilds the menus and
    ''' reloads the preview. Rows are stacked by adding up their heights: three rows 24 pixels high
    ''' land at y = 0, 24 and 48. The Finally block restores layout and the cursor even if building
    ''' fails.
    ''' </summary>
    Private Sub InitializeUI(ByVal menuList As ArrayList, ByVal bindMenuPages As Boolean)
        Try
            Wizard.Cursor = Cursors.WaitCursor

            ' Set the focus on the content panel
            Me.pnlContent.Focus()

            ' Reset the UI
            Dim oldRows(Me.pnlContent.Controls.Count - 1) As Control
            ' The controls are copied out before Clear so that every old row can be disposed after
            ' it has been detached, without changing the collection while it is being enumerated.
            Me.pnlContent.Controls.CopyTo(oldRows, 0)
            Me.pnlContent.Controls.Clear()
            For Each oldRow As Control In oldRows
                oldRow.Dispose()
            Next

            ' Since there are a variable number of rows, eliminate resize flickering by
            ' suspending the layout.
            Me.pnlContent.SuspendLayout()

            ' Add a row to the big panel for each menu item
            Dim rowTop As Integer = 0
            Dim i As Integer = 0
            Dim menuEntry As MenuProperties
            Dim menuRow As MenuItemRow
            ' Each element is cast to MenuProperties by the typed loop variable, so an element of
            ' any other type throws here.
            For Each menuEntry In menuList
                ' The counter i becomes the row's RowIndex, the same position that the builder's
                ' Update, AddMenuAt and Delete calls use.
                menuRow = New MenuItemRow(menuEntry, i)
                menuRow.Location = New System.Drawing.Point(0, rowTop)

                ' Row events are routed to this step. Clicking a row selects it alone and opens
                ' the edit dialog, and pressing Enter in a row advances the wizard.
                AddHandler menuRow.RowGotSelected, AddressOf Me.RowGotSelected
                AddHandler menuRow.RowGotClicked, AddressOf Me.RowGotClicked
                AddHandler menuRow.GotEnterKey, AddressOf Me.GotEnterKey

                Me.pnlContent.Controls.Add(menuRow)

                rowTop = rowTop + menuRow.Size.Height
                i = i + 1
            Next menuEntry

            ' The menu page must be regenerated before RefreshPreview loads it; BuildMenus reports
            ' its own failures, and its result is ignored here.
            Me.BuildMenus(bindMenuPages)

            ' Update the preview with the initialized menus 
            Me.RefreshPreview()

            ' set Initialize on show
            If Not (Me.Visible) Then
                ' A refresh done while hidden is repeated when the step becomes visible, through
                ' VisibleChanged.
                Me._initializeOnShow = True
            End If
        Finally
            ' Resume the layout now that we are all done modifying it.
            Me.pnlContent.ResumeLayout()

            ' Put the cursor back to normal.
            Wizard.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' On show, performs the refresh deferred by InitializeUI. On hide, performs the rebuild and
    ''' refresh deferred by Move Up or Move Down. Each flag is cleared before acting so that the
    ''' work runs once.
    ''' </summary>
    Public Sub MenuConfigurationStep_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            If (_initializeOnShow) Then
                ' toggle it since we are refreshing the page..
                _initializeOnShow = False
                ' Passing Nothing runs the same path as a click: deferred change events, a menu
                ' rebuild, a preview reload and a disabled Refresh button.
                btnRefresh_Click(Nothing, Nothing)
            End If
        Else
            If (_raiseRefreshEventOnHide) Then
                _raiseRefreshEventOnHide = False

                ' hack to refresh the menu pages.
                BuildMenus(False)
                btnRefresh_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the generated menu page into the browser and picks the layout from the result of
    ''' PagePreview.HTML. On True the preview is docked left beside the row list inside pnlMain; on
    ''' False it is docked at the top of pnlRightSide, above the list.
    ''' </summary>
    Private Sub RefreshPreview()
        ' Hide the main panel while it is rearranged.
        Me.pnlMain.Visible = False

        Const lblStatusBar As String = "Refreshing menu preview..."
        Const strEmpty As String = ""
        With MainForm.Instance
            .objMainStatusBar.Text = lblStatusBar

            Dim appWiz As AppWizard = CType(Me.Wizard, AppWizard)
            Dim manager As PredefinedPageManger = appWiz.PredefinedMgr

            ' Get the menu page path
            Dim menuPath As String = manager.MenuBuilder.MenuDestinationFullPathName
            Dim menuPreviewPath As String = menuPath.Replace(".html", ".preview.html")
            Dim retcode As Boolean = False

            ' Clear the preview content
            Try
                ' Blanking the browser first; any exception is swallowed so that a browser that is
                ' not ready does not stop the refresh.
                userWebBrowserControl.UpdateContent("", True)
            Catch ex As Exception
                ' we might get a timing issue, so don't break the program, in 
                ' case we are ready to bypass.
            End Try

            retcode = PagePreview.HTML(menuPath, Me.userWebBrowserControl, False, False)

            If retcode Then
                ' The preview is placed beside the menu list
                If (Not Me.pnlMain.Controls.IndexOf(Me.pnlGap) >= 0) Then
                    ' Remove the preview and gap components from the right side of the step
                    Me.pnlRightSide.Controls.Remove(Me.pnlGap)
                    Me.pnlRightSide.Controls.Remove(Me.pnlMainPreview)

                    ' add the gap spacer to the main panel
                    Me.pnlMain.Controls.Add(Me.pnlGap)
                    Me.pnlGap.Dock = DockStyle.Left
                    Me.pnlGap.Size = New System.Drawing.Size(10, 500)

                    ' add the preview view to the main panel
                    Me.pnlMain.Controls.Add(Me.pnlMainPreview)
                    Me.pnlMainPreview.Size = New System.Drawing.Size(200, 450)
                    Me.pnlMainPreview.Dock = DockStyle.Left

                    ' Rearrange the docking order for the two new components.
                    Me.pnlMain.Controls.SetChildIndex(Me.pnlGap, 2)
                    Me.pnlMain.Controls.SetChildIndex(Me.pnlMainPreview, 3)
                End If

                ' The button bar's vertical position depends on the layout: y = 40 when the
                ' preview is at the side and y = 124 when it sits above the list.
                Me.pnlButtonBar.Location = New System.Drawing.Point(0, 40)

            Else
                ' The preview is placed above the menu list
                If (Not Me.pnlRightSide.Controls.IndexOf(Me.pnlGap) >= 0) Then
                    ' Remove gap spacer from the main panel.
                    Me.pnlMain.Controls.Remove(Me.pnlGap)

                    ' Remove the preview component from the main panel
                    Me.pnlMain.Controls.Remove(Me.pnlMainPreview)

                    ' add the gap spacer to the right side of this step
                    Me.pnlRightSide.Controls.Add(Me.pnlGap)
                    Me.pnlGap.Dock = DockStyle.Top
                    Me.pnlGap.Size = New System.Drawing.Size(640, 10)

                    ' add the preview view to the right side of this step
                    Me.pnlRightSide.Controls.Add(Me.pnlMainPreview)
                    Me.pnlMainPreview.Dock = DockStyle.Top
                    Me.pnlMainPreview.Size = New System.Drawing.Size(640, 90)

                    ' Rearrange the docking order for the two new components.
                    Me.pnlRightSide.Controls.SetChildIndex(Me.pnlGap, 2)
                    Me.pnlRightSide.Controls.SetChildIndex(Me.pnlMainPreview, 3)
                End If

                Me.pnlButtonBar.Location = New System.Drawing.Point(0, 124)

            End If

            ' The status bar is cleared only if it still shows this method's message, so a message
            ' set by something else in the meantime is kept.
            If (.objMainStatusBar.Text = lblStatusBar) Then
                .objMainStatusBar.Text = strEmpty
            End If
        End With

        ' Show the main panel again.
        Me.pnlMain.Visible = True
    End Sub

    ''' <summary>
    ''' Initializes the step with layout suspended, sets the wizard's next-step hint and enables
    ''' Finish. Any exception is shown in a message box instead of propagating.
    ''' </summary>
    Public Overrides Sub OnShowStep(ByVal e As ShowStepEventArgs)
        Try
            MyBase.OnShowStep(e)
            Me.SuspendLayout()
            Me.Initialize()
            CType(Me.Wizard, AppWizard).lblNextDescription.Text = "Click Next to select the application's start page."
            Me.ResumeLayout(False)

            Wizard.FinishEnabled = True
        Catch ex As Exception
            GalvaVik.Designer.DesignerUtilities2.ShowMessage(Me.Parent, "Application Wizard", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the rows from the builder's current menu list only on the first show or when
    ''' ForceInitialize is set, for example by OnValidateStep. It then marks the step as shown with
    ''' no validation pending. Focus goes to chkDummyForEnter so that Enter reaches
    ''' GenericEnterHandler.
    ''' </summary>
    Public Sub Initialize()
        Try
            Wizard.Cursor = Cursors.WaitCursor

            If (Not Me.IsVisibleOnce OrElse Me.ForceInitialize) Then
                Dim appWiz As AppWizard = CType(Me.Wizard, AppWizard)

                ' Get the schema manager.
                Dim tmpSchemaManager As GalvaVik.Designer.SchemaManagement.SchemaManager = appWiz.SchemaMgr

                Dim tmpPreprocessManager As PredefinedPageManger = appWiz.PredefinedMgr

                Me.InitializeUI(tmpPreprocessManager.MenuBuilder.MenuPropertiesList, True)

                Me.IsVisibleOnce = True
                Me.ShouldValidate = False
                ForceInitialize = False
            End If
            Me.chkDummyForEnter.Focus()
        Catch ex As Exception
            ' Report the failure to the user.
            DesignerUtilities2.ShowMessage(Me.Parent, "Application Wizard", ex.Message)
        Finally
            Wizard.Cursor = Cursors.Default
        End Try
    End Sub

    Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
        ' ShouldValidate is set by MoveMenuRows. Leaving the step then rebuilds the menus, and the
        ' navigation is cancelled if the rebuild fails.
        If (Me.ShouldValidate) Then
            ' Rebuild the menus and cancel the step if that fails.
            e.Cancel = Not Me.BuildMenus(False)
            ' Forces the next Initialize to rebuild the rows from the builder's list, which now
            ' holds the rebuilt menus.
            Me.ForceInitialize = True
            Me.ShouldValidate = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the menus from the selected tables and the application's pages.
    ''' </summary>
    Private Function BuildMenus(Optional ByVal bindMenuPages As Boolean = True) As Boolean
        ' Returns True unless an exception occurs; a failure is shown to the user and reported as
        ' False.
        Dim retVal As Boolean = True

        Try
            Wizard.Cursor = Cursors.WaitCursor

            Const lblStatusBar As String = "Refreshing menu preview..."
            Const strEmpty As String = ""
            With MainForm.Instance
                .objMainStatusBar.Text = lblStatusBar

                Dim appWiz As AppWizard = CType(Me.Wizard, AppWizard)

                ' Get the schema manager.
                Dim tmpSchemaManager As GalvaVik.Designer.SchemaManagement.SchemaManager = appWiz.SchemaMgr

                Dim tmpPreprocessManager As PredefinedPageManger = appWiz.PredefinedMgr
                Dim lTableDefArr() As GalvaVik.Designer.SchemaManagement.XmlTableDefinition = appWiz.GetSelectedTableDefinitions
                ' Menus are created for the tables chosen from the wizard's selected table
                ' definitions, using the current theme and schema. Process then runs the builder
                ' over every page, which requires InitializeMenus to have run first.
                tmpPreprocessManager.InitializeMenus(tmpPreprocessManager.GetTablesToAddMenusFor(lTableDefArr, tmpSchemaManager), _
                                                                    tmpPreprocessManager.ApplicationTheme, _
                                                                    tmpSchemaManager)
                tmpPreprocessManager.MenuBuilder.Process(appWiz.PredefinedMgr.GetAllPages())
                ' A successful rebuild satisfies any pending validation, so OnValidateStep will
                ' not rebuild again.
                Me.ShouldValidate = False
            End With
        Catch ex As Exception
            retVal = False
            GalvaVik.Designer.DesignerUtilities2.ShowMessage(Me.Parent, "Application Wizard", ex.Message)
        Finally
            Wizard.Cursor = Cursors.Default

            ' Clear the status bar message if it is still showing.
            If (Not IsNothing(MainForm.Instance)) Then
                With MainForm.Instance
                    If (.objMainStatusBar.Text = "Refreshing menu preview...") Then
                        .objMainStatusBar.Text = ""
                    End If
                End With
            End If
        End Try

        Return retVal
    End Function

    Protected Overrides Sub SuccessfulProcessingCleanup()
        ' Nothing at this level
    End Sub

#Region "Event Handlers for the UI (Buttons, etc.)"

    ''' <summary>
    ''' Checks overwrite permission first, then asks for confirmation; Cancel leaves the menus
    ''' unchanged.
    ''' </summary>
    Private Sub btnSort_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSort.Click
        If Not Me.CanIRebuildingMenus Then
            Return
        End If

        ' Confirm the sort.
        If (System.Windows.Forms.MessageBox.Show("Sort all of these menus into ascending alphabetical order?", _
                                      "Confirm Menu Sort", _
                                      MessageBoxButtons.OKCancel, _
                                      MessageBoxIcon.Question) = DialogResult.Cancel) Then
            Return
        End If

        Me.SortMenus()
        Me.chkDummyForEnter.Focus()
    End Sub

    ''' <summary>
    ''' Raises deferred change events, clears the pending-on-hide flag, rebuilds the menus (binding
    ''' pages only right after an edit), reloads the preview and disables Refresh until the next
    ''' change.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' RefreshMenu
        Me.RaiseMenuChangedEvent(True)
        Me._raiseRefreshEventOnHide = False

        Me.BuildMenus(Me._bindMenuPages)

        Me.RefreshPreview()

        ' Restore Focus
        Me.chkDummyForEnter.Focus()

        Me.btnRefresh.Enabled = False
        Me._bindMenuPages = False
    End Sub

    ''' <summary>
    ''' Moves every selected row up one place in two passes: the builder is updated first, then the
    ''' row contents are swapped. Rows at index 0 are skipped.
    ''' </summary>
    Private Sub btnMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        ' Restore Focus
        Me.chkDummyForEnter.Focus()

        If Not Me.CanIRebuildingMenus Then
            Return
        End If

        ' Selected rows come back in panel order, from top to bottom, so the upward moves run from
        ' the top down.
        Dim props() As MenuItemRow = Me.GetSelectedMenuRows
        Dim refRow As MenuItemRow = Me.GetSelectedMenuRow
        If refRow Is Nothing Then
            Return
        End If

        ' If the first selected row is already at the top, the whole move is abandoned rather than
        ' moving only part of the selection.
        If refRow.RowIndex = 0 Then
            Return
        End If

        ' These are used for updating actual page layouts to reflect the switch..
        Dim appWiz As AppWizard = CType(Me.Wizard, AppWizard)

        Dim predef As GalvaVik.Designer.PredefinedPageManger = appWiz.PredefinedMgr

        Me.SuspendLayout()
        Me.pnlContent.SuspendLayout()

        ' Example with rows 2 and 3 selected: the builder moves entry 2 to 1 and then entry 3 to
        ' 2. MoveMenuRows swaps contents rather than controls, so each control keeps its RowIndex
        ' for the second pass.
        For Each refRow In props
            If refRow.RowIndex <> 0 Then
                predef.MenuBuilder.Update(PredefinedMenuBuilder.Actions.Up, refRow.RowIndex)
            End If
        Next refRow

        For Each refRow In props
            If refRow.RowIndex <> 0 Then
                Me.MoveMenuRows(refRow.RowIndex, refRow.RowIndex - 1)
                Me.pnlContent.ScrollControlIntoView(refRow)
            End If
        Next refRow

        Me.pnlContent.ResumeLayout()
        Me.ResumeLayout(True)

        ' Before we raise the event to refresh the menus, alert the user that they can change stuff
        MainForm.Instance.objMainStatusBar.Text = _refreshMessage
        ' The rebuild is deferred: hiding the step or SaveCurrentChanges will perform it unless
        ' Refresh is pressed first.
        Me._raiseRefreshEventOnHide = True
        Me.RaiseMenuChangedEvent(True)

        Me.btnRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Moves every selected row down one place. It iterates from the last selection to the first so
    ''' that the lower items make room before the upper ones move.
    ''' </summary>
    Private Sub btnMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        ' Restore Focus
        Me.chkDummyForEnter.Focus()

        If Not Me.CanIRebuildingMenus Then
            Return
        End If

        Dim props() As MenuItemRow = Me.GetSelectedMenuRows
        Dim refRow As MenuItemRow = Me.GetSelectedMenuRow
        If refRow Is Nothing Then
            Return
        End If

        ' refRow is not Nothing here, so props has at least one element. The move is abandoned
        ' when the last selected row is the bottom row; for example, index 4 in a list of 5 rows
        ' gives 4 + 1 >= 5.
        If props(props.Length - 1).RowIndex + 1 >= Me.pnlContent.Controls.Count Then
            Return
        End If


        ' These are used for updating actual page layouts to reflect the switch..
        Dim appWiz As AppWizard = CType(Me.Wizard, AppWizard)

        Dim predef As GalvaVik.Designer.PredefinedPageManger = appWiz.PredefinedMgr

        Me.SuspendLayout()
        Me.pnlContent.SuspendLayout()


        Dim i As Integer = 0
        ' Example with 5 rows and rows 1 and 2 selected: entry 2 moves to 3 first, then entry 1
        ' moves to 2, in both the builder and the panel.
        For i = (props.Length - 1) To 0 Step -1
            refRow = props(i)
            If props(props.Length - 1).RowIndex + 1 < Me.pnlContent.Controls.Count Then
                predef.MenuBuilder.Update(PredefinedMenuBuilder.Actions.Down, refRow.RowIndex)
            End If
        Next
        For i = (props.Length - 1) To 0 Step -1
            refRow = props(i)
            If props(props.Length - 1).RowIndex + 1 < Me.pnlContent.Controls.Count Then
                Me.MoveMenuRows(refRow.RowIndex, refRow.RowIndex + 1)

                Me.pnlContent.ScrollControlIntoView(refRow)
            End If
        Next i

        Me.pnlContent.ResumeLayout()
        Me.ResumeLayout(True)

        ' Before we raise the event to refresh the menus, alert the user that they can change stuff
        MainForm.Instance.objMainStatusBar.Text = _refreshMessage
        Me._raiseRefreshEventOnHide = True
        Me.RaiseMenuChangedEvent(True)

        Me.btnRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Deletes every selected row after a confirmation. The confirmation text warns when the start
    ''' page name contains the first selected item's redirect URL, compared in upper case with "../"
    ''' and "..\" removed.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        If Not Me.CanIRebuildingMenus Then
            Return
        End If

        Dim selectedMenuItemRow As MenuItemRow = Me.GetSelectedMenuRow
        If (selectedMenuItemRow Is Nothing) Then
            Return
        End If

        ' Rows whose RowIndex is outside 0 to Count-1 are left alone, which keeps the list lookup
        ' below in range.
        If (selectedMenuItemRow.RowIndex < Me.pnlContent.Controls.Count) Then
            If (selectedMenuItemRow.RowIndex < 0) Then
                Return
            End If

            Dim appWiz As AppWizard = CType(Me.Wizard, AppWizard)
            Dim predef As PredefinedPageManger = appWiz.PredefinedMgr
            Dim menuProps As MenuProperties = CType(predef.MenuBuilder.MenuPropertiesList(selectedMenuItemRow.RowIndex), MenuProperties)

            Dim queryURL As String = BaseClasses.Utils.StringUtils.InvariantUCase(menuProps.RedirectURL).Replace("../", "").Replace("..\", "")
            Dim endStartPage As String = BaseClasses.Utils.StringUtils.InvariantUCase(ApplicationFunctions.GetStartPage())
            Dim queryMessage As String = "Delete the selected menu items?"
            If (endStartPage.IndexOf(queryURL) >= 0) Then
                queryMessage = queryMessage + " (One of these menu items refers to the start page.)"
            End If

            ' If the confirmation fails s/he is giving up on the delete.
            If Not DesignerUtilities2.ConfirmAction(Me.Parent, "Confirm Menu Item Deletion", queryMessage) Then
                Return
            End If

            With MainForm.Instance
                .objMainStatusBar.Text = "Deleting menu items..."

                Me.SuspendLayout()

                ' Remove the selected menu items one at a time
                While Not selectedMenuItemRow Is Nothing
                    Dim deleteRow As MenuItemRow

                    Dim row As MenuItemRow
                    For Each row In Me.pnlContent.Controls
                        If (row.RowIndex = selectedMenuItemRow.RowIndex) Then
                            deleteRow = row
                        ElseIf (row.RowIndex > selectedMenuItemRow.RowIndex) Then

                            ' Shift the rows below up by one
                            row.RowIndex = row.RowIndex - 1
                            row.Location = New System.Drawing.Point(row.Location.X, row.Location.Y - row.Size.Height)
                        End If
                    Next row

                    ' Remove the selected row
                    If Not (deleteRow Is Nothing) Then
                        ' The builder entry is deleted at the same index before the control is
                        ' removed, which keeps the builder list and the RowIndex values aligned.
                        predef.MenuBuilder.Update(PredefinedMenuBuilder.Actions.Delete, selectedMenuItemRow.RowIndex)
                        Me.pnlContent.Controls.Remove(deleteRow)
                    End If

                    selectedMenuItemRow = Me.GetSelectedMenuRow
                End While

                Me.ResumeLayout()

                ' The refresh rebuilds the menus and the preview from the shortened builder list.
                Me.btnRefresh_Click(Nothing, Nothing)

                Me.RaiseMenuChangedEvent(True)

                .objMainStatusBar.Text = ""

                ' Restore Focus
                Me.chkDummyForEnter.Focus()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Opens MenuItemForm on the first selected row's properties. On OK, the row is redrawn with
    ''' the dialog's properties and the menus are rebuilt with page binding through _bindMenuPages.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEdit.Click
        If Not Me.CanIRebuildingMenus Then
            Return
        End If

        Dim selectedMenuItemRow As MenuItemRow = Me.GetSelectedMenuRow()

        Dim appWiz As AppWizard = CType(Me.Wizard, AppWizard)
        Dim predef As PredefinedPageManger = appWiz.PredefinedMgr

        If (Not selectedMenuItemRow Is Nothing) Then
            Dim editDialog As New MenuItemForm(selectedMenuItemRow.MenuProps, Nothing)
            Dim previousMenuText As String = selectedMenuItemRow.MenuProps.MenuText
            If (editDialog.ShowDialog(Me) = DialogResult.OK) Then
                selectedMenuItemRow.InitializeUI(editDialog.MenuProps)
                Me.pnlContent.ScrollControlIntoView(selectedMenuItemRow)
                With MainForm.Instance
                    ' Before we raise the event to refresh the menus, alert the user that they can change stuff
                    .objMainStatusBar.Text = _refreshMessage
                End With
                Me._bindMenuPages = True
                Me.btnRefresh_Click(Nothing, Nothing)

                Me.RaiseMenuChangedEvent(True)
            End If
        End If

        ' Restore Focus
        Me.chkDummyForEnter.Focus()
    End Sub

    ''' <summary>
    ''' Inserts a new menu item, entered in MenuItemForm, at the first selected row's position. If
    ''' the panel has no rows, the item becomes the first row instead.
    ''' </summary>
    Private Sub btnInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        If Not Me.CanIRebuildingMenus Then
            Return
        End If

        ' Find the first selected menu item.
        Dim selectedMenuItemRow As MenuItemRow
        For Each selectedMenuItemRow In Me.pnlContent.Controls
            If selectedMenuItemRow.Selected Then
                Exit For
            End If
        Next

        Dim appWiz As AppWizard = CType(Me.Wizard, AppWizard)
        Dim predef As PredefinedPageManger = appWiz.PredefinedMgr
        Dim menuBuilder As PredefinedMenuBuilder = predef.MenuBuilder

        Dim editDialog As New MenuItemForm(Nothing, Nothing)
        If (editDialog.ShowDialog(Me) = DialogResult.OK) Then

            If (Not selectedMenuItemRow Is Nothing) Then
                ' The SortedList is keyed by RowIndex, so the rows at or after the insertion point
                ' are visited in ascending order, whatever their order in the panel.
                Dim tempSortedList As System.Collections.SortedList = New System.Collections.SortedList(50)
                Dim row As MenuItemRow
                For Each row In Me.pnlContent.Controls
                    If (row.RowIndex >= selectedMenuItemRow.RowIndex) Then
                        tempSortedList.Add(row.RowIndex, row)
                    End If
                Next

                ' insert the new menu in before the first selected one and push everything else down.
                Dim tempSpot As New MenuItemRow(row.MenuProps, row.RowIndex + 1)
                tempSpot.Location = New System.Drawing.Point(row.Location.X, row.Location.Y + row.Size.Height)
                AddHandler tempSpot.RowGotSelected, AddressOf Me.RowGotSelected
                AddHandler tempSpot.RowGotClicked, AddressOf Me.RowGotClicked
                Me.pnlContent.Controls.Add(tempSpot)

                ' Copy in the old values.
                Dim newValues As MenuProperties = editDialog.MenuProps
                Dim oldValues As MenuProperties
                Dim tempRow As MenuItemRow
                ' Contents shift down by one: each row takes the previous one's properties,
                ' starting with the new entry. Example with rows 0 to 3 and row 2 selected: row 2
                ' gets the new item, row 3 gets the old row 2, and the new row 4 already holds the
                ' old row 3.
                For Each tempRow In tempSortedList.Values
                    oldValues = tempRow.MenuProps
                    tempRow.InitializeUI(newValues)
                    newValues = oldValues
                Next
                ' The builder gets the same insertion at the same index, which keeps it aligned
                ' with the panel.
                menuBuilder.AddMenuAt(selectedMenuItemRow.RowIndex, editDialog.MenuProps)
            Else
                ' With an empty panel, the new row is placed at the origin as index 0 and
                ' selected, and the builder appends the entry.
                Dim tempSpot As New MenuItemRow(editDialog.MenuProps, 0)
                tempSpot.Location = New System.Drawing.Point(0, 0)
                tempSpot.Selected = True
                AddHandler tempSpot.RowGotSelected, AddressOf Me.RowGotSelected
                AddHandler tempSpot.RowGotClicked, AddressOf Me.RowGotClicked
                Me.pnlContent.Controls.Add(tempSpot)
                menuBuilder.AddMenu(editDialog.MenuProps)
            End If

            Me.pnlContent.ScrollControlIntoView(selectedMenuItemRow)

            Me.btnRefresh_Click(Nothing, Nothing)

            Me.RaiseMenuChangedEvent(True)
        End If

        ' Restore Focus
        Me.chkDummyForEnter.Focus()
    End Sub

#End Region

#Region "Row (MenuItemRow) Event Handlers"
    Private Sub RowGotSelected(ByVal row As MenuItemRow)
        ' We really have nothing to do here.
    End Sub

    ''' <summary>
    ''' Makes the clicked row the only selected one, by comparing RowIndex values, and then opens
    ''' the edit dialog on it.
    ''' </summary>
    Private Sub RowGotClicked(ByVal row As MenuItemRow)
        ' Uncheck any other checked ones.
        Dim tempRow As MenuItemRow
        For Each tempRow In Me.pnlContent.Controls
            tempRow.Selected = (tempRow.RowIndex = row.RowIndex)
        Next

        ' Edit the clicked row.
        Me.btnEdit_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Enter inside a row advances the wizard, the same as GenericEnterHandler does.
    ''' </summary>
    Private Sub GotEnterKey(ByVal selectedRow As MenuItemRow)
        Me.OnNext()
    End Sub
#End Region

#Region "Retrieving the Selected Menu Items"
    ' Get the first checked row in the panel control
    Private Function GetSelectedMenuRow() As MenuItemRow
        ' Rows are scanned in Controls order; Nothing is returned when no row is selected.
        Dim retVal As MenuItemRow = Nothing

        Dim row As MenuItemRow
        For Each row In Me.pnlContent.Controls
            If row.Selected Then
                retVal = row
                Exit For
            End If
        Next

        Return retVal
    End Function

    ' Get all the checked rows in the panel control
    Private Function GetSelectedMenuRows() As MenuItemRow()
        Dim menuRows As ArrayList = New ArrayList

        Dim row As MenuItemRow
        For Each row In Me.pnlContent.Controls
            If row.Selected Then
                menuRows.Add(row)
            End If
        Next

        ' The typed ToArray gives a MenuItemRow array, which is empty when nothing is selected.
        Return CType(menuRows.ToArray(GetType(MenuItemRow)), MenuItemRow())
    End Function
#End Region

    ''' <summary>
    ''' Sorts the entries in the builder and then rebuilds all rows from the sorted list. Change
    ''' events are raised immediately, not deferred. Failures are shown with a prefix, and the
    ''' cursor is reset either way.
    ''' </summary>
    Private Sub SortMenus()
        Try
            Wizard.Cursor = Cursors.WaitCursor

            With MainForm.Instance
                .objMainStatusBar.Text = "Sorting menu items..."

                Dim appWiz As AppWizard = CType(Me.Wizard, AppWizard)
                Dim predef As PredefinedPageManger = appWiz.PredefinedMgr

                ' Sort them.
                predef.MenuBuilder.Sort()
                Me.InitializeUI(predef.MenuBuilder.MenuPropertiesList, True)

                Me.RaiseMenuChangedEvent(False)

                .objMainStatusBar.Text = ""
                Wizard.Cursor = Cursors.Default
            End With
        Catch ex As Exception
            DesignerUtilities2.ShowMessage(Me.Parent, "Application Wizard", "Failed to sort menus. " & ex.Message)
        Finally
            Wizard.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the contents of the two rows with the given indices instead of moving the controls, so
    ''' each control keeps its position and RowIndex. Nothing happens if either row is missing.
    ''' </summary>
    Private Sub MoveMenuRows(ByVal rowIndexToMove As Integer, ByVal rowIndexToMoveTo As Integer)
        ' Get the rows in question.
        Dim fromRow As MenuItemRow = Nothing
        Dim toRow As MenuItemRow = Nothing

        Dim row As MenuItemRow
        For Each row In Me.pnlContent.Controls
            If row.RowIndex = rowIndexToMove Then
                fromRow = row
            ElseIf row.RowIndex = rowIndexToMoveTo Then
                toRow = row
            End If

            ' Stop looking for the values if we have them.
            If Not (fromRow Is Nothing) AndAlso Not (toRow Is Nothing) Then
                Exit For
            End If
        Next


        ' Copy in the old values.
        If Not (fromRow Is Nothing) Then
            If (toRow Is Nothing) Then
                Return
            End If

            Dim oldValues As MenuProperties = fromRow.MenuProps

            ' need to save selected props into due to the fact they get initialized
            Dim fromSelection As Boolean = fromRow.Selected
            Dim toSelection As Boolean = toRow.Selected

            fromRow.InitializeUI(toRow.MenuProps)
            toRow.InitializeUI(oldValues)

            ' Now set the selections
            fromRow.Selected = toSelection
            toRow.Selected = fromSelection
            ' Marks the step for validation, so that leaving it rebuilds the menus through
            ' OnValidateStep.
            Me.ShouldValidate = True
        End If
    End Sub


    ' Clear the status bar when leaving this step.
    Protected Overrides Sub OnBack()
        MainForm.Instance.objMainStatusBar.Text = ""
        MyBase.OnBack()
    End Sub

    Protected Overrides Sub OnNext()
        ' Clears the status bar before moving to the next step, as OnBack does.
        MainForm.Instance.objMainStatusBar.Text = ""
        MyBase.OnNext()
    End Sub

    ''' <summary>
    ''' Announces a change to menus, page bindings and page layout; defer is passed through for each
    ''' of the three events.
    ''' </summary>
    Private Sub RaiseMenuChangedEvent(ByVal defer As Boolean)
        RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.Menu, EntityChangeEventArgs.EntityAction.Changed, "", defer)
        RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.PageBindings, EntityChangeEventArgs.EntityAction.Changed, "", defer)
        RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.PageLayout, EntityChangeEventArgs.EntityAction.Changed, "", defer)
    End Sub

    ''' <summary>
    ''' Decides whether a change event from another sender forces this step to reinitialize; events
    ''' raised by this step are ignored. All and Culture always ask the wizard to refresh the menu
    ''' builder. Menu, start page, binding, layout and theme changes do the same unless the action
    ''' is Selected, yet they still force reinitialization. Any other type returns False.
    ''' </summary>
    Protected Overrides Function ShouldEntityChangeForceReinitalize(ByVal sender As Object, ByVal e As EntityChangeEventArgs) As Boolean
        If sender IsNot Me Then
            Dim appWiz As AppWizard = CType(Me.Wizard, AppWizard)
            Select Case e.Type
                Case EntityChangeEventArgs.EntityType.All, _
                     EntityChangeEventArgs.EntityType.Culture
                    appWiz.ShouldRefreshMenuBuilder = True
                    Return True
                Case EntityChangeEventArgs.EntityType.Menu, _
                     EntityChangeEventArgs.EntityType.StartPage, _
                     EntityChangeEventArgs.EntityType.PageBindings, _
                     EntityChangeEventArgs.EntityType.PageLayout, _
                     EntityChangeEventArgs.EntityType.Theme

                    If (e.Action <> EntityChangeEventArgs.EntityAction.Selected) Then
                        appWiz.ShouldRefreshMenuBuilder = True
                    End If
                    Return True
            End Select
        End If

        Return False
    End Function

    ''' <summary>
    ''' Guards each editing handler. When the builder reports read-only, the user is asked whether
    ''' to overwrite; Yes sets OverwriteReadonly and allows the edit, No cancels it.
    ''' </summary>
    Private Function CanIRebuildingMenus() As Boolean
        Dim appWiz As AppWizard = CType(Me.Wizard, AppWizard)
        If (appWiz.PredefinedMgr.MenuBuilder.IsReadonly) Then
            ' Ask permission to overwrite.
            Const cntFSC As String = "The menu layout file has been modified externally since the last time it was created by the Menu step of the Application Wizard."
            If (DesignerUtilities2.ConfirmAction(Me.Parent, "Overwrite Menus", cntFSC & ControlChars.NewLine & ControlChars.NewLine & "Are you sure you want to overwrite the menu layout file and lose any changes you might have made?")) Then
                appWiz.PredefinedMgr.MenuBuilder.OverwriteReadonly = True
            Else
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Enter on any of the listed controls advances the wizard; Handled stops other processing of
    ''' the key.
    ''' </summary>
    Public Sub GenericEnterHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles pnlContent.KeyDown, userWebBrowserControl.KeyDown, pnlHeader.KeyDown, lblPageName.KeyDown, pnlMain.KeyDown, pnlRowSelection.KeyDown, lblMenuName.KeyDown, pnlTop.KeyDown, lblDescription.KeyDown, pnlRightSide.KeyDown, Me.KeyDown, btnRefresh.KeyDown, pnlMainPreview.KeyDown, btnMoveUp.KeyDown, btnMoveDown.KeyDown, btnInsert.KeyDown, btnEdit.KeyDown, btnDelete.KeyDown, pnlButtonBar.KeyDown, pnlButtonBarContainer.KeyDown, btnSort.KeyDown, lblPreview.KeyDown, pnlGap.KeyDown, chkDummyForEnter.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            Me.OnNext()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Performs any rebuild deferred by Move Up or Move Down (btnRefresh_Click clears the flag) and
    ''' then raises change events immediately.
    ''' </summary>
    Public Overrides Sub SaveCurrentChanges()
        If (Me._raiseRefreshEventOnHide) Then
            Me.btnRefresh_Click(Nothing, Nothing)
            Me.RaiseMenuChangedEvent(False)
        End If
    End Sub
End Class

End Namespace
