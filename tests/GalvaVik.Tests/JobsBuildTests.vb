Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main

''' <summary>
''' The Build menu's jobs on a small Visual Basic application (.NET 2.0) made from the shipped
''' project template by the designer's own creation code: build (compiled with this machine's
''' compiler), cancel, run on the development web server, stored procedures, the URLs, the option
''' toggles, read-only files and the ASP.NET registration dialog. No browser, IIS or aspnet_regiis
''' is here: the tests stop where the designer hands over to them.
''' </summary>
Public Class JobsBuildTests
    Implements IDisposable

    Private ReadOnly _app As String = Path.Combine(Path.GetTempPath(), "gvbuild_" & Guid.NewGuid().ToString("N"), "Shop")
    Private ReadOnly _messages As New List(Of String)
    Private ReadOnly _runUsingIIS As Boolean = DesignerSettings.Current.RunUsingIIS
    Private ReadOnly _generateOnRun As Boolean = DesignerSettings.Current.GenerateOnRun
    Private ReadOnly _viewBuildDialog As Boolean = DesignerSettings.Current.ViewBuildDialog

    Public Sub New()
        Dim done As New AutoResetEvent(False)
        WizardHelpers.ExecuteAndSignal(False, "Shop", "Shop", _app, "ShopVD", System.Management.CodeLanguage.VB, "Kilimanjaro", "en-US", "en-US", False,
                                       DesignerSettings.WhichFrameworkVersion.Framework20, DesignerSettings.WhichCompilerValue.DotNetFramework, False, False, Nothing, done)
        SessionState.Item("AppDirectory") = _app
        SessionState.Item("AppShortName") = "Shop"
        SessionState.Item("AppVirtualDirectory") = "ShopVD"
        AddHandler MessageHub.Instance.StatusMessage, AddressOf OnStatusMessage
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler MessageHub.Instance.StatusMessage, AddressOf OnStatusMessage
        DesignerSettings.Current.RunUsingIIS = _runUsingIIS
        DesignerSettings.Current.GenerateOnRun = _generateOnRun
        DesignerSettings.Current.ViewBuildDialog = _viewBuildDialog
        SessionState.Remove("AppDirectory")
        SessionState.Remove("AppShortName")
        SessionState.Remove("AppVirtualDirectory")
        Directory.Delete(Path.GetDirectoryName(_app), True)
    End Sub

    Private Sub OnStatusMessage(ByVal sender As Object, ByVal e As StatusMessageEventArgs)
        SyncLock _messages
            _messages.Add(e.Message)
        End SyncLock
    End Sub

    Private Shared Function ShownMainForm() As MainForm
        Dim form As New MainForm(New String() {})
        form.Show()
        Application.DoEvents()
        ' Behind the licence check: as a licensed start with the application open leaves the window.
        ContextManager.SetOpenApplication(True)
        Return form
    End Function

    ' Lets the window work until the build started from its menu has ended.
    Private Shared Sub WaitForBuild()
        Dim waitUntil As DateTime = DateTime.Now.AddSeconds(120)
        Do
            Application.DoEvents()
            Thread.Sleep(20)
        Loop While (BuildMenuHandler.CancelableThread IsNot Nothing OrElse DesignerCache.BuildInProgress) AndAlso DateTime.Now < waitUntil
        Application.DoEvents()
    End Sub

    Private Sub WriteCode(ByVal code As String)
        Directory.CreateDirectory(Path.Combine(_app, "App_Code"))
        File.WriteAllText(Path.Combine(_app, "App_Code", "Customer.vb"), code)
    End Sub

    ' Job 23: Build > Build compiles the application with its shipped response file on a thread of
    ' its own, the build dialog showing, and its lines reach the Output pane.
    <Fact>
    Public Sub BuildCompilesTheApplicationWithThisMachinesCompilerAndShowsItsLines()
        DesignerSettings.Current.ViewBuildDialog = True
        WriteCode("Namespace Shop" & vbLf & "Public Class Customer" & vbLf & "End Class" & vbLf & "End Namespace")
        Using form As MainForm = ShownMainForm()
            form.miBuild_Build.PerformClick()
            ' The build runs on its own thread, the one Build > Cancel ends.
            Assert.NotNull(BuildMenuHandler.CancelableThread)
            Dim buildDialog As BuildProgressForm = Application.OpenForms.OfType(Of BuildProgressForm)().Single()
            Assert.Equal("Generating Application", buildDialog.Text)
            WaitForBuild()
            Assert.True(MainForm.buildSuccessMsg = form.objMainStatusBar.Text, form.objOutputArea.Text)
            Assert.Contains("Compiling: ", form.objOutputArea.Text)
            Assert.Contains("Build completed successfully.", form.objOutputArea.Text)
            Assert.True(buildDialog.IsBuildFinished)
            buildDialog.Close()
        End Using
        Assert.True(File.Exists(Path.Combine(_app, "Temp", "Shop.dll")))
    End Sub

    ' Writes Customers/ShowCustomersTable from the shipped ShowTable definition, as File > New > Page does.
    Private Sub WriteShowCustomersTablePage()
        AppInfoSettings.GetApplicationSettings()
        Dim page As PreDefinedPageProperties = PredefinedPageManger.CreatePage(_app, "Customers", "Customers", "ShowTable")
        page.DestinationLayoutPageName = "ShowCustomersTable"
        Dim customers As New SchemaManagement.XmlTableDefinition("<XMLDefinition DocType=""TABLE"" Type=""GENERIC""><ColumnDefinition><Column InternalName=""0""><columnName>Name</columnName><columnType>String</columnType></Column></ColumnDefinition><TableName>Customers</TableName></XMLDefinition>")
        page.PanelProps.TablePropsList = AppWizardUtils.GetDefaultTableProps(customers, page.PanelProps.PanelTemplateObj, Nothing, True, False, Nothing)
        Call New PreDefinedPageBuilder(page, False, Nothing).Process()
    End Sub

    ' Build writes each page of the application (its layout and definition, as File > New > Page
    ' writes them) as the .aspx and code-behind the application serves.
    <Fact>
    Public Sub BuildWritesEachPageAsItsAspxAndCodeBehind()
        WriteShowCustomersTablePage()
        SessionState.Item("AppNamespace") = "Shop"
        DesignerSettings.Current.ViewBuildDialog = True
        Using form As MainForm = ShownMainForm()
            ' Built again, the page is counted once still: its .aspx is no layout.
            For build As Integer = 1 To 2
                form.miBuild_Build.PerformClick()
                WaitForBuild()
                Assert.True(MainForm.buildSuccessMsg = form.objMainStatusBar.Text, form.objOutputArea.Text)
                Dim buildDialog As BuildProgressForm = Application.OpenForms.OfType(Of BuildProgressForm)().Single()
                Assert.Equal("1", buildDialog.AspxCountLabel.Text)
                buildDialog.Close()
            Next
        End Using
        SessionState.Remove("AppNamespace")
        Dim aspx As String = File.ReadAllText(Path.Combine(_app, "Customers", "ShowCustomersTable.aspx"))
        Assert.Contains("CodeFile=""ShowCustomersTable.aspx.vb""", aspx)
        Assert.Contains("Inherits=""Shop.ShowCustomersTable""", aspx)
        Assert.Contains("<asp:Literal ID=""Name"" runat=""server"">", aspx)
        ' The page's security settings control (from the theme's page layout) has its tag prefix.
        Assert.Contains("<%@ Register Tagprefix=""BaseClasses"" Namespace=""BaseClasses.Web.UI.WebControls"" Assembly=""BaseClasses"" %>", aspx)
        Assert.Contains("<BaseClasses:BasePageSettings id=""PageSettings"" runat=""server"" />", aspx)
        Assert.Contains("Partial Public Class ShowCustomersTable", File.ReadAllText(Path.Combine(_app, "Customers", "ShowCustomersTable.aspx.vb")))
    End Sub

    ' A page whose properties bind its Pagination control to the page (Tools > Page Properties'
    ' OK writes them into the page's definition) is built with the Init handler that hooks it up.
    <Fact>
    Public Sub BuildHooksUpTheEventBindingsOfAPage()
        WriteShowCustomersTablePage()
        Dim cbfPath As String = FileManager.GetCBFFilePath(Path.Combine(_app, "Customers", "ShowCustomersTable.html"))
        Dim bindings As New ComponentDefinitions.ComponentDefinition(cbfPath)
        bindings.AddCompositor("Pagination", New ComponentDefinitions.ComponentAttributeGroup("Pagination", Nothing))
        bindings.setEventBindingsInSelf(New Object() {New ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair("Pagination", "ShowCustomersTable.html")})
        bindings.PrintToFile(cbfPath)
        SessionState.Item("AppNamespace") = "Shop"
        DesignerSettings.Current.ViewBuildDialog = False
        Using form As MainForm = ShownMainForm()
            form.miBuild_Build.PerformClick()
            WaitForBuild()
            Assert.True(MainForm.buildSuccessMsg = form.objMainStatusBar.Text, form.objOutputArea.Text)
        End Using
        SessionState.Remove("AppNamespace")
        Dim code As String = File.ReadAllText(Path.Combine(_app, "Customers", "ShowCustomersTable.aspx.vb"))
        Assert.Contains("Handles MyBase.Init", code)
        Assert.Contains("BaseClasses.ApplicationEventArgs.RegisterEventConsumer(CType(Me, BaseClasses.IEventConsumer), CType(Pagination, BaseClasses.IEventProducer), False)", code)
    End Sub

    ' A new application on the wizard's default framework (Designer.config) comes from a project
    ' template with its build files, and the data access classes of a table build.
    <Fact>
    Public Sub TheTableClassesOfANewApplicationOnTheDefaultFrameworkBuild()
        Dim format As ApplicationProjectBuilder.ProjectFileFormatValue = ApplicationProjectBuilder.MapFrameworkToFormat(
            DesignerSettings.GetFrameworkFromString(DesignerSettings.GetFrameworkString(DesignerSettings.WhichFrameworkVersion.CurrentDesignerWindowsVersion)))
        Assert.True(File.Exists(Path.Combine(DesignerUtilities.GetProjectTemplatePath(System.Management.CodeLanguage.VB, format), "CompileApplication.rsp")))
        Dim tbf As String = Path.Combine(_app, "Customers.tbf")
        File.WriteAllText(tbf, "<XMLDefinition Generator=""GalvaVik Designer"" Version=""1.3.9"" DocType=""TABLE"" Type=""GENERIC""><ColumnDefinition>" &
            "<Column InternalName=""0"" Priority=""1"" ColumnNum=""0""><columnName>CustomerID</columnName><columnType>Number</columnType><columnPK>Y</columnPK></Column>" &
            "</ColumnDefinition><TableName>Customers</TableName><ConnectionName>Shop</ConnectionName></XMLDefinition>")
        SessionState.Item("AppNamespace") = "Shop"
        Dim templates As String = Path.Combine(SharedUtils.GetCodePath(), "Designer", "CodeGenerator", "Templates", format.ToString(), "DataAccess")
        Call New DataAccessBuilder(DataAccessBuilder.CreateCacheEntry("Customers", tbf), Nothing, templates,
                                   Path.Combine(_app, "App_Code", "Data Access Layer"), Path.Combine(_app, "App_Code", "Business Layer")).Build()
        SessionState.Remove("AppNamespace")
        DesignerSettings.Current.ViewBuildDialog = False
        Using form As MainForm = ShownMainForm()
            form.miBuild_Build.PerformClick()
            WaitForBuild()
            Assert.True(MainForm.buildSuccessMsg = form.objMainStatusBar.Text, form.objOutputArea.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ACompileErrorFailsTheBuildAndTheOutputPaneTellsWhy()
        DesignerSettings.Current.ViewBuildDialog = False
        WriteCode("Public Class Customer")
        Using form As MainForm = ShownMainForm()
            form.miBuild_Build.PerformClick()
            WaitForBuild()
            Assert.Equal(MainForm.buildFailedMsg, form.objMainStatusBar.Text)
            Assert.Contains("Customer.vb", form.objOutputArea.Text)
            Assert.Contains("Build failed: ", form.objOutputArea.Text)
        End Using
    End Sub

    ' Job 26: Build > Cancel ends a running build, its compiler included.
    <Fact>
    Public Sub CancelEndsTheRunningBuild()
        DesignerSettings.Current.ViewBuildDialog = False
        WriteCode("Public Class Customer" & vbLf & "End Class")
        Using form As MainForm = ShownMainForm()
            form.miBuild_Build.PerformClick()
            Dim waitUntil As DateTime = DateTime.Now.AddSeconds(60)
            Do While Not form.objOutputArea.Text.Contains("Compiling: ") AndAlso DateTime.Now < waitUntil
                Application.DoEvents()
                Thread.Sleep(10)
            Loop
            form.miBuild_Cancel.PerformClick()
            WaitForBuild()
            Assert.Equal(MainForm.buildFailedMsg, form.objMainStatusBar.Text)
            Assert.Contains("Build failed: The build was cancelled.", form.objOutputArea.Text)
            Assert.False(form.miBuild_Cancel.Visible)
        End Using
        Assert.False(File.Exists(Path.Combine(_app, "Temp", "Shop.dll")))
    End Sub

    ' Job 27: Run starts the development web server on the application's folder and opens its
    ' start page, which answers on the port.
    <Fact>
    Public Sub RunStartsTheDevelopmentServerAndTheStartPageAnswers()
        DesignerSettings.Current.RunUsingIIS = False
        ' Run builds the application first (its App_Code classes are served from the build).
        DesignerSettings.Current.GenerateOnRun = True
        Using form As MainForm = ShownMainForm()
            ' No browser here: its error box is closed.
            Using closer As New System.Threading.Timer(Sub(state) form.BeginInvoke(New MethodInvoker(AddressOf TestWindows.CloseDialogs)), Nothing, 2000, 1000)
                form.miBuild_RunApplication.PerformClick()
                WaitForBuild()
            End Using
            Try
                Assert.Equal("http://localhost:8080/Shared/Default.aspx", DesignerContext.BuildApplicationUrl())
                Using client As New System.Net.WebClient()
                    Assert.Contains("This is the start page of the", client.DownloadString("http://127.0.0.1:8080/Shared/Default.aspx"))
                End Using
            Finally
                Dim server As Process = CType(GetType(DesignerMode).GetField("_webServer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Process)
                ' A server that has ended (its port taken) leaves the failure above to be seen.
                If Not server.HasExited Then server.Kill()
                server.WaitForExit()
            End Try
        End Using
    End Sub

    ' Issue 26: the Application Wizard's Build and Run (Build > Always Build and Run in Application
    ' Wizard on) serves the built application as Run does: the development web server is started
    ' on its folder and its start page answers on the port.
    <Fact>
    Public Sub WizardBuildAndRunServesTheApplicationOnTheDevelopmentServer()
        Dim runAfterBuild As Boolean = DesignerSettings.Current.RunAfterBuild
        DesignerSettings.Current.RunUsingIIS = False
        DesignerSettings.Current.RunAfterBuild = True
        DesignerSettings.Current.ViewBuildDialog = False
        Using form As MainForm = ShownMainForm()
            Try
                Using wizard As New AppWizard(AppWizard.EditMode.NewApplication, AppWizard.ApplicationIntroStepName, False)
                    wizard.Show()
                    Dim worker As New FinishThread(wizard, CType(wizard.GetStep(AppWizard.FinishStepName), FinishStep))
                    ' No browser here: its error box is closed.
                    Using closer As New System.Threading.Timer(Sub(state) form.BeginInvoke(New MethodInvoker(Sub() TestWindows.CloseMessageBoxes(New List(Of String)))), Nothing, 2000, 1000)
                        worker.Start()
                        Do While worker.WorkThread.IsAlive
                            Application.DoEvents()
                            Thread.Sleep(20)
                        Loop
                    End Using
                End Using
                Assert.True(DesignerMode.IsLayoutLoaded(), form.objOutputArea.Text)
                Using client As New System.Net.WebClient()
                    Assert.Contains("This is the start page of the Shop application.", client.DownloadString("http://127.0.0.1:8080/Shared/Default.aspx"))
                End Using
            Finally
                DesignerSettings.Current.RunAfterBuild = runAfterBuild
                Dim server As Process = CType(GetType(DesignerMode).GetField("_webServer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Process)
                If server IsNot Nothing AndAlso Not server.HasExited Then server.Kill()
            End Try
        End Using
    End Sub

    ' Issue 26: View > Live Preview of a built page opens the shipped preview page, written into
    ' the application's Temp folder, by its address on the development web server, given the
    ' page's address there.
    <Fact>
    Public Sub LivePreviewOfABuiltPageIsAnAddressOnTheDevelopmentServer()
        Dim viewLivePreview As Boolean = DesignerSettings.Current.ViewLivePreview
        WriteShowCustomersTablePage()
        SessionState.Item("AppNamespace") = "Shop"
        DesignerSettings.Current.RunUsingIIS = False
        DesignerSettings.Current.ViewBuildDialog = False
        Using form As MainForm = ShownMainForm()
            form.miBuild_Build.PerformClick()
            WaitForBuild()
            If Not form.miView_DesignMode.Checked Then form.miView_DesignMode.PerformClick()
            Dim node As New TypedTreeNode("ShowCustomersTable.html", 0, 0, TypedTreeNode.TreeNodeType.Html, TypedTreeNode.TreeNodeStatusType.Active)
            node.Tag = Path.Combine(_app, "Customers", "ShowCustomersTable.html")
            WorkAreaManager.SetDesignerTreeNodeSelected(node, True)
            form.miView_LivePreview.PerformClick()
            Try
                Assert.StartsWith("http://localhost:8080/Temp/_temp_1.aspx?URL=http://localhost:8080/Customers/ShowCustomersTable.aspx&PageType=aspx&", form.objPageConfigurator.UrlTextBox.Text)
                Assert.Contains("Response.Redirect(pageURL)", File.ReadAllText(Path.Combine(_app, "Temp", "_temp_1.aspx")))
            Finally
                WorkAreaManager.ClearWorkArea()
                DesignerSettings.Current.ViewLivePreview = viewLivePreview
                SessionState.Remove("AppNamespace")
                Dim server As Process = CType(GetType(DesignerMode).GetField("_webServer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Process)
                If server IsNot Nothing AndAlso Not server.HasExited Then server.Kill()
            End Try
        End Using
    End Sub

    ' Closes the open message box (or other dialog) and returns its title.
    Private Shared Function CloseMessageBox() As String
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) Not TypeOf f Is MainForm).ToArray()
            dialog.Close()
            Return dialog.Text
        Next
        Return Nothing
    End Function

    ' Job 24: Rebuild All builds with every file regenerated, for this build only.
    <Fact>
    Public Sub RebuildAllBuildsAndClearsRegenerateAllAfterwards()
        DesignerSettings.Current.ViewBuildDialog = False
        WriteCode("Public Class Customer" & vbLf & "End Class")
        Using form As MainForm = ShownMainForm()
            form.miBuild_RebuildAll.PerformClick()
            WaitForBuild()
            Assert.True(MainForm.buildSuccessMsg = form.objMainStatusBar.Text, form.objOutputArea.Text)
        End Using
        Assert.False(DesignerApplicationSettings.Current.RegenerateAll)
        Assert.True(File.Exists(Path.Combine(_app, "Temp", "Shop.dll")))
    End Sub

    ' Job 25: Regenerate Stored Procedures on an application that has none.
    <Fact>
    Public Sub StoredProcedureRegenerationEndsAndSignalsWhenTheApplicationUsesNone()
        Dim done As New AutoResetEvent(False)
        RegenerationManager.Start(done, Nothing, Nothing)
        Assert.True(done.WaitOne(30000))
        Assert.False(RegenerationManager.ErrorOccurred, RegenerationManager.StatusMessage)
        Assert.False(RegenerationManager.Regenerated)
        Assert.Equal("This application does not use stored procedures.", RegenerationManager.StatusMessage)
    End Sub

    ' Job 30: the page the local troubleshooting wizard opens, as RunTroubleShootingWizard names it;
    ' the application has it from the project template.
    <Fact>
    Public Sub TroubleshootingWizardPageIsServedFromTheApplicationsFolder()
        Assert.True(File.Exists(Path.Combine(_app, "Troubleshooting", "default.html")))
        DesignerSettings.Current.RunUsingIIS = True
        Dim url As String = DesignerContext.BuildPageUrl(SharedUtils.GetApplicationDirectory() & "\Troubleshooting\default.html", False)
        Assert.Equal("http://" & Environment.MachineName & "/ShopVD/Troubleshooting/default.html", url)
    End Sub

    ' Job 28: the Build menu's toggles write the designer settings; IIS, not installed here, is refused.
    <Fact>
    Public Sub BuildBeforeRunningIsStoredAndIISWhereThereIsNoneIsRefused()
        DesignerSettings.Current.GenerateOnRun = True
        DesignerSettings.Current.RunUsingIIS = False
        Using form As MainForm = ShownMainForm()
            form.miBuild_BuildBeforeRunning.PerformClick()
            Assert.False(DesignerSettings.Current.GenerateOnRun)
            Assert.Equal("Run application", form.tbbRun.ToolTipText)
            Dim refusal As String = Nothing
            Using closer As New System.Threading.Timer(Sub(state) form.BeginInvoke(New MethodInvoker(Sub() refusal = If(CloseMessageBox(), refusal))), Nothing, 1000, 500)
                form.miBuild_RunUsingIIS.PerformClick()
            End Using
            Assert.Equal("Run Using Microsoft IIS", refusal)
            Assert.False(DesignerSettings.Current.RunUsingIIS)
            Assert.False(form.miBuild_RunUsingIIS.Checked)
            Assert.False(form.miBuild_UsePreCompilation.Enabled)
        End Using
    End Sub

    ' Job 29: with Source Control set to overwrite, a read-only generated file is made writable without asking.
    <Fact>
    Public Sub OverwritingReadOnlyFilesMakesThemWritableWithoutAsking()
        Dim generated As String = Path.Combine(_app, "App.cs")
        File.WriteAllText(generated, "")
        File.SetAttributes(generated, FileAttributes.ReadOnly)
        Using form As MainForm = ShownMainForm()
            form.CanOverwriteReadOnlyFiles = True
            Assert.True(Editing.MigrationHelpers.CheckIfSaveSuccess(generated, False, True, "saved"))
        End Using
        Assert.Equal(FileAttributes.Normal, File.GetAttributes(generated) And (FileAttributes.ReadOnly Or FileAttributes.Normal))
    End Sub


    ' Job 33: OK in Register ASP.NET runs the registration (aspnet_regiis -ir by default); without
    ' aspnet_regiis it says so instead of "Finished.".
    <Fact>
    Public Sub AspNetRegistrationReportsAMissingAspnetRegiis()
        Using dialog As New IisRegistrationDialog()
            dialog.Show()
            Application.DoEvents()
            Assert.True(dialog.cbxInstall.Checked)
            dialog.btnOk.PerformClick()
            dialog.Close()
        End Using
        Assert.DoesNotContain("Finished.", _messages)
        Assert.Contains(_messages, Function(m) m.StartsWith("aspnet_regiis.exe could not be run from "))
    End Sub

End Class
