Imports System.IO
Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI

''' <summary>
''' The Tools, Customize and Help jobs (application options, start pages, e-mail server, About),
''' through the forms their menu handlers open, on a small open application (its folder with a
''' Web.config, AppInfo.xml and a few pages). The forms are shown modeless. Needs a display.
''' </summary>
Public Class JobsOptsTests
    Implements IDisposable

    Private ReadOnly _app As String = Path.Combine(Path.GetTempPath(), "gvopts_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_app, "Shared"))
        Directory.CreateDirectory(Path.Combine(_app, "Orders"))
        File.WriteAllText(Path.Combine(_app, "Web.config"), "<configuration><appSettings /></configuration>")
        File.WriteAllText(Path.Combine(_app, "AppInfo.xml"), "<AppInfo><FrameworkVersion>3.5</FrameworkVersion></AppInfo>")
        File.WriteAllText(Path.Combine(_app, "Shared", "Default.aspx"), "")
        File.WriteAllText(Path.Combine(_app, "Shared", "LargeListSelector.aspx"), "")
        File.WriteAllText(Path.Combine(_app, "Orders", "ShowOrders.aspx"), "")
        SessionState.Item("AppDirectory") = _app
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        SessionState.Remove("AppDirectory")
        Directory.Delete(_app, True)
    End Sub

    ' Job 19, Tools > Application Generation Options: OK stores the pages to create per table.
    <Fact>
    Public Sub ApplicationOptionsOkStoresThePagesToCreateInTheApplication()
        Using dialog As New ApplicationOptionsDialog()
            dialog.Show()
            dialog.cbxEditTable.Checked = True
            dialog.cbxViewTable.Checked = False
            dialog.cbxAddRecord.Checked = False
            dialog.cbxEditRecord.Checked = False
            dialog.cbxViewRecord.Checked = True
            ' Sample search and one-to-many controls take the place of the filter and search boxes.
            dialog.cbxSampleControls.Checked = False
            dialog.cbxFilterControl.Checked = True
            dialog.cbxSampleControls.Checked = True
            Assert.False(dialog.cbxFilterControl.Checked)
            Assert.False(dialog.cbxFilterControl.Enabled)
            dialog.btnOk.PerformClick()
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using
        Dim settings As AppInfoSettings = AppInfoSettings.GetApplicationSettings(_app)
        Assert.Equal("ET,VR", settings.GetOptionString("StdPages", Nothing, ""))
        Assert.False(settings.GetOptionBoolean("Filterable", Nothing, True))
    End Sub

    ' Job 20, Tools > Configure Start Page: the lists offer the application's own pages as the
    ' dialog opens, and OK writes the choices into Web.config; a page that does not exist blocks OK.
    <Fact>
    Public Sub StartPagesAreChosenAmongTheApplicationPagesAndWrittenToWebConfig()
        Using form As New StartPageSettingsForm()
            form.Show()
            Assert.Equal(New Object() {"Orders/ShowOrders.aspx", "Shared/Default.aspx"}, form._startPageComboBox.Items.Cast(Of Object)().ToArray())
            Assert.Equal("Shared/Default.aspx", form._startPageComboBox.Text)
            form._errorPageComboBox.Text = "Shared/Missing.aspx"
            Assert.False(form._okButton.Enabled)
            form._errorPageComboBox.Text = ""
            form._startPageComboBox.Text = "Orders/ShowOrders.aspx"
            form._okButton.PerformClick()
            Assert.Equal(DialogResult.OK, form.DialogResult)
        End Using
        Assert.Equal("Orders/ShowOrders.aspx", DesignerContext.GetDefaultPage())
    End Sub

    ' Faults mended: a page File > New > Page made and no build has generated yet (its layout and
    ' page definition) is offered and may be chosen; a page the application does not name yet
    ' (here the sign-in page) is left unset, not set to the first page of the list.
    <Fact>
    Public Sub APageNotBuiltYetIsOfferedAndAnUnnamedPageStaysUnset()
        File.WriteAllText(Path.Combine(_app, "Orders", "EditOrders.html"), "<html><body></body></html>")
        File.WriteAllText(Path.Combine(_app, "Orders", "EditOrders.xml"), "<ComponentDefinition><Self GenerateDirectory=""Orders"" Name=""EditOrders"" Layout=""Orders\EditOrders.html"" Type=""Page"" /></ComponentDefinition>")
        Using form As New StartPageSettingsForm()
            form.Show()
            Assert.Contains("Orders/EditOrders.aspx", form._startPageComboBox.Items.Cast(Of String)())
            Assert.Equal("", form._signInPageComboBox.Text)
            form._startPageComboBox.Text = "Orders/EditOrders.aspx"
            Assert.True(form._okButton.Enabled)
        End Using
    End Sub

    ' Job 21, Tools > E-mail Server Setup: the SMTP settings go into the mail settings of Web.config
    ' and come back into the form; credentials only with basic authentication.
    <Fact>
    Public Sub EmailServerSettingsAreSavedInWebConfigAndReadBack()
        Using form As New EmailServerSetupForm()
            form.Show()
            form.EmailAddressTextBoxField.Text = "shop@example.com"
            form.HostTextBoxField.Text = "smtp.example.com"
            form.PortNumberTextBoxField.Text = "587"
            form.BasicAuthenticationRadioField.Checked = True
            form.UserNameTextBoxField.Text = "shop"
            form.PasswordTextBoxField.Text = "secret"
            form.OkButtonField.PerformClick()
            Assert.Equal(DialogResult.OK, form.DialogResult)
        End Using
        Dim config As String = File.ReadAllText(Path.Combine(_app, "Web.config"))
        Assert.Contains("host=""smtp.example.com""", config)
        Assert.Contains("userName=""shop""", config)
        Using form As New EmailServerSetupForm()
            form.Show()
            Assert.Equal("shop@example.com", form.EmailAddressTextBoxField.Text)
            Assert.Equal("587", form.PortNumberTextBoxField.Text)
            Assert.True(form.UserNameTextBoxField.Enabled)
            form.DefaultCredentialsRadioField.Checked = True
            Assert.False(form.UserNameTextBoxField.Enabled)
        End Using
    End Sub

    ' Tools > Configure Email Server Connection: the menu sizes the item as the item measures
    ' itself (Mono asks only an item with a MeasureItem handler), and in that size its text is
    ' drawn on one line, not over its neighbours.
    <Fact>
    Public Sub EmailServerMenuItemDrawsItsTextOnOneLine()
        Using form As New DesignerUI.Main.MainForm(New String() {})
            Dim item As MenuItem = form.miTools_EmailServerSetup
            Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            Dim asked As Reflection.PropertyInfo = GetType(MenuItem).GetProperty("MeasureEventDefined", flags)
            If asked IsNot Nothing Then Assert.True(CBool(asked.GetValue(item, Nothing)))
            ' Drawn on a window, as the menu is (a bitmap's text is laid out otherwise), and read back.
            Using sheet As New Form() With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual, .Bounds = New Drawing.Rectangle(0, 0, 400, 60)}
                sheet.Show()
                Application.DoEvents()
                Using screen As Drawing.Graphics = sheet.CreateGraphics(), picture As New Drawing.Bitmap(400, 60)
                    Dim size As New MeasureItemEventArgs(screen, item.Index)
                    GetType(MenuItem).GetMethod("OnMeasureItem", flags).Invoke(item, New Object() {size})
                    screen.Clear(Drawing.Color.White)
                    Dim bounds As New Drawing.Rectangle(0, 20, size.ItemWidth, size.ItemHeight)
                    GetType(MenuItem).GetMethod("OnDrawItem", flags).Invoke(item, New Object() {New DrawItemEventArgs(screen, SystemInformation.MenuFont, bounds, item.Index, DrawItemState.None)})
                    Using copy As Drawing.Graphics = Drawing.Graphics.FromImage(picture)
                        copy.CopyFromScreen(sheet.PointToScreen(Drawing.Point.Empty), Drawing.Point.Empty, picture.Size)
                    End Using
                    ' The rows the text (right of the image) is drawn on: one line of the menu font.
                    Dim rows As New List(Of Integer)
                    For y As Integer = 0 To picture.Height - 1
                        For x As Integer = 24 To picture.Width - 1
                            If picture.GetPixel(x, y).GetBrightness() < 0.5 Then rows.Add(y) : Exit For
                        Next
                    Next
                    Assert.InRange(rows.Max() - rows.Min(), 1, SystemInformation.MenuFont.Height)
                End Using
            End Using
        End Using
    End Sub

    ' Job 42, Help > About: edition and version; no licence, so no product key.
    <Fact>
    Public Sub AboutShowsEditionAndVersionAndNoKeyWithoutALicence()
        Using about As New AboutForm()
            about.Show()
            Assert.Equal(If(EditionManager.GetEdition(), ""), about.EditionLabel.Text)
            Assert.Equal("Version " & SharedUtils.GetVersionMajorMinorBuild(), about.VersionLabel.Text)
            Assert.Equal("", about.LicenseKeyTextBox.Text)
            Assert.True(about.LicenseKeyTextBox.ReadOnly)
        End Using
    End Sub

    ' Job 22, Tools > Role-Based Security: the wizard opens on its security type step; with None
    ' chosen, Next leads straight to Finish, which writes the choice into Web.config and no user
    ' table.
    <Fact>
    Public Sub SecurityWizardStartsWithTheSecurityTypeAndNoneGoesToFinish()
        Dim messages As New List(Of String)
        Using owner As New Main.MainForm(New String() {}), finishState As New Form(), watchdog As New Timer(),
              wizard As New RoleBasedSecurityWizard(RoleBasedSecurityWizard.EditMode.EditAppliction, finishState)
            watchdog.Interval = 1000
            AddHandler watchdog.Tick, Sub() TestWindows.CloseMessageBoxes(messages)
            watchdog.Start()
            wizard.Show()
            Assert.Equal(7, wizard.Steps.Count)
            Dim securityStep As SecurityModeStep = Assert.IsType(Of SecurityModeStep)(wizard.GetCurrentStep())
            securityStep.rbtnNoneSecurity.Checked = True
            CType(wizard.WizardNextButton, Button).PerformClick()
            Assert.IsType(Of RBSFinishStep)(wizard.GetCurrentStep())
            CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
        End Using
        Assert.Empty(messages)
        Dim settings As String = File.ReadAllText(Path.Combine(_app, "Web.config"))
        Assert.Contains("key=""ProprietorySecurity"" value=""None""", settings)
        Assert.DoesNotContain("UserIdentityTableClassName", settings)
    End Sub

    ' Job 34, Customize > Code Customization Wizard, as the Application Explorer's right-click Code
    ' Customizations opens it (modal): the dialog holds the wizard, which opens on its introduction
    ' step; Cancel closes it.
    <Fact>
    Public Sub CodeCustomizationWizardOpensOnItsIntroduction()
        Using owner As New Main.MainForm(New String() {})
            Dim shown As CustomizationWizardDialog = Nothing
            JobsDbTests.WhenShown(Of CustomizationWizardDialog)(Sub(dialog)
                                                                    shown = dialog
                                                                    Assert.Same(dialog, CustomizationWizardDialog.CurrentDialog)
                                                                    Assert.Equal(4, dialog.Wizard.Steps.Count)
                                                                    Assert.Same(dialog.Wizard.GetStep(CustomizationWizard.IntroductionStepName), dialog.Wizard.GetCurrentStep())
                                                                    ' Escape (the wizard's Cancel) closes the dialog and keeps its size for the next time.
                                                                    dialog.CancelButton.PerformClick()
                                                                End Sub)
            owner.objTreeView.CodeCustomizationsItem.PerformClick()
            Assert.NotNull(shown)
            Assert.Null(CustomizationWizardDialog.CurrentDialog)
            Assert.Equal(shown.Size, owner.CustomizationWizardSize)
        End Using
    End Sub

    ' Job 35, Customize > Code Telescope: with an application open, the main window shows the
    ' Code Telescope tab.
    <Fact>
    Public Sub CodeTelescopeTabIsShownForTheOpenApplication()
        Using form As New Main.MainForm(New String() {})
            form.Show()
            form.objTreeView.OnCodeTelescopeClick(Nothing, EventArgs.Empty)
            Dim tab As Control = form.objMainTabControl.tabctrlTabs.SelectedTab
            Assert.Equal("tabpageCodeTelescope", tab.Name)
            Assert.IsType(Of CodeTelescopeControl)(tab.Controls(0))
        End Using
    End Sub

End Class
