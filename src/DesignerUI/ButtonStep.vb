' Lets the user pick which action buttons to add to the panel the page builder wizard is creating,
' showing a table set or a record set of checkboxes and button images depending on the wizard type
' and the current panel type string. The constructor and OnShowStep both call InitializeUI, which
' switches panels, loads the default button images and, only when called from the constructor,
' restores checkbox states from the dialog's ButtonList. The CheckedChanged handlers undo a new
' check when a panel rebuild is needed and the user declines it, or, for Edit and Delete, when the
' table has no primary key and the user cancels. The _supressButtonSelectionEvents flag keeps
' those prompts quiet while selections are restored in code. AddSelectedButtons later reads the
' checkboxes that apply to the current panel type and calls CreateButton on the wizard record once
' for each checked one.
Imports BaseClasses.Utils
Imports GalvaVik.Designer

Imports Designer = GalvaVik.Designer

Namespace DesignerUI

Partial Public Class ButtonStep
    Inherits PageBuilderBaseWizardStep

    ''' <summary>
    ''' These names are passed to CreateButton. Both save boxes use BUTTON_NAME_SAVE.
    ''' </summary>
    Public Const BUTTON_NAME_ADD As String = "AddButton"
    Public Const BUTTON_NAME_NEW As String = "NewButton"
    Public Const BUTTON_NAME_CANCEL As String = "CancelButton"
    Public Const BUTTON_NAME_EDIT As String = "EditButton"
    Public Const BUTTON_NAME_EXPORT As String = "ExportButton"
    Public Const BUTTON_NAME_OK As String = "OKButton"
    ''' <summary>
    ''' Both save checkboxes also pass ButtonActionTypes.SaveButton, so they differ only in the
    ''' panel type they belong to: cbxSaveButton for single-record panels and cbxSaveTableButton for
    ''' "Edit Multiple Records".
    ''' </summary>
    Public Const BUTTON_NAME_SAVE As String = "SaveButton"
    Public Const BUTTON_NAME_DELETE As String = "DeleteButton"

    ''' <summary>
    ''' Raised only inside InitializeButtonSelections, so that checking boxes in code there skips
    ''' the rebuild and primary-key prompts; other changes made in code, such as TurnOnCheckboxes
    ''' and the image click toggles, still go through the handlers' checks.
    ''' </summary>
    Private _supressButtonSelectionEvents As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitializeUI(True)

        ' Outside edit mode every box is checked after the saved selections are restored; the
        ' suppression flag is down by then, so each of these checks runs through its
        ' CheckedChanged validation.
        If Not IsEditMode Then

            TurnOnCheckboxes()

        End If

    End Sub

    ''' <summary>
    ''' Runs each time the step is shown, so visibility and images follow the current wizard and
    ''' panel type. Passing False keeps the user's current checkbox choices instead of re-applying
    ''' them from ButtonList.
    ''' </summary>
    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        MyBase.OnShowStep(e)
        InitializeUI(False)
    End Sub

    ''' <summary>
    ''' Sets up the table panel or the record panel and, inside it, which checkbox, label and image
    ''' trio is visible for the current panel type. Hidden checkboxes keep their Checked state, but
    ''' AddSelectedButtons ignores them.
    ''' </summary>
    Private Sub InitializeUI(ByVal initializeButtons As Boolean)

        ' Any wizard type other than Table is treated as a single-record wizard.
        If (PageBuilderWizardDialog.Instance.CurrentWizardType = PageBuilderWizardDialog.WizardType.Table) Then

            pnlTableButtons.Visible = True
            pnlRecordButtons.Visible = False

            LoadButtonImage("New", pbxNewButtonImage)
            LoadButtonImage("Edit", pbxEditButtonImage)
            LoadButtonImage("Export", pbxExportButtonImage)
            LoadButtonImage("Delete", pbxDeleteButtonImage)
            LoadButtonImage("Add", pbxAdd2ButtonImage)
            LoadButtonImage("Save", pbxSaveTableButtonImage)

            ' Panel types are matched as exact strings; a value that matches no Case leaves each
            ' control's visibility as it already was.
            Select Case PageBuilderWizardDialog.Instance.CurrentPanelType
                Case "Show Multiple Records"
                    cbxNewButton.Visible = True
                    ' The New controls here, and the Add and SaveTable controls in the next case,
                    ' are brought to the front when shown so they draw over any controls that
                    ' overlap them.
                    cbxNewButton.BringToFront()
                    Label3.Visible = True
                    Label3.BringToFront()
                    pbxNewButtonImage.Visible = True
                    pbxNewButtonImage.BringToFront()

                    cbxEditButton.Visible = True
                    Label4.Visible = True
                    pbxEditButtonImage.Visible = True
                    cbxExportButton.Visible = True
                    Label6.Visible = True
                    pbxExportButtonImage.Visible = True
                    cbxDeleteButton.Visible = True
                    Label5.Visible = True
                    pbxDeleteButtonImage.Visible = True

                    cbxAddButton.Visible = False
                    lblAddRowDescription.Visible = False
                    pbxAdd2ButtonImage.Visible = False
                    cbxSaveTableButton.Visible = False
                    lblSaveTableDescription.Visible = False
                    pbxSaveTableButtonImage.Visible = False
                Case "Edit Multiple Records"
                    cbxNewButton.Visible = False
                    Label3.Visible = False
                    pbxNewButtonImage.Visible = False

                    cbxEditButton.Visible = True
                    Label4.Visible = True
                    LoadButtonImage("Edit", pbxEditButtonImage)
                    pbxEditButtonImage.Visible = True
                    cbxExportButton.Visible = True
                    Label6.Visible = True
                    LoadButtonImage("Export", pbxExportButtonImage)
                    pbxExportButtonImage.Visible = True
                    cbxDeleteButton.Visible = True
                    Label5.Visible = True
                    pbxDeleteButtonImage.Visible = True

                    cbxAddButton.Visible = True
                    cbxAddButton.BringToFront()
                    lblAddRowDescription.Visible = True
                    lblAddRowDescription.BringToFront()
                    pbxAdd2ButtonImage.Visible = True
                    pbxAdd2ButtonImage.BringToFront()
                    cbxSaveTableButton.Visible = True
                    cbxSaveTableButton.BringToFront()
                    lblSaveTableDescription.Visible = True
                    lblSaveTableDescription.BringToFront()
                    pbxSaveTableButtonImage.Visible = True
                    pbxSaveTableButtonImage.BringToFront()
            End Select

        Else
            pnlTableButtons.Visible = False
            pnlRecordButtons.Visible = True

            LoadButtonImage("Save", pbxSaveButtonImage)
            LoadButtonImage("OK", pbxOKButtonImage)
            LoadButtonImage("Cancel", pbxCancelButtonImage)

            ' "Show One Record" offers only OK, while add and edit forms offer Save and Cancel.
            Select Case PageBuilderWizardDialog.Instance.CurrentPanelType
                Case "Show One Record"
                    cbxOKButton.Visible = True
                    Label7.Visible = True
                    pbxOKButtonImage.Visible = True
                    cbxCancelButton.Visible = False
                    Label2.Visible = False
                    pbxCancelButtonImage.Visible = False
                    cbxSaveButton.Visible = False
                    Label1.Visible = False
                    pbxSaveButtonImage.Visible = False

                Case "Add One Record", "Edit One Record"
                    cbxOKButton.Visible = False
                    Label7.Visible = False
                    pbxOKButtonImage.Visible = False
                    cbxCancelButton.Visible = True
                    Label2.Visible = True
                    pbxCancelButtonImage.Visible = True
                    cbxSaveButton.Visible = True
                    Label1.Visible = True
                    pbxSaveButtonImage.Visible = True

            End Select

        End If

        ' True only on the constructor's call, so stored selections are applied once and later
        ' visits don't override what the user changed.
        If initializeButtons Then
            InitializeButtonSelections()
        End If

        ' Finish is enabled whatever is checked, including when nothing is, since choosing no
        ' buttons is allowed.
        CurrentWizard.FinishEnabled = True

    End Sub

    ''' <summary>
    ''' Scans every default button image path and picks those whose file name without extension ends
    ''' with buttonType, compared in invariant upper case; for example a file named blue_save.gif
    ''' gives "BLUE_SAVE", which matches "Save". The loop does not stop at the first match, so the
    ''' last matching path wins. If nothing matches, the PictureBox keeps its current image and
    ''' size.
    ''' </summary>
    Private Sub LoadButtonImage(ByVal buttonType As String, ByVal button As PictureBox)

        Dim buttonImagePaths As String() = DesignTemplateHelper.GetDefaultButtonImages()

        Dim buttonImagePath As String
        For Each buttonImagePath In buttonImagePaths
            If IO.Path.GetFileNameWithoutExtension(StringUtils.InvariantUCase(buttonImagePath)).EndsWith(StringUtils.InvariantUCase(buttonType)) Then
                Dim previousImage As Image = button.Image
                button.Image = Image.FromFile(buttonImagePath)
                ' The old image is disposed only after the new one is assigned, so the PictureBox
                ' never points at a disposed image; the box is then resized to the new image's
                ' size.
                If previousImage IsNot Nothing Then previousImage.Dispose()
                button.Size = (button.Image.Size)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns True only when the user clicks OK; Cancel, or closing the box with Escape, returns
    ''' False, and the caller then unchecks the box.
    ''' </summary>
    Private Function OKToCreateNonWorkingButton(ByVal buttonName As String) As Boolean

        Return MessageBox.Show(Me, "Because this panel's table, view, or query lacks a primary key, the " & buttonName & " button may not function properly.  Click OK to create the button anyway.", _
            "Missing Required Primary Key", MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.OK

    End Function

    ''' <summary>
    ''' Checks all nine boxes, including ones hidden for the current panel type; that does no harm
    ''' because AddSelectedButtons reads only the boxes that apply.
    ''' </summary>
    Private Sub TurnOnCheckboxes()
        If Not IsEditMode Then

            cbxNewButton.Checked = True
            cbxAddButton.Checked = True
            cbxCancelButton.Checked = True
            cbxEditButton.Checked = True
            cbxDeleteButton.Checked = True
            cbxExportButton.Checked = True
            cbxOKButton.Checked = True
            cbxSaveButton.Checked = True
            cbxSaveTableButton.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Restores checkbox states from the dialog's ButtonList. It only ever sets Checked to True:
    ''' buttons not originally shown, and action types with no Case, leave their box as it was.
    ''' </summary>
    Private Sub InitializeButtonSelections()

        _supressButtonSelectionEvents = True

        For Each buttonInfo As PageBuilder.ButtonInfo In CurrentWizardDialog.ButtonList

            If buttonInfo.WasOriginallyShown Then
                Select Case buttonInfo.ButtonActionType
                    Case Designer.PanelTemplate.ButtonActionTypes.EditButton
                        cbxEditButton.Checked = True
                    Case Designer.PanelTemplate.ButtonActionTypes.CancelButton
                        cbxCancelButton.Checked = True
                    Case Designer.PanelTemplate.ButtonActionTypes.SaveButton
                        ' SaveButton maps to two boxes. On an "Edit Multiple Records" panel the
                        ' table save box is checked; on any other panel type, such as "Edit One
                        ' Record", cbxSaveButton is checked.
                        If CurrentWizardDialog.CurrentPanelType = "Edit Multiple Records" Then
                            cbxSaveTableButton.Checked = True
                        Else
                            cbxSaveButton.Checked = True
                        End If
                    Case Designer.PanelTemplate.ButtonActionTypes.OKButton
                        cbxOKButton.Checked = True
                    Case Designer.PanelTemplate.ButtonActionTypes.ExportButton
                        cbxExportButton.Checked = True
                    Case Designer.PanelTemplate.ButtonActionTypes.DeleteButton
                        cbxDeleteButton.Checked = True
                    Case Designer.PanelTemplate.ButtonActionTypes.AddButton
                        cbxAddButton.Checked = True
                    Case Designer.PanelTemplate.ButtonActionTypes.NewButton
                        cbxNewButton.Checked = True
                End Select

            End If
        Next

        ' Cleared at the end so that checks the user makes from here on are validated again.
        _supressButtonSelectionEvents = False

    End Sub

    ''' <summary>
    ''' Turns the checked boxes into buttons on the wizard record, one CreateButton call per checked
    ''' box, in the order the boxes are tested here. Only the boxes that belong to the current panel
    ''' type are read; a panel type matching no Case creates nothing.
    ''' </summary>
    Public Sub AddSelectedButtons()

        ' Create buttons

        Select Case CurrentWizardDialog.CurrentPanelType
            ' Add and edit forms share the same Save and Cancel boxes and button names.
            Case "Add One Record", "Edit One Record"

                If cbxSaveButton.Checked Then
                    PageBuilderWizardDialog.Instance.record.CreateButton(ButtonStep.BUTTON_NAME_SAVE, Designer.PanelTemplate.ButtonActionTypes.SaveButton)
                End If

                If cbxCancelButton.Checked Then
                    PageBuilderWizardDialog.Instance.record.CreateButton(ButtonStep.BUTTON_NAME_CANCEL, Designer.PanelTemplate.ButtonActionTypes.CancelButton)
                End If

            Case "Show One Record"
                If cbxOKButton.Checked Then
                    PageBuilderWizardDialog.Instance.record.CreateButton(ButtonStep.BUTTON_NAME_OK, Designer.PanelTemplate.ButtonActionTypes.OKButton)
                End If

            Case "Show Multiple Records"
                If cbxNewButton.Checked Then
                    PageBuilderWizardDialog.Instance.record.CreateButton(ButtonStep.BUTTON_NAME_NEW, Designer.PanelTemplate.ButtonActionTypes.NewButton)
                End If

                If cbxEditButton.Checked Then
                    PageBuilderWizardDialog.Instance.record.CreateButton(ButtonStep.BUTTON_NAME_EDIT, Designer.PanelTemplate.ButtonActionTypes.EditButton)
                End If

                If cbxDeleteButton.Checked Then
                    PageBuilderWizardDialog.Instance.record.CreateButton(ButtonStep.BUTTON_NAME_DELETE, Designer.PanelTemplate.ButtonActionTypes.DeleteButton)
                End If

                If cbxExportButton.Checked Then
                    PageBuilderWizardDialog.Instance.record.CreateButton(ButtonStep.BUTTON_NAME_EXPORT, Designer.PanelTemplate.ButtonActionTypes.ExportButton)
                End If

            ' Uses cbxSaveTableButton rather than cbxSaveButton, but creates the save button with
            ' the same name and action type as the single-record forms.
            Case "Edit Multiple Records"

                If cbxAddButton.Checked Then
                    PageBuilderWizardDialog.Instance.record.CreateButton(ButtonStep.BUTTON_NAME_ADD, Designer.PanelTemplate.ButtonActionTypes.AddButton)
                End If

                If cbxEditButton.Checked Then
                    PageBuilderWizardDialog.Instance.record.CreateButton(ButtonStep.BUTTON_NAME_EDIT, Designer.PanelTemplate.ButtonActionTypes.EditButton)
                End If

                If cbxDeleteButton.Checked Then
                    PageBuilderWizardDialog.Instance.record.CreateButton(ButtonStep.BUTTON_NAME_DELETE, Designer.PanelTemplate.ButtonActionTypes.DeleteButton)
                End If

                If cbxSaveTableButton.Checked Then
                    PageBuilderWizardDialog.Instance.record.CreateButton(ButtonStep.BUTTON_NAME_SAVE, Designer.PanelTemplate.ButtonActionTypes.SaveButton)
                End If

                If cbxExportButton.Checked Then
                    PageBuilderWizardDialog.Instance.record.CreateButton(ButtonStep.BUTTON_NAME_EXPORT, Designer.PanelTemplate.ButtonActionTypes.ExportButton)
                End If

        End Select

    End Sub

#Region "Button ImageClick Events"

    ''' <summary>
    ''' Clicking an image toggles its checkbox. That raises CheckedChanged, so a click that checks
    ''' the box is validated the same way as a click on the box itself.
    ''' </summary>
    Public Sub pbxAdd2ButtonImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles pbxAdd2ButtonImage.Click
        cbxAddButton.Checked = Not cbxAddButton.Checked
    End Sub

    Public Sub pbxEditButtonImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles pbxEditButtonImage.Click
        cbxEditButton.Checked = Not cbxEditButton.Checked
    End Sub

    Public Sub pbxDeleteButtonImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles pbxDeleteButtonImage.Click
        cbxDeleteButton.Checked = Not cbxDeleteButton.Checked
    End Sub

    Public Sub pbxExportButtonImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles pbxExportButtonImage.Click
        cbxExportButton.Checked = Not cbxExportButton.Checked
    End Sub

    Public Sub pbxOKButtonImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles pbxOKButtonImage.Click
        cbxOKButton.Checked = Not cbxOKButton.Checked
    End Sub

    Public Sub pbxCancelButtonImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles pbxCancelButtonImage.Click
        cbxCancelButton.Checked = Not cbxCancelButton.Checked
    End Sub

    Public Sub pbxSaveButtonImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles pbxSaveButtonImage.Click
        cbxSaveButton.Checked = Not cbxSaveButton.Checked
    End Sub

    Public Sub pbxNewButtonImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles pbxNewButtonImage.Click
        cbxNewButton.Checked = Not cbxNewButton.Checked
    End Sub

    Public Sub pbxSaveTableButtonImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles pbxSaveTableButtonImage.Click
        cbxSaveTableButton.Checked = Not cbxSaveTableButton.Checked
    End Sub

#End Region

#Region "Checkbox CheckChanged Events"
    ''' <summary>
    ''' AndAlso short-circuits, so the rebuild query and the prompt run only when events aren't
    ''' suppressed and the box has just become checked; unchecking never prompts. Setting Checked to
    ''' False raises this handler again, but it then exits at the Checked test.
    ''' </summary>
    Private Sub cbxAddButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxAddButton.CheckedChanged
        If Not _supressButtonSelectionEvents _
          AndAlso cbxAddButton.Checked _
          AndAlso PageBuilderWizardDialog.Instance.record.ButtonCreationRequiresPanelRebuild(Designer.PanelTemplate.ButtonActionTypes.AddButton) _
          AndAlso Not PageBuilderWizardDialog.Instance.OKToRebuildPanel("button") Then
            cbxAddButton.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' Same rule as the Add box: a new check is undone when a rebuild is needed and
    ''' OKToRebuildPanel returns False.
    ''' </summary>
    Private Sub cbxNewButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxNewButton.CheckedChanged
        If Not _supressButtonSelectionEvents _
            AndAlso cbxNewButton.Checked _
            AndAlso PageBuilderWizardDialog.Instance.record.ButtonCreationRequiresPanelRebuild(Designer.PanelTemplate.ButtonActionTypes.NewButton) _
            AndAlso Not PageBuilderWizardDialog.Instance.OKToRebuildPanel("button") Then
            cbxNewButton.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Runs two checks in order. If a rebuild is needed and refused, the box is unchecked and the
    ''' primary-key check is skipped. Otherwise, when a table definition exists and HasPrimayKey
    ''' returns False, the user must confirm with OK. With no table definition the key check is
    ''' skipped and the check stays.
    ''' </summary>
    Private Sub cbxEditButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxEditButton.CheckedChanged
        If Not _supressButtonSelectionEvents AndAlso cbxEditButton.Checked Then

            If PageBuilderWizardDialog.Instance.record.ButtonCreationRequiresPanelRebuild(Designer.PanelTemplate.ButtonActionTypes.EditButton) _
                    AndAlso Not PageBuilderWizardDialog.Instance.OKToRebuildPanel("button") Then

                cbxEditButton.Checked = False

            ElseIf Not IsNothing(PageBuilderWizardDialog.Instance.TableDefinition) AndAlso _
                    Not PageBuilderWizardDialog.Instance.TableDefinition.HasPrimayKey() AndAlso _
                    Not OKToCreateNonWorkingButton("Edit") Then

                cbxEditButton.Checked = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same two-step check as Edit, with "Delete" in the primary-key warning.
    ''' </summary>
    Private Sub cbxDeleteButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxDeleteButton.CheckedChanged
        If Not _supressButtonSelectionEvents AndAlso cbxDeleteButton.Checked Then

            If PageBuilderWizardDialog.Instance.record.ButtonCreationRequiresPanelRebuild(Designer.PanelTemplate.ButtonActionTypes.DeleteButton) _
                        AndAlso Not PageBuilderWizardDialog.Instance.OKToRebuildPanel("button") Then

                cbxDeleteButton.Checked = False

            ElseIf Not IsNothing(PageBuilderWizardDialog.Instance.TableDefinition) AndAlso _
                        Not PageBuilderWizardDialog.Instance.TableDefinition.HasPrimayKey() AndAlso _
                        Not OKToCreateNonWorkingButton("Delete") Then

                cbxDeleteButton.Checked = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Export needs only the rebuild confirmation; no primary-key check is made.
    ''' </summary>
    Private Sub cbxExportButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxExportButton.CheckedChanged
        If Not _supressButtonSelectionEvents _
            AndAlso cbxExportButton.Checked _
            AndAlso PageBuilderWizardDialog.Instance.record.ButtonCreationRequiresPanelRebuild(Designer.PanelTemplate.ButtonActionTypes.ExportButton) _
            AndAlso Not PageBuilderWizardDialog.Instance.OKToRebuildPanel("button") Then
            cbxExportButton.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' OK is validated only against the rebuild prompt.
    ''' </summary>
    Private Sub cbxOKButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxOKButton.CheckedChanged
        If Not _supressButtonSelectionEvents _
            AndAlso cbxOKButton.Checked _
            AndAlso PageBuilderWizardDialog.Instance.record.ButtonCreationRequiresPanelRebuild(Designer.PanelTemplate.ButtonActionTypes.OKButton) _
            AndAlso Not PageBuilderWizardDialog.Instance.OKToRebuildPanel("button") Then
            cbxOKButton.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' Cancel is validated only against the rebuild prompt.
    ''' </summary>
    Private Sub cbxCancelButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxCancelButton.CheckedChanged
        If Not _supressButtonSelectionEvents _
            AndAlso cbxCancelButton.Checked _
            AndAlso PageBuilderWizardDialog.Instance.record.ButtonCreationRequiresPanelRebuild(Designer.PanelTemplate.ButtonActionTypes.CancelButton) _
            AndAlso Not PageBuilderWizardDialog.Instance.OKToRebuildPanel("button") Then
            cbxCancelButton.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' Queries ButtonCreationRequiresPanelRebuild with the SaveButton action type.
    ''' </summary>
    Private Sub cbxSaveButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxSaveButton.CheckedChanged
        If Not _supressButtonSelectionEvents _
            AndAlso cbxSaveButton.Checked _
            AndAlso PageBuilderWizardDialog.Instance.record.ButtonCreationRequiresPanelRebuild(Designer.PanelTemplate.ButtonActionTypes.SaveButton) _
            AndAlso Not PageBuilderWizardDialog.Instance.OKToRebuildPanel("button") Then
            cbxSaveButton.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' Queries the same SaveButton action type as cbxSaveButton, so both save boxes get the same
    ''' rebuild answer for a given panel.
    ''' </summary>
    Private Sub cbxSaveTableButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxSaveTableButton.CheckedChanged
        If Not _supressButtonSelectionEvents _
            AndAlso cbxSaveTableButton.Checked _
            AndAlso PageBuilderWizardDialog.Instance.record.ButtonCreationRequiresPanelRebuild(Designer.PanelTemplate.ButtonActionTypes.SaveButton) _
            AndAlso Not PageBuilderWizardDialog.Instance.OKToRebuildPanel("button") Then
            cbxSaveTableButton.Checked = False
        End If

    End Sub

#End Region

End Class

End Namespace
