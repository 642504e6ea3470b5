Imports System.IO
Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main

' The Help menu, the toolbar search box, Visual Studio and the Deploy menu as MainForm's handlers
' call them. No browser or Visual Studio here: the hand-over (WebBrowserUtils.Browse, Process.Start)
' fails and the program names what it was handing over in its error box, which is read and closed.
Public Class JobsHelpTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "gvhelp_" & Guid.NewGuid().ToString("N").Substring(0, 10))

    Public Sub Dispose() Implements IDisposable.Dispose
        SessionState.Remove("AppDirectory")
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ' The text of the first message box the action shows (closed at once), or Nothing.
    Private Shared Function ShownMessage(ByVal action As Action) As String
        Dim text As String = Nothing
        Using timer As New Timer()
            timer.Interval = 100
            AddHandler timer.Tick, Sub()
                                       Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                       If box Is Nothing Then Return
                                       If text Is Nothing Then text = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                                       box.Close()
                                   End Sub
            timer.Start()
            action()
        End Using
        Return text
    End Function

    ' The link Browse was handed: its error box starts "Error navigating to <link>.  Please try ...".
    Private Shared Function Browsed(ByVal action As Action) As String
        Dim text As String = ShownMessage(action)
        Assert.StartsWith("Error navigating to ", text)
        Return text.Substring(20, text.IndexOf(".  Please") - 20)
    End Function

    ' Job 36: Customize > Launch Visual Studio saves, then hands the application's solution file on.
    <Fact>
    Public Sub LaunchVisualStudioHandsOnTheApplicationsSolution()
        Dim app As String = Path.Combine(_folder, "Shop")
        Directory.CreateDirectory(app)
        File.WriteAllText(Path.Combine(app, "Shop.sln"), "")
        SessionState.Item("AppDirectory") = app
        Using form As New MainForm(New String() {})
            Assert.StartsWith("Unable to open " & Path.Combine(app, "Shop.sln") & " in Microsoft Visual Studio", _
                ShownMessage(Sub() form.miCustomize_LaunchVisualStudio.PerformClick()))
        End Using
    End Sub

    ' Job 37: each help part, Deploy's and Build's help items and the Customize tutorial open their own
    ' page of the version's online help, as the shipped HelpMap.xml maps them.
    <Fact>
    Public Sub HelpItemsOpenTheirOwnPagesOfTheOnlineHelp()
        Using form As New MainForm(New String() {})
            Dim items As New List(Of MenuItem) From {form.miHelp_Part_1, form.miHelp_Part_2, form.miHelp_Part_3, form.miHelp_Part_4, _
                form.miHelp_Part_5, form.miHelp_Part_6, form.miHelp_Part_7, form.miHelp_Part_8, form.miHelp_Part_9, form.miHelp_Part_10, _
                form.miDeploy_DeployToProduction, form.miDeploy_Troubleshooting, form.miBuild_RunDebugDialog, form.miCustomize_Tutorial}
            Dim pages As List(Of String) = items.Select(Function(item) Browsed(Sub() item.PerformClick())).ToList()
            Dim webHelp As String = "http://www.galvavik.example/Designer/" & SharedUtils.GetVersionMajorMinorBuild() & "/WebHelp/"
            Assert.All(pages, Sub(page) Assert.Matches("^" & Text.RegularExpressions.Regex.Escape(webHelp) & "\w+\.htm$", page))
            Assert.Equal(pages.Count, pages.Distinct().Count())
            ' A dialog's Help button opens its topic in the online help.
            Assert.Equal(webHelp & "GalvaVik_Designer_Help.htm#Creating_a_New_Page.htm", Browsed(Sub() HelpLauncher.ShowHelpTopic(form, "NewPage")))
        End Using
    End Sub

    ' Job 37: Help > Printable Manual is in the Help menu and opens the developer's guide.
    <Fact>
    Public Sub PrintableManualIsInTheHelpMenu()
        Using form As New MainForm(New String() {})
            Assert.Contains(form.miHelp_PrintableManual, form.miHelp.MenuItems.Cast(Of MenuItem)())
            Assert.EndsWith(".pdf", Browsed(Sub() form.miHelp_PrintableManual.PerformClick()))
        End Using
    End Sub

    ' Job 38: the search box searches the user forum, its words escaped for the address.
    <Fact>
    Public Sub SearchBoxSearchesTheUserForum()
        Using form As New MainForm(New String() {})
            form.tbxSearchString.Text = " C# & VB "
            Assert.StartsWith("http://sjc.galvavik.example/tool/mb?keywords=C%23+%26+VB&", Browsed(Sub() form.SearchOnline()))
        End Using
    End Sub

    ' Job 39: a page style in the designer's ApplicationThemes folder goes into the application:
    ' layouts into Shared, style sheets into the root, images into Images.
    <Fact>
    Public Sub ThemeIsInstalledFromTheLocalThemesFolder()
        Dim themeName As String = "Test" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim theme As String = Path.Combine(SharedUtils.GetCodePath(), "ApplicationThemes", themeName)
        Directory.CreateDirectory(theme)
        Try
            For Each name As String In New String() {"Dialog_Page", "Menu", "Menu_Item", "Other", "Page", "Record", "Table_View", "Footer", _
                    "Grand_Total_Row", "Page_Total_Row", "Search", "Header_Row", "Record_Row", "Range_Filter", "Date_Range_Filter"}
                File.WriteAllText(Path.Combine(theme, name & ".xml"), "<" & name & " />")
            Next
            File.WriteAllText(Path.Combine(theme, "Page.html"), "<html />")
            File.WriteAllText(Path.Combine(theme, "Styles.css"), "body {}")
            File.WriteAllText(Path.Combine(theme, "logo.gif"), "GIF89a")
            Dim app As String = Path.Combine(_folder, "Shop")
            Directory.CreateDirectory(app)
            ThemeInstaller.InstallTheme(themeName, app)
            Assert.Equal("<html />", File.ReadAllText(Path.Combine(app, "Shared", "Page.html")))
            Assert.True(File.Exists(Path.Combine(app, "Shared", "Date_Range_Filter.xml")))
            Assert.True(File.Exists(Path.Combine(app, "Styles.css")))
            Assert.True(File.Exists(Path.Combine(app, "Images", "logo.gif")))
        Finally
            Directory.Delete(theme, True)
        End Try
    End Sub

    ' Job 40: Help > Buy opens the buy page.
    <Fact>
    Public Sub BuyOpensTheBuyPage()
        Using form As New MainForm(New String() {})
            Assert.Equal("http://www.galvavik.example/buy", Browsed(Sub() form.miHelp_Buy.PerformClick()))
        End Using
    End Sub

    ' Job 43: Deploy > Edit Assembly Information writes the checked version and the other fields to
    ' the application's AssemblyInfo file and keeps the deployment folder in its settings.
    <Fact>
    Public Sub DeploymentOptionsWriteAssemblyInformationAndFolder()
        Dim app As String = Path.Combine(_folder, "Shop")
        Directory.CreateDirectory(app)
        File.WriteAllText(Path.Combine(app, "AssemblyInfo.vb"), "<Assembly: AssemblyProduct(""Shop"")>" & vbLf & "<Assembly: AssemblyVersion(""1.0.*"")>" & vbLf)
        SessionState.Item("AppDirectory") = app
        AppInfoSettings.Current.SetOptionValue("FrameworkVersion", "1.1", Nothing)
        Dim target As String = Path.Combine(_folder, "Deploy")
        Using form As New DeploymentOptionsForm()
            form.Show()
            Assert.Equal("1.0.*", form.VersionTextBoxField.Text)
            form.VersionTextBoxField.Text = " 2. 3.40"
            form.FolderTextBoxField.Text = target
            form.OkButtonField.PerformClick()
            Assert.Equal(DialogResult.OK, form.DialogResult)
        End Using
        Assert.Contains("AssemblyVersion(""2.3.40"")", File.ReadAllText(Path.Combine(app, "AssemblyInfo.vb")))
        Assert.Equal(target, AppInfoSettings.Current.GetOptionString("DefaultDeploymentFolder", Nothing, ""))
    End Sub

    ' Job 43: with "Generate MSI installer" on a 3.5 application, the shipped deployment templates
    ' become the application's solution, installer and web deployment projects in the deployment
    ' folder.
    <Fact>
    Public Sub DeploymentOptionsPrepareTheInstallerProjectsFromTheTemplates()
        Dim app As String = Path.Combine(_folder, "Shop")
        Directory.CreateDirectory(app)
        File.WriteAllText(Path.Combine(app, "AssemblyInfo.vb"), "<Assembly: AssemblyVersion(""1.0.0"")>" & vbLf)
        SessionState.Item("AppDirectory") = app
        SessionState.Item("AppShortName") = "Shop"
        AppInfoSettings.Current.SetOptionValue("FrameworkVersion", "3.5", Nothing)
        Dim target As String = Path.Combine(_folder, "Deploy")
        Try
            Using form As New DeploymentOptionsForm()
                form.Show()
                form.FolderTextBoxField.Text = target
                form.GenerateMsiInstallerCheckBoxField.Checked = True
                form.OkButtonField.PerformClick()
            End Using
            Dim solution As String = File.ReadAllText(Path.Combine(target, "Shop.sln"))
            Assert.Contains("""Shop""", solution)
            Assert.DoesNotContain("MyProjectName", solution)
            Assert.Contains("Shop_deploy", File.ReadAllText(Path.Combine(target, "Shop_deploy", "Shop_deploy.wdproj")))
            Dim installer As String = File.ReadAllText(Path.Combine(target, "Shop_setup", "Shop_setup.vdproj"))
            Assert.Contains("Shop.msi", installer)
            Assert.DoesNotContain("InstallerProductCode", installer)
        Finally
            SessionState.Remove("AppShortName")
        End Try
    End Sub

    ' Generate Deployment Installer on a new application of the wizard's default
    ' framework (2.0): its project file (from the project template) gives the application's own
    ' deployment solution the project's GUID, and the installer projects go into the chosen folder.
    <Fact>
    Public Sub DeploymentInstallerOfANewFramework20ApplicationIsWrittenIntoTheChosenFolder()
        Dim app As String = Path.Combine(_folder, "Shop")
        WizardHelpers.ExecuteAndSignal(False, "Shop", "Shop", app, "Shop", System.Management.CodeLanguage.VB, "Kilimanjaro", "en-US", "en-US", False,
                                       DesignerSettings.WhichFrameworkVersion.Framework20, DesignerSettings.WhichCompilerValue.DotNetFramework, False, False, Nothing, New Threading.AutoResetEvent(False))
        SessionState.Item("AppDirectory") = app
        SessionState.Item("AppShortName") = "Shop"
        Dim target As String = Path.Combine(_folder, "Deploy")
        Dim installerChosen As Boolean = False
        Try
            Using form As New MainForm(New String() {})
                Using closer As New Timer()
                    closer.Interval = 200
                    AddHandler closer.Tick, Sub()
                                                Dim options As DeploymentOptionsForm = Application.OpenForms.OfType(Of DeploymentOptionsForm)().FirstOrDefault()
                                                If options Is Nothing Then Return
                                                closer.Stop()
                                                installerChosen = options.GenerateMsiInstallerCheckBoxField.Checked
                                                options.FolderTextBoxField.Text = target
                                                options.OkButtonField.PerformClick()
                                            End Sub
                    closer.Start()
                    form.miDeploy_GenerateDeploymentInstaller.PerformClick()
                End Using
            End Using
            Assert.True(installerChosen)
            Dim projectGuid As String = ApplicationProjectBuilder.ExtractProjectGuid(File.ReadAllText(Path.Combine(app, "Shop.vbproj")))
            Assert.Contains("{" & projectGuid & "}", File.ReadAllText(Path.Combine(app, "Shop Deployment.sln")))
            Assert.Contains("Shop_setup", File.ReadAllText(Path.Combine(target, "Shop.sln")))
            Assert.Contains("Shop.msi", File.ReadAllText(Path.Combine(target, "Shop_setup", "Shop_setup.vdproj")))
        Finally
            SessionState.Remove("AppShortName")
        End Try
    End Sub

    ' A project file without a ProjectGuid attribute (as a web site's) has no GUID to hand to the
    ' deployment files, instead of a piece of its text or an error.
    <Fact>
    Public Sub ProjectFileWithoutAProjectGuidGivesNoGuid()
        Assert.Null(ApplicationProjectBuilder.ExtractProjectGuid("<Project><PropertyGroup><RootNamespace>Shop</RootNamespace></PropertyGroup></Project>"))
    End Sub

End Class
