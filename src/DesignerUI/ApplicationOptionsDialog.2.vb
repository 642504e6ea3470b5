' Shows the per-application page and control generation options, loads them from the current
' application settings, and writes them back. The constructor builds the controls and then calls
' InitializeControls, which reads the application settings and the application's info settings.
' Reset instead copies the designer-wide defaults into the controls. OK calls saveSettings, which
' stores the values, flags a full regeneration when generation-affecting values change, and saves
' the info settings only when a licensed feature branch ran. Apply As Default runs saveSettings
' and then copies the same values into the designer-wide defaults. A shared ignoreCheckChanged
' flag keeps the licence-check handlers from repeating their message when they uncheck their own
' box.
#Region " Imports "

Imports GalvaVik.Designer
Imports GalvaVik.Designer.Licensing
Imports BaseClasses.Utils

#End Region

Namespace DesignerUI

Partial Public Class ApplicationOptionsDialog

    ''' <summary>
    ''' InitializeControls sets Checked, Text and Items on controls, so it has to follow
    ''' InitializeComponent.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitializeControls()
    End Sub

#Region " Initializers "
    ''' <summary>
    ''' Loads every control from DesignerApplicationSettings.Current and
    ''' AppInfoSettings.GetApplicationSettings. StdPages holds the comma-separated codes built by
    ''' GetStandardPagesString, and each page box is checked when its code occurs anywhere in that
    ''' string. For example, "ET,AR" checks Edit Table and Add Record and leaves the other three
    ''' unchecked.
    ''' </summary>
    Private Sub InitializeControls()
        ' table pages to create
        cbxEditTable.Checked = (DesignerApplicationSettings.Current.StdPages.IndexOf("ET") >= 0)
        cbxViewTable.Checked = (DesignerApplicationSettings.Current.StdPages.IndexOf("VT") >= 0)

        ' record pages to create
        cbxAddRecord.Checked = (DesignerApplicationSettings.Current.StdPages.IndexOf("AR") >= 0)
        cbxEditRecord.Checked = (DesignerApplicationSettings.Current.StdPages.IndexOf("ER") >= 0)
        cbxViewRecord.Checked = (DesignerApplicationSettings.Current.StdPages.IndexOf("VR") >= 0)

        ' display for each field
        cbxSampleControls.Checked = DesignerApplicationSettings.Current.DefaultSearchAndOneToMany
        ' Runs after cbxSampleControls has been set because it reads that box. Setting the box can
        ' already fire its CheckedChanged handler, which only enables or disables. Passing True
        ' here also loads the saved Filterable and Searchable values when sample controls are off.
        InitializeFilterAndSearch(True)
        cbxDateSelector.Checked = DesignerApplicationSettings.Current.GenerateDateSelector
        cbxLargeListSelector.Checked = DesignerApplicationSettings.Current.GenerateLargeListSelector
        cbxSortable.Checked = DesignerApplicationSettings.Current.Sortable
        cbxCategorization.Checked = DesignerApplicationSettings.Current.Categorizable

        ' The pop-up sizes are shown in every edition (disabled without Ajax), as OK compares them
        ' with the stored ones.
        tbxMaxFieldLength.Text = AppInfoSettings.GetApplicationSettings.FieldMaxLength
        tbxPopupThreshold.Text = AppInfoSettings.GetApplicationSettings.PopupThreshold
        tbxImagePercentSize.Text = AppInfoSettings.GetApplicationSettings.ImagePercentSize
        ' Without the Ajax licence, the pop-up boxes keep their designer state; their handlers
        ' would uncheck them anyway.
        If LicenseManager.IsFeatureEnabled(LicenseManager.Features.Ajax) Then
            cbxLargeTextPopup.Checked = AppInfoSettings.GetApplicationSettings.EnablePopupForStringFields
            cbxImagePopup.Checked = AppInfoSettings.GetApplicationSettings.EnablePopupForImageFields

            ' Smooth panel update is loaded only for framework versions other than 1.0 and 1.1,
            ' matching the check in its CheckedChanged handler.
            If (DesignerApplicationSettings.Current.FrameworkVersion <> DesignerSettings.WhichFrameworkVersion.v1_0) _
                AndAlso (DesignerApplicationSettings.Current.FrameworkVersion <> DesignerSettings.WhichFrameworkVersion.v1_1) _
                Then

                cbxSmoothPanelUpdate.Checked = AppInfoSettings.GetApplicationSettings.SmoothPanelUpdate

            End If

        End If

        ' The increment/decrement box is loaded only when that feature is licensed.
        If LicenseManager.IsFeatureEnabled(LicenseManager.Features.IncrementDecrementButton) Then
            cbxIncrementDecrement.Checked = DesignerApplicationSettings.Current.GenerateIncrementDecrementButtons
        End If

        ' CheckedChanged fires only when the value actually changes, so if loading left the box
        ' unchanged, these lines are the only place the text boxes get their enabled state.
        If cbxLargeTextPopup.Checked Then
            tbxPopupThreshold.Enabled = True
            tbxMaxFieldLength.Enabled = True
        Else
            tbxPopupThreshold.Enabled = False
            tbxMaxFieldLength.Enabled = False
        End If

        If cbxImagePopup.Checked Then
            tbxImagePercentSize.Enabled = True
        Else
            tbxImagePercentSize.Enabled = False
        End If

        Dim themes() As ThemeProperties = DesignTemplateHelper.GetAvailableThemes(DesignerApplicationSettings.Current.Theme)

        ' Fills the page location list and selects the saved location.
        PopulatePageLocationList()

        ' Lets the form's KeyDown handler see F1 before the focused control does.
        Me.KeyPreview = True
    End Sub

    ''' <summary>
    ''' Checking sample controls forces the filter and search boxes off and disables them.
    ''' Unchecking re-enables them, and only on the first call (firstTime True) are their saved
    ''' values restored. So turning sample controls on and then off leaves both boxes unchecked.
    ''' </summary>
    Private Sub InitializeFilterAndSearch(ByVal firstTime As Boolean)
        If cbxSampleControls.Checked Then
            cbxFilterControl.Checked = False
            cbxFilterControl.Enabled = False
            cbxSearchable.Checked = False
            cbxSearchable.Enabled = False
        Else
            cbxFilterControl.Enabled = True
            cbxSearchable.Enabled = True
            If firstTime Then
                cbxFilterControl.Checked = DesignerApplicationSettings.Current.Filterable
                cbxSearchable.Checked = DesignerApplicationSettings.Current.Searchable
            End If
        End If
    End Sub

    ''' <summary>
    ''' Set just before a licence handler unchecks its own box, so the nested CheckedChanged call
    ''' skips the message. It is cleared again in both the nested and the outer call.
    ''' </summary>
    Dim ignoreCheckChanged As Boolean = False
#End Region

    Private Sub cbxSampleControls_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles cbxSampleControls.CheckedChanged
        InitializeFilterAndSearch(False)
    End Sub

    ''' <summary>
    ''' Without the Ajax licence, a user check shows the message, sets the flag and unchecks the
    ''' box. That re-enters this handler, which sees the flag, skips the message, clears the flag
    ''' and disables the text boxes. The outer call then clears the flag again and disables them
    ''' too.
    ''' </summary>
    Private Sub cbxLargeTextPopup_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles cbxLargeTextPopup.CheckedChanged
        If Not LicenseManager.IsFeatureEnabled(LicenseManager.Features.Ajax) Then
            If Not ignoreCheckChanged Then
                MessageBox.Show("Ajax Large Text Pop-up is not available in this Edition of GalvaVik Designer. " & _
                  "You can upgrade your Edition by contacting GalvaVik at 1 (555) 010-0199 or " & _
                  "sales@galvavik.example.", "Controlled Feature", MessageBoxButtons.OK, _
                  MessageBoxIcon.Information)
                ignoreCheckChanged = True
                cbxLargeTextPopup.Checked = False
            End If
            ignoreCheckChanged = False
        End If

        If cbxLargeTextPopup.Checked Then
            tbxPopupThreshold.Enabled = True
            tbxMaxFieldLength.Enabled = True
        Else
            tbxPopupThreshold.Enabled = False
            tbxMaxFieldLength.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same licence and enabling pattern as the large-text handler, applied to the image pop-up box
    ''' and its size text box.
    ''' </summary>
    Private Sub cbxImagePopup_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles cbxImagePopup.CheckedChanged
        If Not LicenseManager.IsFeatureEnabled(LicenseManager.Features.Ajax) Then
            If Not ignoreCheckChanged Then
                MessageBox.Show("Imaget Pop-up is not available in this Edition of GalvaVik Designer. " & _
                  "You can upgrade your Edition by contacting GalvaVik at 1 (555) 010-0199 or " & _
                  "sales@galvavik.example.", "Controlled Feature", MessageBoxButtons.OK, _
                  MessageBoxIcon.Information)
                ignoreCheckChanged = True
                cbxImagePopup.Checked = False
            End If
            ignoreCheckChanged = False
        End If

        If cbxImagePopup.Checked Then
            tbxImagePercentSize.Enabled = True
        Else
            tbxImagePercentSize.Enabled = False
        End If
    End Sub

#Region " Helper functions "
    ''' <summary>
    ''' True when either the designer context or the application functions treat the name as a
    ''' reserved folder. Both checks receive the same False argument.
    ''' </summary>
    Private Function IsReservedFolderName(ByVal folderName As String) As Boolean
        If (DesignerContext.IsReservedFolder(folderName, False) _
            Or ApplicationFunctions.IsReservedPageFolder(folderName, False)) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Null or empty names are allowed. Other names are compared by their invariant upper-case
    ''' form, so "shared" or "MENU PANELS" are rejected just like their exact spellings.
    ''' </summary>
    Private Function canPageBeAddedTo(ByVal folderName As String) As Boolean
        If IsNothing(folderName) OrElse folderName = "" Then
            Return True
        End If
        If StringUtils.InvariantUCase(folderName).Equals(StringUtils.InvariantUCase("Shared")) _
          OrElse StringUtils.InvariantUCase(folderName).Equals(StringUtils.InvariantUCase("Header and Footer")) _
          OrElse StringUtils.InvariantUCase(folderName).Equals(StringUtils.InvariantUCase("Menu Panels")) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' "&lt;Table Name&gt;" is always the first entry. Subfolders of the application directory
    ''' follow, minus reserved and excluded names. No folders are scanned when the directory is
    ''' empty.
    ''' </summary>
    Private Sub PopulatePageLocationList()
        Dim appFolder As String = ApplicationFunctions.GetApplicationDirectory()
        Dim currentFolder As String = DesignerApplicationSettings.Current.LayoutFileLocation
        Dim foundFolder As Boolean = False
        cmbPageLocation.Items.Add("<Table Name>")
        If appFolder <> "" Then
            For Each s As String In IO.Directory.GetDirectories(appFolder)
                Dim folderName As String = IO.Path.GetFileName(s)
                If Not IsReservedFolderName(folderName) AndAlso canPageBeAddedTo(folderName) Then
                    cmbPageLocation.Items.Add(folderName)
                End If
            Next
        End If

        ' A saved location that is neither empty nor reserved stays selectable even when no
        ' matching folder exists on disk, because it is added to the list. Otherwise "<Table
        ' Name>" is selected.
        If Not (currentFolder = "") And Not (IsReservedFolderName(currentFolder)) Then
            If Not cmbPageLocation.Items.Contains(currentFolder) Then
                cmbPageLocation.Items.Add(currentFolder)
            End If
            cmbPageLocation.SelectedItem = currentFolder
        Else
            cmbPageLocation.SelectedItem = "<Table Name>"
        End If
    End Sub

#End Region


#Region "Button Callbacks "
    ''' <summary>
    ''' Copies the designer-wide defaults from DesignerSettings.Current into the controls. Nothing
    ''' is stored until OK or Apply As Default. cbxSampleControls is set last, so if it turns on,
    ''' its handler unchecks and disables the filter and search boxes set just above.
    ''' </summary>
    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' table pages to create
        cbxEditTable.Checked = (DesignerSettings.Current.StdPages.IndexOf("ET") >= 0)
        cbxViewTable.Checked = (DesignerSettings.Current.StdPages.IndexOf("VT") >= 0)

        ' record pages to create
        cbxAddRecord.Checked = (DesignerSettings.Current.StdPages.IndexOf("AR") >= 0)
        cbxEditRecord.Checked = (DesignerSettings.Current.StdPages.IndexOf("ER") >= 0)
        cbxViewRecord.Checked = (DesignerSettings.Current.StdPages.IndexOf("VR") >= 0)

        ' display for each field
        cbxCategorization.Checked = DesignerSettings.Current.Categorizable
        cbxFilterControl.Checked = DesignerSettings.Current.Filterable
        cbxDateSelector.Checked = DesignerSettings.Current.GenerateDateSelector
        cbxLargeListSelector.Checked = DesignerSettings.Current.GenerateLargeListSelector
        cbxSearchable.Checked = DesignerSettings.Current.Searchable
        cbxSortable.Checked = DesignerSettings.Current.Sortable
        cbxSampleControls.Checked = DesignerSettings.Current.DefaultSearchAndOneToMany

        ' Unlike loading, a default location that is missing from the list is not added, and
        ' "<Table Name>" is selected instead.
        If cmbPageLocation.Items.Contains(DesignerSettings.Current.LayoutFileLocation) Then
            cmbPageLocation.SelectedItem = DesignerSettings.Current.LayoutFileLocation
        Else
            cmbPageLocation.SelectedItem = "<Table Name>"
        End If

        ' The framework check still reads the application's own framework version, not the default
        ' one. The pop-up sizes are reset only under the Ajax licence.
        If LicenseManager.IsFeatureEnabled(LicenseManager.Features.Ajax) Then
            cbxLargeTextPopup.Checked = DesignerSettings.Current.EnablePopupForStringFields
            cbxImagePopup.Checked = DesignerSettings.Current.EnablePopupForImageFields

            If (DesignerApplicationSettings.Current.FrameworkVersion <> DesignerSettings.WhichFrameworkVersion.v1_0) _
                AndAlso (DesignerApplicationSettings.Current.FrameworkVersion <> DesignerSettings.WhichFrameworkVersion.v1_1) _
                Then

                cbxSmoothPanelUpdate.Checked = DesignerSettings.Current.SmoothPanelUpdate

            End If

            tbxMaxFieldLength.Text = DesignerSettings.Current.FieldMaxLength
            tbxPopupThreshold.Text = DesignerSettings.Current.PopupThreshold
            tbxImagePercentSize.Text = DesignerSettings.Current.ImagePercentSize
        End If

        If LicenseManager.IsFeatureEnabled(LicenseManager.Features.IncrementDecrementButton) Then
            cbxIncrementDecrement.Checked = DesignerSettings.Current.GenerateIncrementDecrementButtons
        End If

    End Sub

    ''' <summary>
    ''' Builds the page codes in the fixed order ET, VT, AR, ER, VR, adding a comma only before a
    ''' code that is not first. For example, Edit Table plus View Record gives "ET,VR", and no
    ''' checked boxes gives "".
    ''' </summary>
    Private Function GetStandardPagesString() As String
        Dim stdPagesString As String = ""
        If cbxEditTable.Checked Then
            stdPagesString &= "ET"
        End If
        If cbxViewTable.Checked Then
            If (stdPagesString.Length > 0) Then
                stdPagesString &= ","
            End If
            stdPagesString &= "VT"
        End If
        If cbxAddRecord.Checked Then
            If (stdPagesString.Length > 0) Then
                stdPagesString &= ","
            End If
            stdPagesString &= "AR"
        End If
        If cbxEditRecord.Checked Then
            If (stdPagesString.Length > 0) Then
                stdPagesString &= ","
            End If
            stdPagesString &= "ER"
        End If
        If cbxViewRecord.Checked Then
            If (stdPagesString.Length > 0) Then
                stdPagesString &= ","
            End If
            stdPagesString &= "VR"
        End If

        Return stdPagesString
    End Function

    ''' <summary>
    ''' Setting DialogResult closes the modal dialog with OK, and that happens only when
    ''' saveSettings returns without throwing.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles btnOk.Click
        ' Save all setting
        Try
            saveSettings()
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Failed Saving Application Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the controls into the application settings. Generation-affecting values are compared
    ''' with the stored ones before they are overwritten, and any difference sets RegenerateAll.
    ''' </summary>
    Private Sub saveSettings()
        Try
            ' For application settings
            DesignerApplicationSettings.Current.StdPages = GetStandardPagesString()

            DesignerApplicationSettings.Current.Categorizable = cbxCategorization.Checked
            DesignerApplicationSettings.Current.Filterable = cbxFilterControl.Checked
            Dim appInfo As AppInfoSettings
            ' Records a date selector change so the selector-control change event can be raised
            ' after the new value is stored.
            Dim raiseEvent_F As Boolean = False
            If DesignerApplicationSettings.Current.GenerateDateSelector <> cbxDateSelector.Checked Then
                raiseEvent_F = True
                DesignerApplicationSettings.Current.RegenerateAll = True
            End If
            ' This comparison must run before the assignments below and the appInfo updates, or
            ' the old values would already be gone. The pop-up fields are compared even without
            ' the Ajax licence, which is why their controls are always filled in.
            If AppInfoSettings.GetApplicationSettings.PopupThreshold <> tbxPopupThreshold.Text _
              OrElse AppInfoSettings.GetApplicationSettings.FieldMaxLength <> tbxMaxFieldLength.Text _
              OrElse AppInfoSettings.GetApplicationSettings.ImagePercentSize <> tbxImagePercentSize.Text _
              OrElse AppInfoSettings.GetApplicationSettings.EnablePopupForImageFields <> cbxImagePopup.Checked _
              OrElse AppInfoSettings.GetApplicationSettings.EnablePopupForStringFields <> cbxLargeTextPopup.Checked _
              OrElse AppInfoSettings.GetApplicationSettings.SmoothPanelUpdate <> cbxSmoothPanelUpdate.Checked _
              OrElse DesignerApplicationSettings.Current.GenerateLargeListSelector <> cbxLargeListSelector.Checked Then
                DesignerApplicationSettings.Current.RegenerateAll = True
            End If
            DesignerApplicationSettings.Current.GenerateDateSelector = cbxDateSelector.Checked
            DesignerApplicationSettings.Current.GenerateLargeListSelector = cbxLargeListSelector.Checked

            ' Raised only after GenerateDateSelector holds the new value.
            If raiseEvent_F Then
                Designer.TableProperties.TabUtils.RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.SelectorControl, EntityChangeEventArgs.EntityAction.Changed, "", False)
            End If

            DesignerApplicationSettings.Current.Searchable = cbxSearchable.Checked
            DesignerApplicationSettings.Current.Sortable = cbxSortable.Checked
            DesignerApplicationSettings.Current.DefaultSearchAndOneToMany = cbxSampleControls.Checked
            ' The list holds only strings, so the selected item converts directly.
            DesignerApplicationSettings.Current.LayoutFileLocation = CType(cmbPageLocation.SelectedItem, String)

            appInfo = AppInfoSettings.GetApplicationSettings

            Dim updateConfigFile As Boolean = False

            ' Pop-up values are written only under the Ajax licence. Each size falls back to the
            ' currently stored value when its text box holds bad input.
            If LicenseManager.IsFeatureEnabled(LicenseManager.Features.Ajax) Then

                appInfo.EnablePopupForStringFields = cbxLargeTextPopup.Checked
                appInfo.EnablePopupForImageFields = cbxImagePopup.Checked

                appInfo.PopupThreshold = validateInput(tbxPopupThreshold, Integer.Parse(appInfo.PopupThreshold))
                appInfo.FieldMaxLength = validateInput(tbxMaxFieldLength, Integer.Parse(appInfo.FieldMaxLength))
                appInfo.ImagePercentSize = validateInput(tbxImagePercentSize, Integer.Parse(appInfo.ImagePercentSize))

                If (DesignerApplicationSettings.Current.FrameworkVersion <> DesignerSettings.WhichFrameworkVersion.v1_0) _
                    AndAlso (DesignerApplicationSettings.Current.FrameworkVersion <> DesignerSettings.WhichFrameworkVersion.v1_1) _
                    Then

                    appInfo.SmoothPanelUpdate = cbxSmoothPanelUpdate.Checked

                End If

                ' Marks that appInfo received licensed changes and must be saved to its settings
                ' store.
                updateConfigFile = True
            End If

            If LicenseManager.IsFeatureEnabled(LicenseManager.Features.IncrementDecrementButton) Then
                ' Increment and Decrement Button
                DesignerApplicationSettings.Current.GenerateIncrementDecrementButtons = cbxIncrementDecrement.Checked

                updateConfigFile = True
            End If

            ' Without either licence, appInfo is left unmodified and nothing is saved.
            If updateConfigFile Then
                appInfo.SaveAppSettings()
            End If
        Catch ex As Exception
            ' Errors are shown here and not rethrown, so callers such as btnOk_Click carry on
            ' after the message.
            MessageBox.Show(ex.Message, "Failed Saving Application Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the parsed box value when it is a non-negative integer. Otherwise it returns the
    ''' default and writes it back into the box, so the user sees the value actually used. For
    ''' example, "abc" or "-3" with a default of 50 both yield 50, while "0" is accepted.
    ''' </summary>
    Private Function validateInput(ByVal txtbox As IntegerTextBox, ByVal defaultValue As Integer) As Integer
        Dim value As Integer = defaultValue
        Try
            value = Integer.Parse(txtbox.Text)
            If (value < 0) Then
                Throw New Exception
            End If
        Catch ex As Exception
            value = defaultValue
            txtbox.Text = CStr(defaultValue)
        End Try

        Return value
    End Function

    ''' <summary>
    ''' Becomes True only after Apply As Default finishes without an exception.
    ''' </summary>
    Dim _appliedAsDefault As Boolean = False

    ''' <summary>
    ''' Saves to the application first, then copies the same control values into
    ''' DesignerSettings.Current as the defaults for other applications.
    ''' </summary>
    Private Sub btnApplyAsDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles btnApplyAsDefault.Click
        ' Save all setting
        Try
            saveSettings()

            ' For application settings
            DesignerSettings.Current.StdPages = GetStandardPagesString()

            DesignerSettings.Current.Categorizable = cbxCategorization.Checked
            DesignerSettings.Current.Filterable = cbxFilterControl.Checked
            DesignerSettings.Current.GenerateDateSelector = cbxDateSelector.Checked
            DesignerSettings.Current.GenerateLargeListSelector = cbxLargeListSelector.Checked
            DesignerSettings.Current.Searchable = cbxSearchable.Checked
            DesignerSettings.Current.Sortable = cbxSortable.Checked
            DesignerSettings.Current.DefaultSearchAndOneToMany = cbxSampleControls.Checked
            DesignerSettings.Current.LayoutFileLocation = CType(cmbPageLocation.SelectedItem, String)

            If LicenseManager.IsFeatureEnabled(LicenseManager.Features.Ajax) Then

                DesignerSettings.Current.EnablePopupForStringFields = cbxLargeTextPopup.Checked
                DesignerSettings.Current.EnablePopupForImageFields = cbxImagePopup.Checked

                If (DesignerApplicationSettings.Current.FrameworkVersion <> DesignerSettings.WhichFrameworkVersion.v1_0) _
                    AndAlso (DesignerApplicationSettings.Current.FrameworkVersion <> DesignerSettings.WhichFrameworkVersion.v1_1) _
                    Then

                    DesignerSettings.Current.SmoothPanelUpdate = cbxSmoothPanelUpdate.Checked

                End If

                ' The fallback values are read from the info settings that saveSettings has just
                ' updated, so bad input falls back to the value just stored. The boxes have
                ' already been corrected by that call.
                DesignerSettings.Current.FieldMaxLength = validateInput(tbxMaxFieldLength, Integer.Parse(AppInfoSettings.GetApplicationSettings.FieldMaxLength))
                DesignerSettings.Current.PopupThreshold = validateInput(tbxPopupThreshold, Integer.Parse(AppInfoSettings.GetApplicationSettings.PopupThreshold))
                DesignerSettings.Current.ImagePercentSize = validateInput(tbxImagePercentSize, Integer.Parse(AppInfoSettings.GetApplicationSettings.ImagePercentSize))

            End If

            If LicenseManager.IsFeatureEnabled(LicenseManager.Features.IncrementDecrementButton) Then
                DesignerSettings.Current.GenerateIncrementDecrementButtons = cbxIncrementDecrement.Checked
            End If

            _appliedAsDefault = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Failed Saving Application Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles btnHelp.Click
        HelpLauncher.ShowHelpTopic(Me, "ApplicationWizardOptions")
    End Sub

    ''' <summary>
    ''' Despite its name, this handles KeyDown and relies on KeyPreview. F1 with no Shift, Control
    ''' or Alt opens help by clicking the help button.
    ''' </summary>
    Private Sub Dialog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles MyBase.KeyDown
        If e.KeyData = Keys.F1 AndAlso Not e.Shift AndAlso Not e.Control AndAlso Not e.Alt Then btnHelp.PerformClick()
    End Sub

    Private Sub cbxSmoothPanelUpdate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cbxSmoothPanelUpdate.CheckedChanged

        ' Unchecks the box when Ajax is unlicensed or the application targets framework 1.0 or
        ' 1.1, using the same flag pattern as the pop-up handlers. The message mentions only the
        ' framework version.
        If Not LicenseManager.IsFeatureEnabled(LicenseManager.Features.Ajax) _
            Or DesignerApplicationSettings.Current.FrameworkVersion = DesignerSettings.WhichFrameworkVersion.v1_0 _
            OrElse DesignerApplicationSettings.Current.FrameworkVersion = DesignerSettings.WhichFrameworkVersion.v1_1 _
            Then

            If Not ignoreCheckChanged Then
                Dim warningMessage As String = "Ajax Smooth Panel Update is not available in versions of .NET before 2.0."
                MessageBox.Show(warningMessage, "Controlled Feature", MessageBoxButtons.OK, _
                  MessageBoxIcon.Information)
                ignoreCheckChanged = True
                cbxSmoothPanelUpdate.Checked = False
            End If
            ignoreCheckChanged = False
        End If
    End Sub

    Private Sub cbxIncrementDecrement_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cbxIncrementDecrement.CheckedChanged
        ' Unchecks the box when the feature is unlicensed, using the same flag pattern. No other
        ' control depends on this box.
        If Not LicenseManager.IsFeatureEnabled(LicenseManager.Features.IncrementDecrementButton) Then
            If Not ignoreCheckChanged Then
                MessageBox.Show("Increment and Decrement buttons is not available in this Edition of GalvaVik Designer. " & _
                  "You can upgrade your Edition by contacting GalvaVik at 1 (555) 010-0199 or " & _
                  "sales@galvavik.example.", "Controlled Feature", MessageBoxButtons.OK, _
                  MessageBoxIcon.Information)
                ignoreCheckChanged = True
                cbxIncrementDecrement.Checked = False
            End If
            ignoreCheckChanged = False
        End If
    End Sub
#End Region

End Class

End Namespace
