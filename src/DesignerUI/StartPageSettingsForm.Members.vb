Imports System.IO
Imports GalvaVik.Designer

Namespace DesignerUI
Partial Friend Class StartPageSettingsForm

    ''' <summary>The option of the application settings (AppInfo.xml) that holds the forbidden page.</summary>
    Private Const ForbiddenPageOption As String = "ForbiddenPage"

    Private Sub StartPageSettingsForm_Load(ByVal sender As Object, ByVal e As EventArgs)
        KeyPreview = True
        AcceptButton = _okButton
        _cancelButton.DialogResult = DialogResult.Cancel
        CancelButton = _cancelButton
        ' The lists are filled as the dialog opens; Activated then finds them filled.
        If Not _initialized Then
            RefreshCleanup()
            _initialized = True
        End If
    End Sub

    Private Sub StartPageSettingsForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.F1 Then
            HelpLauncher.ShowHelpTopic(Me, "ConfigureStartPage")
            e.Handled = True
        End If
    End Sub

    Private Sub StartPageSettingsForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        If DialogResult = DialogResult.OK Then
            MessageHub.PostMessage(MessageHub.MessageLevel.Success, "The start page settings were saved.", MessageHub.MessagePriority.High, False)
        End If
    End Sub

    ''' <summary>
    ''' Fills every list with the application's pages (as URLs relative to the application folder,
    ''' "Shared/Default.aspx"), leaving out the shared utility pages of GetPageFilePaths, and selects
    ''' the pages the application now names.
    ''' </summary>
    Private Sub RefreshCleanup()
        Dim excluded As New Hashtable(StringComparer.OrdinalIgnoreCase)
        For Each pagePath As String In GetPageFilePaths()
            ' The project shows the application folder as "Presentation Layer (Pages)".
            excluded(pagePath.Replace("Presentation Layer (Pages)\", "").Replace("\", "/")) = True
        Next
        Dim pages As New ArrayList()
        Dim appDirectory As String = ApplicationFunctions.GetApplicationDirectory()
        For Each file As String In ApplicationFunctions.GetFilesOfPattern(appDirectory, "*.aspx", True)
            Dim page As String = file.Substring(appDirectory.Length).Replace("\", "/").TrimStart("/"c)
            If excluded.ContainsKey(page) Then Continue For
            pages.Add(page)
        Next
        ' A page not built yet is listed by its layout with the page definition beside it.
        For Each layout As String In ApplicationFunctions.GetFilesOfPattern(appDirectory, "*.html", True)
            Dim page As String = Path.ChangeExtension(layout, ".aspx").Substring(appDirectory.Length).Replace("\", "/").TrimStart("/"c)
            If Not pages.Contains(page) AndAlso Not excluded.ContainsKey(page) AndAlso ApplicationFunctions.IsPageLayout(layout) Then pages.Add(page)
        Next
        pages.Sort(StringComparer.OrdinalIgnoreCase)

        FillPageList(_startPageComboBox, pages, DesignerContext.GetDefaultPage())
        FillPageList(_errorPageComboBox, pages, DesignerContext.GetConfigValueKey7())
        FillPageList(_forbiddenPageComboBox, pages, AppInfoSettings.Current.GetOptionString(ForbiddenPageOption, Nothing, ""))
        FillPageList(_signInPageComboBox, pages, DesignerContext.GetConfigValueKey6())
        FillPageList(_signOutPageComboBox, pages, ApplicationFunctions.GetSignedOutPage())
        ValidatePages(Me, EventArgs.Empty)
    End Sub

    Private Sub FillPageList(ByVal cmb As ComboBox, ByVal pages As ArrayList, ByVal current As String)
        cmb.Items.Clear()
        cmb.Items.AddRange(pages.ToArray())
        SetSelectedIndex(cmb, If(current, ""))
    End Sub

    ''' <summary>A page that is named must exist in the application folder, built or as its layout; an empty choice is allowed.</summary>
    Private Sub CheckPage(ByVal cmb As ComboBox)
        Dim page As String = cmb.Text.Trim()
        Dim pagePath As String = Path.Combine(ApplicationFunctions.GetApplicationDirectory(), page.Replace("/"c, Path.DirectorySeparatorChar))
        If page <> "" AndAlso Not File.Exists(pagePath) AndAlso Not File.Exists(Path.ChangeExtension(pagePath, ".html")) Then
            _errorProvider.SetError(cmb, "The page " & page & " does not exist in the application.")
        Else
            _errorProvider.SetError(cmb, "")
        End If
    End Sub

    Private Sub StartPageComboBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        CheckPage(_startPageComboBox)
        ValidatePages(sender, e)
    End Sub

    Private Sub ErrorPageComboBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        CheckPage(_errorPageComboBox)
        ValidatePages(sender, e)
    End Sub

    Private Sub ForbiddenPageComboBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        CheckPage(_forbiddenPageComboBox)
        ValidatePages(sender, e)
    End Sub

    Private Sub SignInPageComboBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        CheckPage(_signInPageComboBox)
    End Sub

    ''' <summary>OK is offered only while every named page exists.</summary>
    Private Sub ValidatePages(ByVal sender As Object, ByVal e As EventArgs)
        Dim valid As Boolean = True
        For Each cmb As ComboBox In New ComboBox() {_startPageComboBox, _errorPageComboBox, _forbiddenPageComboBox, _signInPageComboBox, _signOutPageComboBox}
            If _errorProvider.GetError(cmb) <> "" Then valid = False
        Next
        _okButton.Enabled = valid
    End Sub

    ''' <summary>
    ''' Writes the choices where the application reads them: the start, error and sign-in pages
    ''' into its configuration, the sign-in, signed-out and forbidden pages into its settings.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        CheckPage(_signOutPageComboBox)
        ValidatePages(sender, e)
        If Not _okButton.Enabled Then Return
        DesignerContext.SetDefaultPage(_startPageComboBox.Text.Trim())
        DesignerContext.SetConfigValueKey7(_errorPageComboBox.Text.Trim())
        DesignerContext.SetConfigValueKey6(_signInPageComboBox.Text.Trim())
        ApplicationFunctions.SetSignInPage(_signInPageComboBox.Text.Trim())
        ApplicationFunctions.SetSignedOutPage(_signOutPageComboBox.Text.Trim())
        Dim settings As AppInfoSettings = AppInfoSettings.Current
        settings.SetOptionValue(ForbiddenPageOption, _forbiddenPageComboBox.Text.Trim(), Nothing)
        settings.SaveAppSettings()
        DialogResult = DialogResult.OK
        Close()
    End Sub

End Class
End Namespace
