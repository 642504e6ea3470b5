' Shows the available page styles as a grid of selectable tiles in pnlThemes, lets the user pick
' one with the mouse or keyboard, and applies the choice when the wizard validates the step.
' OnShowStep calls Initialize, which rebuilds the tiles from
' DesignTemplateHelper.GetAvailableThemes, wires each tile's events, and then calls MyBase_Resize
' to lay them out in columns. The column count is kept in _currentNumberOfColumns, which the arrow
' and page key handlers use as the size of one row step. Changing the selection sets
' ShouldValidate, so OnValidateStep runs ProcessThemeChange and SuccessfulProcessingCleanup only
' after a real change. SuccessfulProcessingCleanup saves SelectedTheme and raises change events
' when it differs from _initialTheme.
Imports System.Web.UI.Design
Imports System.Data.OleDb

Imports GalvaVik.Designer

Namespace DesignerUI
Partial Public Class PageStyleStep

    ''' <summary>
    ''' Names the neighbouring steps the wizard moves to, and takes the description panel out of
    ''' Controls so it is never shown on this step.
    ''' </summary>
    Public Sub New(ByVal isEditMode As Boolean)
        ' This call is required by the Win Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        '
        Me.IsEditMode = isEditMode
        Me.NextStep = "Step3"
        Me.PreviousStep = "Step1"

        'This step description does not fit well for this step, it is not going to be displayed if there is another way.
        Me.Controls.Remove(pnlStepDescription)
    End Sub

    ''' <summary>
    ''' The base call runs before Initialize. Any exception is shown as a message box instead of
    ''' escaping, so the step still appears when its setup fails.
    ''' </summary>
    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        Try
            MyBase.OnShowStep(e)
            Initialize()
        Catch ex As Exception
            Designer.DesignerUtilities2.ShowMessage(Wizard.Parent, "Application Wizard", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Looks for the first selected tile, then moves focus up to the parent form and back down to
    ''' that tile, and finally scrolls the tile into view. Nothing happens when the step has no
    ''' parent form yet or when no tile is selected. The cast treats every control in pnlThemes as a
    ''' PageStyleItem, which holds because Initialize adds only tiles to the panel.
    ''' </summary>
    Private Sub RestoreFocus(ByVal sender As Object, ByVal e As EventArgs)
        If IsNothing(ParentForm) Then Exit Sub
        Dim i As Integer = 0

        Dim pbTheme As PageStyleItem
        For i = 0 To pnlThemes.Controls.Count - 1
            pbTheme = CType(pnlThemes.Controls(i), PageStyleItem)
            If CType(pnlThemes.Controls(i), PageStyleItem).Selected Then

                'move the focus out of the wizard and back into the wizard
                'to make the sure the theme panel gets the focus correctly
                ParentForm.Focus()
                Me.Focus()
                Me.ActiveControl = pnlThemes
                pnlThemes.Focus()
                pbTheme.Focus()

                'move the focus out of the wizard and back into the wizard
                'to make the sure the theme panel gets the focus correctly
                ParentForm.Focus()
                Me.Focus()
                Me.ActiveControl = pnlThemes
                pnlThemes.Focus()
                pbTheme.Focus()

                ' Scrolling comes after the focus moves so that the selected tile ends up visible
                ' in the panel.
                pnlThemes.ScrollControlIntoView(pbTheme)
                Exit For
            End If
        Next
    End Sub

    'Dynamically reflects the contents of the predefined layout directory.
    Private Function Initialize() As Boolean
        ' Returns False only when an exception is caught. The tile rebuild runs only on the first
        ' display or when ForceInitialize is set, and only while the step is visible. The Finish
        ' button, the next-step text, the resize pass and the scroll to the selection run on every
        ' call.
        Dim result As Boolean = True
        Try
            Dim currentWizard As AppWizard
            Dim selectedItem As PageStyleItem = Nothing

            ' The wait cursor is always reset in the Finally block, including when the rebuild
            ' fails.
            Me.Wizard.Cursor = Cursors.WaitCursor
            SuspendLayout()
            If (Not Me.IsVisibleOnce OrElse Me.ForceInitialize) AndAlso Me.Visible Then
                'Dispose the existing page style items, before removing them from pnlThemes
                Dim oldItems(pnlThemes.Controls.Count - 1) As Control
                pnlThemes.Controls.CopyTo(oldItems, 0)
                For Each c As Control In oldItems
                    If TypeOf c Is PageStyleItem Then
                        Dim psi As PageStyleItem = CType(c, PageStyleItem)
                        RemoveHandler psi.StyleSelected, AddressOf pbTheme_Click
                        RemoveHandler psi.StyleSelectedAndDoubleClicked, AddressOf pbTheme_DoubleClick
                        RemoveHandler psi.PageDownKey, AddressOf HandlePageDownKey
                        RemoveHandler psi.PageUpKey, AddressOf HandlePageUpKey
                        RemoveHandler psi.MoveDownKey, AddressOf HandleMoveDownKey
                        RemoveHandler psi.MoveUpKey, AddressOf HandleMoveUpKey
                        RemoveHandler psi.MoveRightKey, AddressOf HandleMoveRightKey
                        RemoveHandler psi.MoveLeftKey, AddressOf HandleMoveLeftKey
                        RemoveHandler psi.HomeKey, AddressOf HandleHome
                        RemoveHandler psi.EndKey, AddressOf HandleEnd
                        RemoveHandler psi.GenericKey, AddressOf HandleGenericKey
                        psi.Dispose()
                    End If
                Next
                pnlThemes.Controls.Clear()

                Dim selectedTh As String = ""
                ' This runs after Controls.Clear, so no item is selected yet and the saved setting
                ' (or the first available theme) decides. A choice that was never validated is
                ' dropped here.
                selectedTh = SelectedTheme
                _initialTheme = SelectedTheme
                ' The Checked flag of each returned entry becomes the Selected state of its tile,
                ' so this call decides which tile starts out selected.
                Dim allThemes() As Designer.ThemeProperties = DesignTemplateHelper.GetAvailableThemes(selectedTh)

                Dim x0 As Integer = pnlThemes.Location.X
                Dim y0 As Integer = 3
                Dim pageStyleItemWidth As Integer = 0
                Dim pageStyleItemHeight As Integer = 0
                Dim counter As Integer = 0
                Dim columns As Integer = 2
                ' Tile locations inside a scrolled panel are relative to the current scroll
                ' offset. Resetting the scroll to the origin first makes the computed positions
                ' absolute.
                pnlThemes.AutoScrollPosition = New Point(0, 0)
                For Each theme As Designer.ThemeProperties In allThemes
                    Dim pbTheme As New PageStyleItem
                    ' The number of tiles per row is the usable panel width, less 10 pixels and
                    ' the left offset, divided by the tile width and truncated. For example, with
                    ' a width of 500, x0 = 12 and tiles 150 wide, 478 / 150 = 3.18, which gives 3
                    ' columns.
                    columns = CInt(Decimal.Truncate(New Decimal((pnlThemes.Width - 10 - x0) / pbTheme.Width)))

                    If columns = 0 Then
                        'Horizontal scroll wheel is not present on the Panel
                        columns = 1
                    End If

                    pbTheme.ThemeName = theme.ThemeName
                    pbTheme.ThemeImage = theme.ThemeImageURL
                    pbTheme.Selected = theme.Checked

                    AddHandler pbTheme.StyleSelected, AddressOf pbTheme_Click
                    AddHandler pbTheme.StyleSelectedAndDoubleClicked, AddressOf pbTheme_DoubleClick
                    AddHandler pbTheme.PageDownKey, AddressOf HandlePageDownKey
                    AddHandler pbTheme.PageUpKey, AddressOf HandlePageUpKey
                    AddHandler pbTheme.MoveDownKey, AddressOf HandleMoveDownKey
                    AddHandler pbTheme.MoveUpKey, AddressOf HandleMoveUpKey
                    AddHandler pbTheme.MoveRightKey, AddressOf HandleMoveRightKey
                    AddHandler pbTheme.MoveLeftKey, AddressOf HandleMoveLeftKey
                    AddHandler pbTheme.HomeKey, AddressOf HandleHome
                    AddHandler pbTheme.EndKey, AddressOf HandleEnd
                    AddHandler pbTheme.GenericKey, AddressOf HandleGenericKey


                    'position the theme picture box accordingly
                    If counter Mod columns = 0 Then
                        ' Every columns-th tile starts a new row, and each row after the first
                        ' moves y0 down by one tile height. With 3 columns and tiles 150 × 100,
                        ' tiles 0 to 2 sit at y = 3, tile 3 starts the next row at y = 103, and
                        ' tile 4 goes to x0 + 150 + 1.
                        If counter > 0 Then
                            y0 += pbTheme.Height
                        End If
                        pbTheme.Location = New Point(pnlThemes.Location.X, y0)
                    Else
                        ' Puts a pixel of space between each picture box, to be able to see when proceding to next line
                        pbTheme.Location = New Point(x0 + (pbTheme.Size.Width * (counter Mod columns)) + 1, y0)
                    End If

                    pnlThemes.Controls.Add(pbTheme)
                    'increment the total picture boxes counter
                    counter += 1

                    'get the dimensions of the last picture box, assumes all picture boxes are the same 
                    pageStyleItemWidth = pbTheme.Size.Width
                    ' The last assignment in the loop leaves these values describing the bottom
                    ' row, based on the last tile's size.
                    pageStyleItemHeight = y0 + pbTheme.Size.Height

                    'find the selected style and later move the window to show it properly
                    If pbTheme.Selected = True Then
                        ' When several tiles are checked, the last one in list order wins and is
                        ' the one scrolled to later.
                        selectedItem = pbTheme
                    End If
                Next

                '
                'Remember that the Initialize operation has executed once
                '
                IsVisibleOnce = True

            End If

            'Enable the Finish Button if a existing app is being edited.
            Me.Wizard.FinishEnabled = True
            ' Finish is switched on first and then off again only in NewApplication mode, so
            ' editing an existing application can finish from this step.
            currentWizard = CType(Me.Wizard, AppWizard)
            If currentWizard.Mode = AppWizard.EditMode.NewApplication Then
                Me.Wizard.FinishEnabled = False
            End If

            'With the bottom panel for finsh button removed we need to change the next description to let 
            'the user know what to do next
            CType(Wizard, AppWizard).lblNextDescription.Text = "Click Next to select the database server(s) for the application."
            ' The resize handler is called directly so that the tiles match the current panel
            ' width and _currentNumberOfColumns is set. It moves tiles only when its column count
            ' differs from the stored one, which is still 0 after the first build.
            MyBase_Resize(Nothing, Nothing)
            ResumeLayout(True)
            ' When no rebuild ran in this call, selectedItem is still Nothing, so the selected
            ' tile is looked up among the existing tiles.
            If IsNothing(selectedItem) Then
                Dim j As Integer
                For j = 0 To pnlThemes.Controls.Count - 1
                    If CType(pnlThemes.Controls(j), PageStyleItem).Selected Then
                        selectedItem = CType(pnlThemes.Controls(j), PageStyleItem)
                        Exit For
                    End If
                Next
            End If

            If Not IsNothing(selectedItem) Then
                pnlThemes.ScrollControlIntoView(selectedItem)
            End If

        Catch ex As Exception
            ' A failure is reported here and turned into a False result, which OnValidateStep uses
            ' to cancel moving on.
            DesignerUtilities2.ShowMessage(Wizard.Parent, "Application Wizard", "Failed to display themes. " & ex.Message)
            result = False
        Finally
            Me.Wizard.Cursor = Cursors.Default
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Lays the tiles out again whenever the step changes size, using a 20-pixel margin. The column
    ''' count is taken from the first control's width, so all tiles are treated as the same width.
    ''' Tiles are repositioned only when the column count changes, and the method always finishes by
    ''' restoring focus to the selected tile.
    ''' </summary>
    Private Sub MyBase_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        SuspendLayout()
        Dim i As Integer
        Dim c0 As Control
        Dim pbTheme As PageStyleItem
        Dim pbNew As Control
        Dim newColumns As Integer
        Dim x0 As Integer = pnlThemes.Location.X
        Dim y0 As Integer = 3
        Dim thisPageStyleItemWidth As Integer = 0
        Dim thisPageStyleItemHeight As Integer = 0
        Dim counter As Integer = 0

        newColumns = 0
        pbNew = Nothing
        For i = 0 To pnlThemes.Controls.Count - 1
            c0 = pnlThemes.Controls(i)
            If TypeOf c0 Is PageStyleItem Then
                pbTheme = CType(c0, PageStyleItem)
                If i = 0 Then
                    ' For example, with a panel width of 500, x0 = 12 and tiles 150 wide, (500 −
                    ' 20 − 12) / 150 = 3.12, which gives 3 columns. A panel narrower than one tile
                    ' still gets 1 column.
                    newColumns = CInt(Decimal.Truncate(New Decimal((pnlThemes.Width - 20 - x0) / pbTheme.Width)))
                    If newColumns = 0 Then
                        'Horizontal scroll wheel is not present on the Panel
                        newColumns = 1
                    End If
                End If

                If newColumns <> _currentNumberOfColumns Then
                    ' Resetting the scroll keeps the new locations absolute within the panel, just
                    ' as in Initialize.
                    pnlThemes.AutoScrollPosition = New Point(0, 0)

                    'position the theme picture box accordingly
                    If counter Mod newColumns = 0 Then
                        If counter > 0 Then
                            y0 += pbTheme.Height
                        End If
                        pbTheme.Location = New Point(pnlThemes.Location.X, y0)
                    Else
                        ' Puts a pixel of space between each picture box, to be able to see when proceding to next line
                        pbTheme.Location = New Point(x0 + (pbTheme.Size.Width * (counter Mod newColumns)) + 1, y0)
                    End If

                    'increment the total picture boxes counter
                    counter += 1

                    'get the dimensions of the last picture box, assumes all picture boxes are the same 
                    thisPageStyleItemWidth = pbTheme.Size.Width
                    thisPageStyleItemHeight = y0 + pbTheme.Size.Height
                End If

                'find the selected style and later move the window to show it properly
                If pbTheme.Selected = True Then
                    pbNew = pbTheme
                End If
            End If
        Next

        ' The arrow and page keys move by this many tiles to change rows, so it has to match the
        ' layout that was just applied.
        _currentNumberOfColumns = newColumns
        RestoreFocus(Nothing, Nothing)

        ' Passing False resumes layout without forcing an immediate layout pass, since the tiles
        ' were placed by hand.
        ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' A double-click both selects the tile and moves the wizard to the next step.
    ''' </summary>
    Private Sub pbTheme_DoubleClick(ByVal sender As PageStyleItem)
        MyBase.OnNext()
    End Sub

    ''' <summary>
    ''' Clicking the tile that is already selected changes nothing and does not mark the step for
    ''' validation. Any other click clears every tile, selects the sender, and sets ShouldValidate
    ''' so that the next validation applies the new theme.
    ''' </summary>
    Private Sub pbTheme_Click(ByVal sender As PageStyleItem)
        If sender.Selected = True Then
            Return
        End If

        Dim c As Control
        For Each c In pnlThemes.Controls
            If TypeOf c Is PageStyleItem Then
                CType(c, PageStyleItem).Selected = False
            End If
        Next
        sender.Selected = True
        ShouldValidate = True

    End Sub

    ''' <summary>
    ''' When the step was never shown, Initialize runs first so that SelectedTheme can see the
    ''' tiles. If it fails, navigation is cancelled. Any exception raised while applying the theme
    ''' also cancels the move and is shown as a message.
    ''' </summary>
    Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not Me.IsVisibleOnce Then
            If Not Initialize() Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        Try
            ' Nothing is processed unless another item was chosen since the last validation.
            If ShouldValidate Then
                Me.Wizard.Cursor = Cursors.WaitCursor

                Dim currentWizard = CType(Me.Wizard, AppWizard)
                GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Application Wizard:" & Me.Name & ": Page Style = " & SelectedTheme, False)

                ' The theme is applied to the project before IsValidated is set and before the
                ' settings are saved, so a failure here leaves both unchanged.
                ProcessThemeChange()

                Me.IsValidated = True
                SuccessfulProcessingCleanup()
            End If

        Catch ex As Exception
            e.Cancel = True
            DesignerUtilities2.ShowMessage(Wizard.Parent, "Application Wizard", ex.Message)
        Finally
            Me.Wizard.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Applies SelectedTheme through the wizard's page manager. For new applications it also
    ''' adjusts the set-language page menu. Theme files are copied only when the theme changed or
    ''' when Styles/Style.css is missing from the application folder.
    ''' </summary>
    Private Sub ProcessThemeChange()
        Dim currentWizard = CType(Me.Wizard, AppWizard)
        Dim theme As String = SelectedTheme
        Dim predefinedMgr = currentWizard.PredefinedMgr

        'Note: CopyThemeFiles() copies existing files, otherwise the files
        'only get copied if the theme selected changes. If this operation
        'we may miss some theme files
        Dim oldTheme As String = predefinedMgr.ApplicationTheme
        ' The old theme name and the language direction are captured before UpdateTheme, so the
        ' comparison and the third-party control lookup below refer to the theme that was in use
        ' before this step.
        Dim isRTL As Boolean = currentWizard.IsRightToLeftLanguage

        predefinedMgr.UpdateTheme(theme)
        ' The menu on the set-language page is adjusted only for new applications, and only when a
        ' menu template exists.
        If Not IsEditMode Then
            If Not predefinedMgr.MenuBuilder.MenuTemplate Is Nothing Then
                UpdateSetLanguagePageMenu(predefinedMgr)
            End If
        End If

        'actually CopyThemeFiles should only get done when the theme has actually been changed,
        'except that this could cost us to miss bringing the right theme files depending on what user has setup. 
        'so in order to make sure the correct theme files get copied over when the bindings have changed,
        'CopyThemeFiles gets done if the file does not exist. We should copy theme files only if we have to avoid
        'overwriting the user changes.
        Dim styleFilePath As String = CommonUtils.GetApplicationPath("Styles", "Style.css")
        Dim isThemeRTL As Boolean = currentWizard.IsRightToLeftLanguage
        ' For example, re-validating the same theme copies nothing while Style.css exists. If that
        ' file has been deleted, the theme files are copied again even though the theme did not
        ' change.
        If oldTheme <> theme OrElse Not System.IO.File.Exists(styleFilePath) Then

            Dim allThemeControlNames As New ArrayList
            ' The third-party control names for the old theme are collected before the new files
            ' are copied, so AddNewThirdPartyStyles can bring matching styles over for the new
            ' theme.
            ApplicationFunctions.RememberThirdPartyControls(allThemeControlNames, oldTheme, isRTL)

            AppWizardUtils.CopyThemeFiles(ApplicationFunctions.GetApplicationDirectory(), theme, True)
            AppWizardUtils.SetupAppThemeDirection(ApplicationFunctions.GetApplicationDirectory(), currentWizard.IsRightToLeftLanguage)
            ' Setting the cutoff to the largest possible date means every file timestamp compares
            ' as older than it.
            DesignerApplicationSettings.Current.RegenerateFilesOlderThan = Date.MaxValue

            'if theme has third party layout that has to be copied over
            'so that the correct styles come down based on new controls
            ApplicationFunctions.AddNewThirdPartyStyles(allThemeControlNames, theme, isThemeRTL)
        End If
    End Sub

    ''' <summary>
    ''' When the menu template is not horizontal, renames the component called "Menu" to "MenuV" in
    ''' the set-language page file and writes the file back. Nothing changes when the file is
    ''' missing or has no component with that name.
    ''' </summary>
    Public Sub UpdateSetLanguagePageMenu(ByVal predefinedMgr As Designer.PredefinedPageManger)
        If Not predefinedMgr.MenuBuilder.MenuTemplate.IsHorizontalMenu Then
            Dim componentName = "Menu"
            Dim fileName As String = DesignerContext.GetSetLanguagePagePath()
            If System.IO.File.Exists(fileName) Then
                Dim cdf As Designer.ComponentDefinitions.ComponentDefinition = New Designer.ComponentDefinitions.ComponentDefinition(fileName)
                If cdf.IsCompositorExisting(componentName) Then
                    cdf.RenameCompositor(componentName, "MenuV")
                    cdf.PrintToFile(fileName)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' The selected tile wins. Without one, the saved theme is used if it is still among the
    ''' available names, and otherwise the first available name is used. An empty list of available
    ''' names makes the (0) index throw.
    ''' </summary>
    Public ReadOnly Property SelectedTheme() As String
        Get
            Dim result As String = DesignerApplicationSettings.Current.Theme

            'result was read from preferences file but it may no longer exist if a theme CSS was removed from Styles dir
            Dim found As Boolean = False
            For Each t As String In SharedUtils.GetAvailableThemeNames()
                If result = t Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                result = SharedUtils.GetAvailableThemeNames()(0)
            End If

            If Not (pnlThemes Is Nothing) Then
                Dim c As Control
                For Each c In pnlThemes.Controls
                    If TypeOf c Is PageStyleItem Then
                        Dim pbTheme As PageStyleItem
                        pbTheme = CType(c, PageStyleItem)
                        If pbTheme.Selected Then
                            result = pbTheme.ThemeName
                            Exit For
                        End If
                    End If
                Next
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' The status callback on the page manager is cleared before the base class finishes
    ''' processing.
    ''' </summary>
    Protected Friend Overrides Sub HandleProcessingDone(ByVal success As Boolean, ByVal errors As ArrayList)
        Dim currentWizard = CType(Me.Wizard, AppWizard)

        currentWizard.PredefinedMgr.ReportStatusProc = Nothing
        MyBase.HandleProcessingDone(success, errors)
    End Sub


    ''' <summary>
    ''' Only Theme or All changes raised by other steps force this step to rebuild. The events it
    ''' raises itself are ignored, so saving a theme does not make this step rebuild its own tiles.
    ''' </summary>
    Protected Overrides Function ShouldEntityChangeForceReinitalize(ByVal sender As Object, ByVal e As EntityChangeEventArgs) As Boolean
        If sender Is Me Then
            Return False
        End If

        Select Case e.Type
            Case EntityChangeEventArgs.EntityType.Theme, EntityChangeEventArgs.EntityType.All
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Saves the theme to both the application settings and the designer settings. Caches are
    ''' cleared and change events are raised only when the theme differs from _initialTheme. For
    ''' example, going from "A" to "B" raises the three events, while validating "B" a second time
    ''' raises none. An error is shown and then rethrown, so OnValidateStep cancels the move.
    ''' </summary>
    Protected Overrides Sub SuccessfulProcessingCleanup()
        Try
            DesignerApplicationSettings.Current.Theme = SelectedTheme
            DesignerSettings.Current.Theme = SelectedTheme

            If _initialTheme <> SelectedTheme Then
                _initialTheme = SelectedTheme
                DesignTemplateHelper.ClearCaches()
                RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.Theme, EntityChangeEventArgs.EntityAction.Changed, SelectedTheme, False)
                RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.PageBindings, EntityChangeEventArgs.EntityAction.Changed, "", False)
                RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.PageLayout, EntityChangeEventArgs.EntityAction.Changed, "", False)
            End If

        Catch ex As Exception
            DesignerUtilities2.ShowMessage(Wizard.Parent, "Application Wizard", ex.Message)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Enter advances the wizard and Escape cancels it. Any other key is left for the remaining key
    ''' handlers.
    ''' </summary>
    Public Sub GenericEnterHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown, pnlThemes.KeyDown, lblStepDescription1.KeyDown
        If e.KeyCode = Keys.Enter Then
            MyBase.OnNext()
            e.Handled = True
            Return
        End If
        If e.KeyCode = Keys.Escape Then
            Dim currentWizard = CType(Me.Wizard, AppWizard)
            currentWizard.CancelClicked()
            Return
        End If
    End Sub

    ''' <summary>
    ''' The dialog appears only when the session flag is missing, blank or "YES" and the menu
    ''' builder is read-only. Choosing OK allows the read-only menu to be overwritten. The flag is
    ''' set back to "YES" each time, or to "NO" when the checkbox is ticked, and "NO" keeps the
    ''' dialog hidden for the rest of the session.
    ''' </summary>
    Private Sub ConfirmRebuildingMenus(ByVal oldTheme As String, ByVal newTheme As String)
        'SHOW DIALOG BOX
        Dim alwaysOverwrite As String = CType(SessionState.Item("APP_WIZARD_PAGE_STYLE_ASK_OVERWRITE_MENUS"), String)
        If (alwaysOverwrite Is Nothing) OrElse (alwaysOverwrite.Trim() = "") _
        OrElse BaseClasses.Utils.StringUtils.InvariantUCase(alwaysOverwrite).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("YES")) Then

            Dim currentWizard = CType(Me.Wizard, AppWizard)
            If Not currentWizard.PredefinedMgr.MenuBuilder.IsReadonly Then
                Return
            End If
            Dim dlg As OverwriteLayoutDlg = New OverwriteLayoutDlg()
            dlg.Text = "Confirm Menu Overwrite"
            dlg.lblErrorMessage.Text &= "Menus cannot be copied from the " & oldTheme & " page style to the " & newTheme & " page style because " &
                "the menu layout file of the " & newTheme & " has been modified externally since the last time it " &
                "was created by the Menu step of the Application Wizard." & vbCrLf & vbCrLf &
                "Click Yes to change the page style to " & newTheme & " and overwrite menu layout file. " &
                "Click No to change the page style to " & newTheme & " without overwriting page layout file." & vbCrLf & vbCrLf &
                "Are you sure you want to overwrite the menu layout file and lose any changes you might have made?"

            ' The label is made 80 pixels taller and the controls below it are moved down so the
            ' longer message fits. The dialog itself grows by 60 pixels.
            dlg.lblErrorMessage.Location = New System.Drawing.Point(dlg.lblErrorMessage.Location.X,
            dlg.lblErrorMessage.Location.Y - 8)
            dlg.lblErrorMessage.Size = New System.Drawing.Size(dlg.lblErrorMessage.Size.Width, dlg.lblErrorMessage.Size.Height + 80)
            dlg.cbxAlwaysOverwrite.Location = New Point(dlg.cbxAlwaysOverwrite.Location.X, dlg.cbxAlwaysOverwrite.Location.Y + 70)
            dlg.btnNo.Location = New Point(dlg.btnNo.Location.X, dlg.btnNo.Location.Y + 64)
            dlg.btnYes.Location = New Point(dlg.btnYes.Location.X, dlg.btnYes.Location.Y + 64)

            dlg.Size = New Size(dlg.Size.Width, dlg.Size.Height + 60)

            If dlg.ShowDialog(Me) = DialogResult.OK Then
                currentWizard.PredefinedMgr.MenuBuilder.OverwriteReadonly = True
            End If

            'restoring state for next time
            SessionState.Item("APP_WIZARD_PAGE_STYLE_ASK_OVERWRITE_MENUS") = "YES"
            If dlg.cbxAlwaysOverwrite.Checked Then
                SessionState.Item("APP_WIZARD_PAGE_STYLE_ASK_OVERWRITE_MENUS") = "NO" 'user does not want to see the dialog box again
            End If

        End If

    End Sub

    ''' <summary>
    ''' Finds the index of the selected tile and moves by the given offset. For example, with 3
    ''' columns and tile 4 selected, Down asks for tile 7. If only 6 tiles exist, MoveAbsolute keeps
    ''' tile 4 selected.
    ''' </summary>
    Private Sub MoveRelative(ByVal numberOfControlsToMoveBy As Integer)
        Dim i As Integer

        ' This needs one item to be selected; with none selected, i ends at Count and the cast
        ' in MoveAbsolute fails.
        For i = 0 To pnlThemes.Controls.Count - 1
            If CType(pnlThemes.Controls(i), PageStyleItem).Selected Then
                Exit For
            End If
        Next
        MoveAbsolute(i + numberOfControlsToMoveBy)
    End Sub

    ''' <summary>
    ''' A target outside 0 to Count − 1 keeps the current tile selected and scrolls it into view.
    ''' Only a move to a different tile sets ShouldValidate.
    ''' </summary>
    Private Sub MoveAbsolute(ByVal numberOfControlToMoveTo As Integer)
        Dim i As Integer
        Dim currentPbTheme As PageStyleItem
        Dim selIndex As Integer = 0

        For i = 0 To pnlThemes.Controls.Count - 1
            If CType(pnlThemes.Controls(i), PageStyleItem).Selected Then
                Exit For
            End If
        Next
        currentPbTheme = CType(pnlThemes.Controls(i), PageStyleItem)
        selIndex = numberOfControlToMoveTo
        If (selIndex >= 0) AndAlso (selIndex < pnlThemes.Controls.Count) Then
            Dim newPbTheme As PageStyleItem
            newPbTheme = CType(pnlThemes.Controls(selIndex), PageStyleItem)
            currentPbTheme.Selected = False
            pnlThemes.ScrollControlIntoView(newPbTheme)
            newPbTheme.Selected = True
            If newPbTheme IsNot currentPbTheme Then
                ShouldValidate = True
            End If
        Else
            pnlThemes.ScrollControlIntoView(currentPbTheme)
            currentPbTheme.Selected = True
        End If
    End Sub

    Protected Sub HandlePageUpKey(ByVal page As PageStyleItem)
        ' A page is two separate one-row moves, so it stops at the last row that exists. For
        ' example, with 3 columns and tile 4 selected, the first move reaches tile 1 and the
        ' second asks for −2, so the selection stays on tile 1.
        Me.MoveRelative(-_currentNumberOfColumns)
        Me.MoveRelative(-_currentNumberOfColumns)
    End Sub

    Protected Sub HandlePageDownKey(ByVal page As PageStyleItem)
        ' Two one-row moves down, each stopping when its target is past the last tile.
        Me.MoveRelative(_currentNumberOfColumns)
        Me.MoveRelative(_currentNumberOfColumns)
    End Sub

    Protected Sub HandleMoveUpKey(ByVal page As PageStyleItem)
        ' While _currentNumberOfColumns is still 0, the up and down moves ask for the current
        ' index and the selection stays where it is.
        Me.MoveRelative(-_currentNumberOfColumns)
    End Sub

    Protected Sub HandleMoveDownKey(ByVal page As PageStyleItem)
        Me.MoveRelative(_currentNumberOfColumns)
    End Sub

    Protected Sub HandleMoveLeftKey(ByVal page As PageStyleItem)
        Me.MoveRelative(-1)
    End Sub

    Protected Sub HandleMoveRightKey(ByVal page As PageStyleItem)
        Me.MoveRelative(1)
    End Sub

    Protected Sub HandleEnd(ByVal page As PageStyleItem)
        ' End selects the last tile in the panel and Home selects the first.
        Me.MoveAbsolute(pnlThemes.Controls.Count - 1)
    End Sub

    Protected Sub HandleHome(ByVal page As PageStyleItem)
        Me.MoveAbsolute(0)
    End Sub

    ''' <summary>
    ''' A letter from A to Z selects the next tile after the current one whose ThemeName starts with
    ''' that uppercase letter. When no match follows the selection, it wraps to the first matching
    ''' tile. With tiles Blue, Brown and Black and Brown selected, B selects Black. With Black
    ''' selected, B selects Blue. Names that start with a lowercase letter never match.
    ''' </summary>
    Protected Sub HandleGenericKey(ByVal page As PageStyleItem, ByVal key As KeyEventArgs)
        Dim ch As String = ""

        Select Case key.KeyCode
            Case Keys.A
                ch = "A"
            Case Keys.B
                ch = "B"
            Case Keys.C
                ch = "C"
            Case Keys.D
                ch = "D"
            Case Keys.E
                ch = "E"
            Case Keys.F
                ch = "F"
            Case Keys.G
                ch = "G"
            Case Keys.H
                ch = "H"
            Case Keys.I
                ch = "I"
            Case Keys.J
                ch = "J"
            Case Keys.K
                ch = "K"
            Case Keys.L
                ch = "L"
            Case Keys.M
                ch = "M"
            Case Keys.N
                ch = "N"
            Case Keys.O
                ch = "O"
            Case Keys.P
                ch = "P"
            Case Keys.Q
                ch = "Q"
            Case Keys.R
                ch = "R"
            Case Keys.S
                ch = "S"
            Case Keys.T
                ch = "T"
            Case Keys.U
                ch = "U"
            Case Keys.V
                ch = "V"
            Case Keys.W
                ch = "W"
            Case Keys.X
                ch = "X"
            Case Keys.Y
                ch = "Y"
            Case Keys.Z
                ch = "Z"
        End Select

        If ch <> "" Then

            ' The key is marked handled as soon as it maps to a letter, even when no theme starts
            ' with it.
            key.Handled = True

            Dim selected As Boolean

            selected = False
            Dim index As Integer
            index = -1
            Dim begin As Integer
            begin = -1
            For i As Integer = 0 To pnlThemes.Controls.Count - 1
                If TypeOf (pnlThemes.Controls(i)) Is PageStyleItem Then
                    Dim psItem As PageStyleItem
                    psItem = CType(pnlThemes.Controls(i), PageStyleItem)
                    If psItem.ThemeName.StartsWith(ch) Then
                        If psItem.Selected Then
                            selected = True
                        Else
                            If begin = -1 Then
                                begin = i
                            End If
                            If selected Then
                                index = i
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
            If index >= 0 Then
                MoveAbsolute(index)
            ElseIf begin >= 0 Then
                MoveAbsolute(begin)

            End If
        End If
    End Sub

    Private Sub Keyboard_Down(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown, pnlThemes.KeyDown, lblStepDescription1.KeyUp
        ' Key-down events are marked handled. Navigation happens on key-up instead.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Arrow, page, Home and End keys move the selection on key release. Letters are used for
    ''' lookup only while Ctrl is held without Alt or Shift. The handlers ignore their tile
    ''' argument, so Nothing is passed.
    ''' </summary>
    Private Sub Keyboard_Up(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp, pnlThemes.KeyUp, lblStepDescription1.KeyUp
        Select Case e.KeyCode
            Case Keys.PageDown
                e.Handled = True
                HandlePageDownKey(Nothing)
            Case Keys.PageUp
                e.Handled = True
                HandlePageUpKey(Nothing)
            Case Keys.Down
                e.Handled = True
                HandleMoveDownKey(Nothing)
            Case Keys.Up
                e.Handled = True
                HandleMoveUpKey(Nothing)
            Case Keys.Left
                e.Handled = True
                HandleMoveLeftKey(Nothing)
            Case Keys.Right
                e.Handled = True
                HandleMoveRightKey(Nothing)
            Case Keys.Home
                e.Handled = True
                HandleHome(Nothing)
            Case Keys.End
                e.Handled = True
                HandleEnd(Nothing)
            Case Else
                If Not e.Alt AndAlso e.Control AndAlso Not e.Shift Then
                    HandleGenericKey(Nothing, e)
                End If
        End Select
    End Sub

    Private Sub Keyboard_Press(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress, pnlThemes.KeyPress, lblStepDescription1.KeyPress
        ' Key-press characters are swallowed for the step, the panel and the description label.
        e.Handled = True
    End Sub
#Region " CurrentTheme variable."
    ''' <summary>
    ''' The number of columns in the current layout. It stays 0 until the first resize pass, and the
    ''' up, down and page keys use it as the size of one row step.
    ''' </summary>
    Private _currentNumberOfColumns As Integer = 0
    ''' <summary>
    ''' The theme that was in effect at the last rebuild or the last successful apply. It is
    ''' compared with SelectedTheme to decide whether to raise change events.
    ''' </summary>
    Private _initialTheme As String = ""
#End Region

End Class
End Namespace
