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
    Private ReadOnly _livePreview As Boolean = DesignerSettings.Current.ViewLivePreview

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
        DesignerSettings.Current.ViewLivePreview = _livePreview
        DesignerContext.ResetSessionState()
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
        Assert.Contains("<asp:Literal ID=""Name"" runat=""server"" Mode=""Encode"">", aspx)
        ' The page's security settings control (from the theme's page layout) has its tag prefix.
        Assert.Contains("<%@ Register Tagprefix=""BaseClasses"" Namespace=""BaseClasses.Web.UI.WebControls"" Assembly=""BaseClasses"" %>", aspx)
        Assert.Contains("<BaseClasses:BasePageSettings id=""PageSettings"" runat=""server"" />", aspx)
        Assert.Contains("Partial Public Class ShowCustomersTable", File.ReadAllText(Path.Combine(_app, "Customers", "ShowCustomersTable.aspx.vb")))
    End Sub

    ' Builds the application (Build > Build) and returns the page WriteShowCustomersTablePage wrote, built.
    Private Function BuiltShowCustomersTablePage() As String
        SessionState.Item("AppNamespace") = "Shop"
        DesignerSettings.Current.ViewBuildDialog = False
        Using form As MainForm = ShownMainForm()
            form.miBuild_Build.PerformClick()
            WaitForBuild()
        End Using
        SessionState.Remove("AppNamespace")
        Return File.ReadAllText(Path.Combine(_app, "Customers", "ShowCustomersTable.aspx"))
    End Function

    ' The built page links the application's style sheet, the page style's in its Styles folder.
    <Fact>
    Public Sub BuiltPagesLinkTheApplicationsStyleSheet()
        WriteShowCustomersTablePage()
        Dim aspx As String = BuiltShowCustomersTablePage()
        Dim href As String = Text.RegularExpressions.Regex.Match(aspx, "<link rel=""stylesheet"" type=""text/css"" href=""([^""]+)""").Groups(1).Value
        Assert.Contains("table.panel", File.ReadAllText(Path.Combine(_app, "Customers", href)))
    End Sub

    ' The page File > New > Page makes carries the application's header and footer; Page
    ' Properties' PageFooter box takes the footer away and gives it back; the built page shows both.
    <Fact>
    Public Sub BuiltPagesShowTheApplicationsHeaderAndFooter()
        WriteShowCustomersTablePage()
        Using properties As New BindingWizard(Path.Combine(_app, "Customers", "ShowCustomersTable.html"))
            properties.Show()
            Dim footer As TreeNode = properties.treeBinderMain.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(node) node.Text = "PageFooter")
            Assert.True(footer.Checked)
            footer.Checked = False
            Assert.False(properties.ComponentBinding.IsCompositorExisting("PageFooter"))
            footer.Checked = True
            properties.cmdOK.PerformClick()
        End Using
        Dim aspx As String = BuiltShowCustomersTablePage()
        Assert.Contains("<img src=""../Images/logo.gif""", aspx)
        Assert.True(File.Exists(Path.Combine(_app, "Images", "logo.gif")))
        Assert.Contains("<table class=""footer""", aspx)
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

    ' Builds the application (Build > Build) and returns the Output pane's text; the build must fail.
    Private Function FailedBuildOutput() As String
        SessionState.Item("AppNamespace") = "Shop"
        DesignerSettings.Current.ViewBuildDialog = False
        Using form As MainForm = ShownMainForm()
            form.miBuild_Build.PerformClick()
            WaitForBuild()
            SessionState.Remove("AppNamespace")
            Assert.True(MainForm.buildFailedMsg = form.objMainStatusBar.Text, form.objOutputArea.Text)
            Return form.objOutputArea.Text
        End Using
    End Function

    ' A page whose definition has no panel type fails the build, which names the type and the
    ' definition to mend, and fails it again when built a second time.
    <Fact>
    Public Sub APageOfNoPanelTypeFailsTheBuildNamingItsDefinition()
        WriteShowCustomersTablePage()
        Dim definitionPath As String = Path.Combine(_app, "Customers", "ShowCustomersTable.xml")
        Dim definition As New ComponentDefinitions.ComponentDefinition(definitionPath)
        definition.CreateOrUpdateSelfAttribute("Type", "")
        definition.PrintToFile(definitionPath)
        FailedBuildOutput()
        Dim output As String = FailedBuildOutput()
        Assert.True(output.Contains("Panel type  is not yet supported. Check file "), output)
    End Sub

    ' A block of a page whose panel type is not set fails the build, rather than the page being
    ' built without it.
    <Fact>
    Public Sub ABlockOfNoPanelTypeFailsTheBuild()
        WriteShowCustomersTablePage()
        Dim layoutPath As String = Path.Combine(_app, "Customers", "ShowCustomersTable.html")
        File.WriteAllText(layoutPath, File.ReadAllText(layoutPath).Replace("</body>", "<GEN:MENU NAME=""SideMenu""><a href=""Home.aspx"">Home</a></GEN:MENU></body>"))
        Dim definitionPath As String = Path.Combine(_app, "Customers", "ShowCustomersTable.xml")
        Dim definition As New ComponentDefinitions.ComponentDefinition(definitionPath)
        definition.AddCompositor("SideMenu", New ComponentDefinitions.ComponentAttributeGroup("SideMenu", ""))
        definition.PrintToFile(definitionPath)
        Dim output As String = FailedBuildOutput()
        Assert.True(output.Contains("Panel type  is not yet supported. Check file "), output)
    End Sub

    ' A new application on the wizard's default framework (Designer.config) comes from a project
    ' template with its build files, and the data access classes of a table build.
    <Fact>
    Public Sub TheTableClassesOfANewApplicationOnTheDefaultFrameworkBuild()
        WriteCustomersTableClasses()
        DesignerSettings.Current.ViewBuildDialog = False
        Using form As MainForm = ShownMainForm()
            form.miBuild_Build.PerformClick()
            WaitForBuild()
            Assert.True(MainForm.buildSuccessMsg = form.objMainStatusBar.Text, form.objOutputArea.Text)
        End Using
    End Sub

    ' Build > Generate Documentation on the built application writes the help pages of its classes
    ' (Index.html and a page a type, with the summaries of the code) from the assembly the build made.
    <Fact>
    Public Sub GenerateDocumentationWritesThePagesOfTheBuiltApplicationsClasses()
        WriteCustomersTableClasses()
        ' The folder opening the application makes (DesignerContext.OpenApplicationByDirectory).
        Directory.CreateDirectory(Path.Combine(_app, "bin"))
        DesignerSettings.Current.ViewBuildDialog = False
        Dim currentDirectory As String = Directory.GetCurrentDirectory()
        SessionState.Item("AppNamespace") = "Shop"
        Try
            Using form As MainForm = ShownMainForm()
                form.miBuild_Build.PerformClick()
                WaitForBuild()
                Assert.True(MainForm.buildSuccessMsg = form.objMainStatusBar.Text, form.objOutputArea.Text)
                form.miBuild_GenerateDocumentation.PerformClick()
                Dim page As String = Path.Combine(_app, "doc", "Shop.BaseCustomersRecord.html")
                Assert.True(File.Exists(page), form.objOutputArea.Text)
                Assert.Contains("One row of the Customers table", File.ReadAllText(page))
                Assert.Contains("Shop.BaseCustomersRecord.html", File.ReadAllText(Path.Combine(_app, "doc", "Index.html")))
            End Using
        Finally
            SessionState.Remove("AppNamespace")
            Directory.SetCurrentDirectory(currentDirectory)
        End Try
    End Sub

    ' Build > Generate Base Class Documentation writes the pages of the BaseClasses library the
    ' designer ships, from its sources in the install root, into Help\BaseClassesDoc.
    <Fact>
    Public Sub GenerateBaseClassDocumentationWritesThePagesOfTheShippedBaseClasses()
        Dim docFolder As String = SharedUtils.GetDesignerPath("Help", "BaseClassesDoc")
        Dim currentDirectory As String = Directory.GetCurrentDirectory()
        Try
            Using form As MainForm = ShownMainForm()
                form.miBuild_GenerateBaseClassDocumentation.PerformClick()
                Dim page As String = Path.Combine(docFolder, "BaseClasses.Web.UI.WebControls.BasePageSettings.html")
                Assert.True(File.Exists(page), form.objOutputArea.Text)
                Assert.Contains("LoginRequired holds", File.ReadAllText(page))
                Dim index As String = File.ReadAllText(Path.Combine(docFolder, "Index.html"))
                Assert.Contains("<p>String, file, network and other helpers.</p>", index)
                Assert.Contains("GalvaVik.Base.Data.PhysicalRecord.html"">PhysicalRecord</a> The base of a generated record class", index)
            End Using
        Finally
            Directory.SetCurrentDirectory(currentDirectory)
            Directory.Delete(docFolder, True)
        End Try
    End Sub

    ' Writes the Customers table's definition and its data access classes into the application on
    ' the wizard's default framework, whose project template has the build files.
    Private Sub WriteCustomersTableClasses()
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
    End Sub

    ' A compile error fails the build: the Output pane tells why, and the build dialog's Show Errors
    ' and Warnings lists the compiler's error.
    <Fact>
    Public Sub ACompileErrorFailsTheBuildAndTheOutputPaneTellsWhy()
        DesignerSettings.Current.ViewBuildDialog = True
        WriteCode("Public Class Customer")
        Using form As MainForm = ShownMainForm()
            form.miBuild_Build.PerformClick()
            WaitForBuild()
            Assert.Equal(MainForm.buildFailedMsg, form.objMainStatusBar.Text)
            Assert.Contains("Customer.vb", form.objOutputArea.Text)
            Assert.Contains("Build failed: ", form.objOutputArea.Text)
            Dim buildDialog As BuildProgressForm = Application.OpenForms.OfType(Of BuildProgressForm)().Single()
            Assert.Contains(buildDialog.ErrorMessages.Cast(Of String)(), Function(line) line.Contains("Customer.vb(1") AndAlso line.Contains(": error BC"))
            buildDialog.Close()
        End Using
    End Sub

    ' Once a failed build has ended and its dialog (which took the keys when it showed)
    ' is closed, the code view that had the keys has them again.
    <Fact>
    Public Sub AfterAFailedBuildTheCodeViewTakesTheKeysAgain()
        DesignerSettings.Current.ViewBuildDialog = True
        WriteCode("Public Class Customer")
        Using form As MainForm = ShownMainForm()
            Dim node As New TypedTreeNode("Customer.vb", 16, 16, TypedTreeNode.TreeNodeType.VisualBasicClass, TypedTreeNode.TreeNodeStatusType.Active)
            node.Tag = Path.Combine(_app, "App_Code", "Customer.vb")
            WorkAreaManager.SetDesignerTreeNodeSelected(node, True)
            Dim view As Control = CType(form.objPagePropertiesTabControl.tabpageSource.Controls(0), PagePropertiesSourcePage).tbxSourceCode.Controls.OfType(Of Compona.Windows.Forms.SyntaxBox.EditViewControl)().Single()
            view.Focus()
            form.miBuild_Build.PerformClick()
            WaitForBuild()
            Application.OpenForms.OfType(Of BuildProgressForm)().Single().Close()
            Application.DoEvents()
            Assert.True(view.Focused)
            WorkAreaManager.ClearWorkArea()
        End Using
    End Sub

    ' After a build, Tools > Properties and the toolbar's Properties are offered on the
    ' page still open, as before it.
    <Fact>
    Public Sub AfterABuildTheOpenPageOffersItsPropertiesAgain()
        WriteShowCustomersTablePage()
        DesignerSettings.Current.ViewBuildDialog = False
        Using form As MainForm = ShownMainForm()
            If Not form.miView_DesignMode.Checked Then form.miView_DesignMode.PerformClick()
            form.HandleRefreshTree()
            form.objTreeView.SelectedNode = form.objTreeView.FindNodeByNodePath(ProjectTreeView.PresentationLayerName & "\Customers\ShowCustomersTable.html")
            Assert.True(form.miTools_PageProperties.Enabled)
            form.miBuild_Build.PerformClick()
            WaitForBuild()
            Assert.True(form.miTools_PageProperties.Enabled)
            Assert.True(form.tbbPageProperties.Enabled)
            WorkAreaManager.ClearWorkArea()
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
                EndDevelopmentServer()
            End Try
        End Using
    End Sub

    ' Ends the development web server Run has started.
    Private Shared Sub EndDevelopmentServer()
        Dim server As Process = CType(GetType(DesignerMode).GetField("_webServer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Process)
        ' A server that has ended (its port taken) leaves the failure above to be seen.
        If server Is Nothing Then Return
        If Not server.HasExited Then server.Kill()
        server.WaitForExit()
    End Sub

    ' The Application Wizard's Build and Run (Build > Always Build and Run in Application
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
                Assert.True(DesignerMode.IsWebServerRunning(), form.objOutputArea.Text)
                Using client As New System.Net.WebClient()
                    Assert.Contains("This is the start page of the Shop application.", client.DownloadString("http://127.0.0.1:8080/Shared/Default.aspx"))
                End Using
            Finally
                DesignerSettings.Current.RunAfterBuild = runAfterBuild
                EndDevelopmentServer()
            End Try
        End Using
    End Sub

    ' View > Live Preview of a built page opens the shipped preview page, written into
    ' the application's Temp folder, by its address on the development web server, given the
    ' page's address there; the server answers it with the page.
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
                ' The development web server, started by Live Preview, answers the address (once it
                ' listens): the preview page opens the page.
                Dim location As String = Nothing
                Dim waitUntil As DateTime = DateTime.Now.AddSeconds(30)
                Do While location Is Nothing AndAlso DateTime.Now < waitUntil
                    Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create("http://127.0.0.1:8080" & form.objPageConfigurator.UrlTextBox.Text.Substring("http://localhost:8080".Length)), System.Net.HttpWebRequest)
                    request.AllowAutoRedirect = False
                    Try
                        Using answer As System.Net.HttpWebResponse = CType(request.GetResponse(), System.Net.HttpWebResponse)
                            location = answer.Headers("Location")
                        End Using
                    Catch ex As System.Net.WebException When ex.Status = System.Net.WebExceptionStatus.ConnectFailure
                        Thread.Sleep(500)
                    End Try
                Loop
                Assert.Equal("http://localhost:8080/Customers/ShowCustomersTable.aspx", location)
            Finally
                WorkAreaManager.ClearWorkArea()
                DesignerSettings.Current.ViewLivePreview = viewLivePreview
                SessionState.Remove("AppNamespace")
                EndDevelopmentServer()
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

''' <summary>
''' The pages of each kind the wizard and File > New > Page make, on a new C# application with a
''' MariaDB table (gvtest_i28_...): built and run as Build > Run Application does (the development
''' web server on port 8080), then asked for and posted to as a browser does.
''' </summary>
Public Class BuiltPagesTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "gvpages_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _app As String = Path.Combine(_root, "Shop")
    Private ReadOnly _database As String = "gvtest_i28_" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly _runUsingIIS As Boolean = DesignerSettings.Current.RunUsingIIS
    Private ReadOnly _generateOnRun As Boolean = DesignerSettings.Current.GenerateOnRun
    Private ReadOnly _viewBuildDialog As Boolean = DesignerSettings.Current.ViewBuildDialog
    Private _form As MainForm
    ' The tables MakeApplication links.
    Private _tables As String() = {"Customers"}

    Private Const Url As String = "http://127.0.0.1:8080/Customers/"

    Private Function Query(ByVal sql As String) As Object
        Using connection As New MySql.Data.MySqlClient.MySqlConnection("Server=127.0.0.1;Uid=galvavik;Pwd=galvavik")
            connection.Open()
            Using command As New MySql.Data.MySqlClient.MySqlCommand(sql, connection)
                Return command.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Sub New()
        Query("CREATE DATABASE " & _database)
        Query("CREATE TABLE " & _database & ".Customers (CustomerID INT AUTO_INCREMENT PRIMARY KEY, Name VARCHAR(50) NOT NULL, City VARCHAR(50))")
        Query("INSERT INTO " & _database & ".Customers (Name, City) VALUES ('Alice Archer', 'Oslo'), ('Bob Baker', 'Bergen')")
    End Sub

    ' A new application in the language (the wizard's apply delegate), opened, its connection to
    ' the database added and the Customers table chosen at the Tables step.
    Private Sub MakeApplication(ByVal language As System.Management.CodeLanguage)
        Dim done As New AutoResetEvent(False)
        WizardHelpers.ExecuteAndSignal(False, "Shop", "Shop", _app, "Shop", language, "Kilimanjaro", "en-US", "en-US", False,
                                       DesignerSettings.WhichFrameworkVersion.Framework20, DesignerSettings.WhichCompilerValue.DotNetFramework, False, False, Nothing, done)
        _form = New MainForm(New String() {})
        _form.Show()
        ApplicationFolderHelper.OpenApplication(_app, True)
        Dim waitUntil As DateTime = DateTime.Now.AddSeconds(30)
        Do While ContextManager.IsUILocked AndAlso DateTime.Now < waitUntil
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        ContextManager.SetOpenApplication(True)
        Dim connection As BaseClasses.Configuration.DatabaseConnection = TestDatabases.MySqlConnection("DatabaseShop1", _database)
        Dim connections As New DatabaseConnectionManager()
        connections.CheckConnection(connection)
        Using wizard As New AppWizard(AppWizard.EditMode.EditAppliction, AppWizard.TableSelectionStepName, False)
            wizard.Show()
            Dim worker As New TableSelectionThread(wizard, CType(wizard.GetStep(AppWizard.TableSelectionStepName), TableSelectionStep),
                                                   New ArrayList(Array.ConvertAll(_tables, Function(t) New SchemaManagement.TableToManage(t, connections.GetConnection("DatabaseShop1"), False))))
            worker.Start()
            Do While worker.WorkThread.IsAlive
                Application.DoEvents()
                Thread.Sleep(20)
            Loop
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim server As Process = CType(GetType(DesignerMode).GetField("_webServer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Process)
        If server IsNot Nothing AndAlso Not server.HasExited Then
            server.Kill()
            server.WaitForExit()
        End If
        TestWindows.CloseDialogs()
        _form.Dispose()
        DesignerSettings.Current.RunUsingIIS = _runUsingIIS
        DesignerSettings.Current.GenerateOnRun = _generateOnRun
        DesignerSettings.Current.ViewBuildDialog = _viewBuildDialog
        Query("DROP DATABASE IF EXISTS " & _database)
        DesignerContext.ResetSessionState()
        Directory.Delete(_root, True)
    End Sub

    ' File > New > Page's page of the kind for Customers in the folder.
    Private Sub AddPage(ByVal folder As String, ByVal kind As String)
        Dim page As PreDefinedPageProperties = PredefinedPageManger.CreatePage(_app, folder, "Customers", kind)
        Dim tbf As String = Path.Combine(_app, "App_Code", "Data Access Layer", NamingPolicy.GetTbfFileName("Customers"))
        page.PanelProps.TablePropsList = AppWizardUtils.GetDefaultTableProps(New SchemaManagement.XmlTableDefinition(File.ReadAllText(tbf)), page.PanelProps.PanelTemplateObj, Nothing, True, False, Nothing)
        Call New PreDefinedPageBuilder(page, False, Nothing).Process()
    End Sub

    ' Clicks the Build menu's item and lets the window work until the build has ended successfully.
    Private Sub BuildWith(ByVal item As MenuItem)
        item.PerformClick()
        Dim waitUntil As DateTime = DateTime.Now.AddSeconds(120)
        Do
            Application.DoEvents()
            Thread.Sleep(20)
        Loop While (BuildMenuHandler.CancelableThread IsNot Nothing OrElse DesignerCache.BuildInProgress) AndAlso DateTime.Now < waitUntil
        Assert.True(MainForm.buildSuccessMsg = _form.objMainStatusBar.Text, _form.objOutputArea.Text)
    End Sub

    ' File > New > Page's page of the kind for Customers on a new application in the language (C#
    ' unless given), what beforeRun does then, and Build > Run Application (which builds first).
    Private Sub RunWithPage(ByVal kind As String, Optional ByVal language As System.Management.CodeLanguage = System.Management.CodeLanguage.CSharp, Optional ByVal beforeRun As Action = Nothing)
        MakeApplication(language)
        AddPage("Customers", kind)
        If beforeRun IsNot Nothing Then beforeRun()
        DesignerSettings.Current.RunUsingIIS = False
        DesignerSettings.Current.GenerateOnRun = True
        DesignerSettings.Current.ViewBuildDialog = False
        ' No browser here: its error box is closed.
        Using closer As New System.Threading.Timer(Sub(state) _form.BeginInvoke(New MethodInvoker(AddressOf TestWindows.CloseDialogs)), Nothing, 2000, 1000)
            BuildWith(_form.miBuild_RunApplication)
        End Using
    End Sub

    ' Customers 3 to last (Customer 3 …, in Oslo) after Alice and Bob.
    Private Sub AddCustomers(ByVal last As Integer)
        For i As Integer = 3 To last
            Query("INSERT INTO " & _database & ".Customers (Name, City) VALUES ('Customer " & i & "', 'Oslo')")
        Next
    End Sub

    ' The page editor (View › Design Mode) on the Customers page, its panel of that name chosen in Page Panels.
    Private Sub ChoosePanel(ByVal page As String, ByVal panel As String)
        _form.HandleRefreshTree()
        If Not _form.miView_DesignMode.Checked Then _form.miView_DesignMode.PerformClick()
        _form.objTreeView.SelectedNode = _form.objTreeView.FindNodeByNodePath(ProjectTreeView.PresentationLayerName & "\Customers\" & page & ".html")
        Dim panels As TreeView = _form.objPageConfigurator.PageTree
        panels.SelectedNode = panels.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = panel)
    End Sub

    ' Posts the page's form back (its view state, its text boxes' values and the button) with the
    ' values given; form is the page as last answered, else as read anew.
    Private Shared Function Post(ByVal page As String, ByVal values As Specialized.NameValueCollection, Optional ByVal button As String = "SaveButton", Optional ByVal form As String = Nothing) As String
        Using client As New Net.WebClient()
            If form Is Nothing Then form = client.DownloadString(Url & page)
            For Each box As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(form, "<input type=""text""(?: value=""([^""]*)"")? name=""([^""]+)""")
                If values(box.Groups(2).Value) Is Nothing Then values(box.Groups(2).Value) = Net.WebUtility.HtmlDecode(box.Groups(1).Value)
            Next
            values("__VIEWSTATE") = Text.RegularExpressions.Regex.Match(form, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value
            values(button) = button
            Return Text.Encoding.UTF8.GetString(client.UploadValues(Url & page, values))
        End Using
    End Function

    ' The City label bound to its field, as the Table Panel Wizard's Finish binds a field's label
    ' (BindFieldLabel), still shows its text, not the field's value.
    <Fact>
    Public Sub ShowTableListsTheRowsUnderTheFieldNames()
        RunWithPage("ShowTable", beforeRun:=Sub()
                                                Dim cbf As String = FileManager.GetCBFFilePath(Path.Combine(_app, "Customers", "ShowCustomersTable.html"))
                                                Dim definition As New ComponentDefinitions.ComponentDefinition(cbf)
                                                definition.CreateOrUpdateCompositorAttribute("CityLabel", "Table", "Customers")
                                                definition.CreateOrUpdateCompositorAttribute("CityLabel", "Field", "City")
                                                definition.PrintToFile(cbf)
                                            End Sub)
        Dim html As String = New Net.WebClient().DownloadString(Url & "ShowCustomersTable.aspx")
        Assert.Matches("(?s)>\s*Customers\s*<.*>Name<.*>City<.*Alice Archer.*Oslo.*Bob Baker.*Bergen", html)
    End Sub

    ' A Show Table page of a Visual Basic application on a table of 25 rows shows its
    ' first 10 rows, and its Next button the rows 11 to 20, also once the page was edited in the
    ' page editor (its footer deleted in Page Panels) and saved.
    <Fact>
    Public Sub ShowTableShowsTenRowsAPageAndNextTheNextTen()
        AddCustomers(25)
        RunWithPage("ShowTable", System.Management.CodeLanguage.VB, Sub()
                                                                        ChoosePanel("ShowCustomersTable", "PageFooter")
                                                                        _form.miEdit_Delete.PerformClick()
                                                                        _form.miFile_Save.PerformClick()
                                                                    End Sub)
        Dim rows As Func(Of String, String()) = Function(html) Text.RegularExpressions.Regex.Matches(html, "Customer \d+|Alice Archer|Bob Baker").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Value).ToArray()
        Assert.Equal(10, rows(New Net.WebClient().DownloadString(Url & "ShowCustomersTable.aspx")).Length)
        Assert.Equal(Enumerable.Range(11, 10).Select(Function(i) "Customer " & i).ToArray(), rows(Post("ShowCustomersTable.aspx", New Specialized.NameValueCollection() From {{"NextPageButton", "Next"}})))
    End Sub

    ' A Show Table page of a Visual Basic application with a search on Name in its
    ' panel, bound as the Table Panel Wizard's Finish binds it (PanelBinder.BindSearchFilter),
    ' shows every row, and after a postback with a search text only the rows that text finds.
    <Fact>
    Public Sub ShowTableWithASearchShowsOnlyTheRowsItsTextFinds()
        RunWithPage("ShowTable", System.Management.CodeLanguage.VB, Sub()
                                                                        Dim layout As String = Path.Combine(_app, "Customers", "ShowCustomersTable.html")
                                                                        File.WriteAllText(layout, Text.RegularExpressions.Regex.Replace(File.ReadAllText(layout), "(<GEN:LITERAL NAME=""Title"" />\s*</td>\s*</tr>)", "$1<tr><td><GEN:SearchFilter NAME=""CustomersSearch"" /></td></tr>", Text.RegularExpressions.RegexOptions.IgnoreCase))
                                                                        Dim cbf As String = FileManager.GetCBFFilePath(layout)
                                                                        Dim definition As New ComponentDefinitions.ComponentDefinition(cbf)
                                                                        Dim table As New SchemaManagement.XmlTableDefinition(File.ReadAllText(Path.Combine(_app, "App_Code", "Data Access Layer", NamingPolicy.GetTbfFileName("Customers"))))
                                                                        Call New PageBuilder.PanelBinder(definition).BindSearchFilter("CustomersSearch", "TableRows", "", "", "Contains", False, {table.GetColumnByAnyName("Name")}, "", "", "", "", "TableRows", True)
                                                                        definition.PrintToFile(cbf)
                                                                    End Sub)
        Dim rows As Func(Of String, String()) = Function(html) Text.RegularExpressions.Regex.Matches(html, "Alice Archer|Bob Baker").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Value).ToArray()
        Assert.Equal(New String() {"Alice Archer", "Bob Baker"}, rows(New Net.WebClient().DownloadString(Url & "ShowCustomersTable.aspx")))
        Assert.Equal(New String() {"Bob Baker"}, rows(Post("ShowCustomersTable.aspx", New Specialized.NameValueCollection() From {{"CustomersSearch", "bob"}})))
    End Sub

    ' A Show Table page of a Visual Basic application whose panel has the WHERE clause
    ' City is equal to Oslo, as the Query step's dialog writes it and the wizard's Finish binds it,
    ' lists only the row it selects.
    <Fact>
    Public Sub ShowTableWithAWhereClauseListsOnlyTheRowsItSelects()
        Dim query As New ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition()
        query.AddTableAlias("Customers", "Customers")
        query.whereClauses(1) = New SortedList From {{"TableAlias", "Customers"}, {"Field", "[Customers].[City]"}, {"Operator", "="}, {"Operand.Type", "Constant"}, {"Operand.Value", "Oslo"}}
        RunWithPage("ShowTable", System.Management.CodeLanguage.VB, Sub() BindTableRows(Sub(binder) binder.BindTable("TableRows", "Customers", "", "", query, Nothing, Nothing, "", False)))
        Dim html As String = New Net.WebClient().DownloadString(Url & "ShowCustomersTable.aspx")
        Assert.Contains("Alice Archer", html)
        Assert.DoesNotContain("Bob Baker", html)
    End Sub

    ' A Show Table page whose panel the Order By step sorts by Name descending lists its
    ' rows in that order, also a page at a time after a page size of "1.0" (a whole number its
    ' validator lets through).
    <Fact>
    Public Sub ShowTableWithASortOrderListsItsRowsInThatOrder()
        RunWithPage("ShowTable", beforeRun:=Sub() BindTableRows(Sub(binder) binder.BindOrderBy("TableRows", "Name DESC", "")))
        Assert.Matches("(?s)Bob Baker.*Alice Archer", New Net.WebClient().DownloadString(Url & "ShowCustomersTable.aspx"))
        Dim html As String = Post("ShowCustomersTable.aspx", New Specialized.NameValueCollection() From {{"PageSizeTextBox", "1.0"}, {"PageSizeButton", "Go"}})
        Assert.Contains("Bob Baker", html)
        Assert.DoesNotContain("Alice Archer", html)
    End Sub

    ' On a Visual Basic application's ShowCustomersTable of 12 rows, a Show Table panel
    ' added by File › New › Panel and given Customers by the Panel Wizard shows its first 10 rows;
    ' its own page size box and Next show its next page, the first panel's rows staying.
    <Fact>
    Public Sub ATablePanelAddedByNewPanelPagesItsRowsWithItsOwnPagination()
        AddCustomers(12)
        RunWithPage("ShowTable", System.Management.CodeLanguage.VB, Sub()
                                                                        JobsPageTests.AddPanelByMenu(_form, "\Customers\ShowCustomersTable.html", "ShowTable")
                                                                        JobsPageTests.GivePanelItsTable(_form, "TableRows1", "Customers")
                                                                        _form.miFile_Save.PerformClick()
                                                                    End Sub)
        Dim rows As Func(Of String, String()) = Function(html) Text.RegularExpressions.Regex.Matches(html, "Customer \d+|Alice Archer|Bob Baker").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Value).ToArray()
        Dim firstPage As String() = rows(New Net.WebClient().DownloadString(Url & "ShowCustomersTable.aspx"))
        Assert.Equal(firstPage.Take(10).ToArray(), firstPage.Skip(10).ToArray())
        Dim nextPage As String() = rows(Post("ShowCustomersTable.aspx", New Specialized.NameValueCollection() From {{"Pagination1PageSizeTextBox", "4"}, {"Pagination1NextPageButton", "Next"}}))
        Assert.Equal(firstPage.Take(10).Concat({"Customer 5", "Customer 6", "Customer 7", "Customer 8"}).ToArray(), nextPage)
    End Sub

    ' The Customers page's panel bound as the Table Panel Wizard's Finish binds it (CBFEditor.UpdateRecord).
    Private Sub BindTableRows(ByVal bind As Action(Of PageBuilder.PanelBinder))
        Dim cbf As String = FileManager.GetCBFFilePath(Path.Combine(_app, "Customers", "ShowCustomersTable.html"))
        Dim definition As New ComponentDefinitions.ComponentDefinition(cbf)
        bind(New PageBuilder.PanelBinder(definition))
        definition.PrintToFile(cbf)
    End Sub

    ' A Show Record page of a Visual Basic application with Orders included on the
    ' Record Panel Wizard's Master-Detail step shows the record's orders only.
    <Fact>
    Public Sub ShowRecordWithAMasterDetailPanelShowsOnlyTheRecordsOrders()
        Query("CREATE TABLE " & _database & ".Orders (OrderID INT PRIMARY KEY, CustomerID INT, Amount DECIMAL(10,2), FOREIGN KEY (CustomerID) REFERENCES Customers(CustomerID))")
        Query("INSERT INTO " & _database & ".Orders VALUES (1, 1, 10.50), (2, 1, 20.00), (3, 2, 30.25)")
        _tables = {"Customers", "Orders"}
        RunWithPage("ShowRecord", System.Management.CodeLanguage.VB, Sub()
                                                                         ChoosePanel("ShowCustomersRecord", "RecordFields")
                                                                         JobsPageTests.IncludeTheDetailOnTheMasterDetailStep()
                                                                         _form.objPageConfigurator.PanelWizardMenuItem.PerformClick()
                                                                         _form.miFile_Save.PerformClick()
                                                                     End Sub)
        Dim html As String = New Net.WebClient().DownloadString(Url & "ShowCustomersRecord.aspx?CustomerID=1")
        Assert.Matches("(?s)Alice Archer.*10\.50.*20\.00", html)
        Assert.DoesNotContain("30.25", html)
    End Sub

    ' A Show Table page with a filter on City above its rows and City's label a sort
    ' link, bound as the Table Panel Wizard's Finish binds them (PanelBinder), offers the cities;
    ' Oslo chosen shows only Alice's row, and the link clicked orders the rows by City.
    <Fact>
    Public Sub ShowTableWithAFilterShowsOnlyTheRowsOfTheValueChosen()
        RunWithPage("ShowTable", beforeRun:=Sub()
                                                Dim layout As String = Path.Combine(_app, "Customers", "ShowCustomersTable.html")
                                                File.WriteAllText(layout, Text.RegularExpressions.Regex.Replace(File.ReadAllText(layout), "(<GEN:LITERAL NAME=""Title"" />\s*</td>\s*</tr>)", "$1<tr><td><GEN:FieldFilter NAME=""CityFilter"" /></td></tr>", Text.RegularExpressions.RegexOptions.IgnoreCase))
                                                Dim cbf As String = FileManager.GetCBFFilePath(layout)
                                                Dim definition As New ComponentDefinitions.ComponentDefinition(cbf)
                                                Dim city As SchemaManagement.ColumnDefinition = New SchemaManagement.XmlTableDefinition(File.ReadAllText(Path.Combine(_app, "App_Code", "Data Access Layer", NamingPolicy.GetTbfFileName("Customers")))).GetColumnByAnyName("City")
                                                Call New PageBuilder.PanelBinder(definition).BindFieldFilter("CityFilter", "TableRows", "", city, "TableRows", False)
                                                Call New PageBuilder.PanelBinder(definition).BindFieldLabel("CityLabel", "TableRows", "", True, Nothing, city, "TableRows", False)
                                                definition.PrintToFile(cbf)
                                            End Sub)
        Dim rows As Func(Of String, String()) = Function(html) Text.RegularExpressions.Regex.Matches(html, "Alice Archer|Bob Baker").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Value).ToArray()
        Dim page As String = New Net.WebClient().DownloadString(Url & "ShowCustomersTable.aspx")
        Assert.Equal(New String() {"Alice Archer", "Bob Baker"}, rows(page))
        Assert.Matches("<option[^>]*>All</option>\s*<option[^>]*>Bergen</option>\s*<option[^>]*>Oslo</option>\s*</select>", page)
        Assert.Equal(New String() {"Alice Archer"}, rows(Post("ShowCustomersTable.aspx", New Specialized.NameValueCollection() From {{"CityFilter", "Oslo"}})))
        Assert.Equal(New String() {"Bob Baker", "Alice Archer"}, rows(Post("ShowCustomersTable.aspx", New Specialized.NameValueCollection() From {{"__EVENTTARGET", "CityLabel"}})))
    End Sub

    ' A Show Table page of a Visual Basic application whose Table Panel Wizard's Totals
    ' step ticks a Grand Total on Amount shows the sum of all its rows under the words Grand Total.
    <Fact>
    Public Sub ShowTableWithAGrandTotalShowsTheSumOfAllRows()
        Query("ALTER TABLE " & _database & ".Customers ADD Amount DECIMAL(10,2) NOT NULL DEFAULT 20.00")
        Query("INSERT INTO " & _database & ".Customers (Name, City, Amount) VALUES ('Cid Cole', 'Tromso', 30.25)")
        Query("UPDATE " & _database & ".Customers SET Amount = 10.50 WHERE CustomerID = 1")
        RunWithPage("ShowTable", System.Management.CodeLanguage.VB, Sub()
                                                                        ChoosePanel("ShowCustomersTable", "TableRows")
                                                                        JobsPageTests.WhenPanelWizardShown(Sub(dialog, wizard)
                                                                                                               While Not TypeOf CType(wizard, PageBuilderBaseWizard).CurrentStep Is TotalsStep
                                                                                                                   CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
                                                                                                               End While
                                                                                                               ' Amount's row, the last.
                                                                                                               wizard.Controls.Find("GrandTotal", True).OfType(Of CheckBox)().Last().Checked = True
                                                                                                               CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                                                                                                           End Sub)
                                                                        _form.objPageConfigurator.PanelWizardMenuItem.PerformClick()
                                                                        _form.miFile_Save.PerformClick()
                                                                    End Sub)
        Dim html As String = New Net.WebClient().DownloadString(Url & "ShowCustomersTable.aspx")
        Assert.Matches("(?s)Grand Total.*>60\.75<", html)
    End Sub

    <Fact>
    Public Sub ShowRecordShowsTheRecordTheAddressGives()
        RunWithPage("ShowRecord")
        Dim html As String = New Net.WebClient().DownloadString(Url & "ShowCustomersRecord.aspx?CustomerID=2")
        Assert.Contains("Bob Baker", html)
        Assert.DoesNotContain("Alice Archer", html)
    End Sub

    <Fact>
    Public Sub AddRecordInsertsTheRowPosted()
        RunWithPage("AddRecord")
        Post("AddCustomersRecord.aspx", New Specialized.NameValueCollection() From {{"Name", "Carla Cole"}, {"City", "Tromso"}})
        Assert.Equal("Tromso", Query("SELECT City FROM " & _database & ".Customers WHERE Name = 'Carla Cole'"))
    End Sub

    <Fact>
    Public Sub EditRecordWritesTheChangedValue()
        RunWithPage("EditRecord")
        Assert.Contains("value=""Oslo""", New Net.WebClient().DownloadString(Url & "EditCustomersRecord.aspx?CustomerID=1"))
        Post("EditCustomersRecord.aspx?CustomerID=1", New Specialized.NameValueCollection() From {{"CustomerID", "1"}, {"Name", "Alice Archer"}, {"City", "Stavanger"}})
        Assert.Equal("Stavanger", Query("SELECT City FROM " & _database & ".Customers WHERE CustomerID = 1"))
    End Sub

    ' The Visual Basic template's load and save: an Edit Record page of a Visual Basic application,
    ' compiled by the development server with Roslyn's Visual Basic compiler (Mono's vbnc is not
    ' here); a syntax error typed into the page's code file meanwhile is answered with that
    ' compiler's error.
    <Fact>
    Public Sub EditRecordOfAVisualBasicApplicationWritesTheChangedValue()
        RunWithPage("EditRecord", System.Management.CodeLanguage.VB)
        Dim page As String = Url & "EditCustomersRecord.aspx?CustomerID=1"
        Assert.Contains("value=""Oslo""", New Net.WebClient().DownloadString(page))
        Post("EditCustomersRecord.aspx?CustomerID=1", New Specialized.NameValueCollection() From {{"CustomerID", "1"}, {"Name", "Alice Archer"}, {"City", "Stavanger"}})
        Assert.Equal("Stavanger", Query("SELECT City FROM " & _database & ".Customers WHERE CustomerID = 1"))

        Dim codeFile As String = Path.Combine(_app, "Customers", "EditCustomersRecord.aspx.vb")
        File.WriteAllText(codeFile, File.ReadAllText(codeFile).Replace("End Class", "Dim broken As Integer = (1 +" & vbLf & "End Class"))
        ' The server sees the change within seconds, and compiles the page again.
        Dim answer As String = Nothing
        Dim waitUntil As DateTime = DateTime.Now.AddSeconds(30)
        Do While answer Is Nothing AndAlso DateTime.Now < waitUntil
            Try
                Call New Net.WebClient().DownloadString(page)
                Thread.Sleep(500)
            Catch ex As Net.WebException When ex.Response IsNot Nothing
                answer = New StreamReader(ex.Response.GetResponseStream()).ReadToEnd()
            End Try
        Loop
        Assert.Contains("BC30201: Expression expected.", answer)
        Assert.DoesNotContain("vbnc", answer)
    End Sub

    ' Tools > Application Security Wizard on a Visual Basic application with a table of
    ' users (admin/secret) gives the Customers page to signed-in users; its Sign In page signs
    ' admin in against the table and returns to that page, a wrong password signs no one in, and
    ' its Sign Out page signs out.
    <Fact>
    Public Sub SignInPageSignsInAgainstTheUserTableAndSignOutPageSignsOut()
        Query("CREATE TABLE " & _database & ".Users (UserID INT AUTO_INCREMENT PRIMARY KEY, UserName VARCHAR(50), Password VARCHAR(50))")
        Query("CREATE TABLE " & _database & ".UserRoles (UserID INT, RoleID INT, PRIMARY KEY (UserID, RoleID), FOREIGN KEY (UserID) REFERENCES Users(UserID))")
        Query("INSERT INTO " & _database & ".Users (UserName, Password) VALUES ('admin', 'secret')")
        RunWithPage("EditTable", System.Management.CodeLanguage.VB, AddressOf SecureCustomersPage)
        Dim cookies As New Net.CookieContainer()
        Dim signIn As String = "Security/SignIn.aspx?ReturnUrl=%2fCustomers%2fEditCustomersTable.aspx"
        Assert.StartsWith("302 /Security/SignIn.aspx?ReturnUrl=", Ask(cookies, "Customers/EditCustomersTable.aspx"))
        Dim form As String = Ask(cookies, signIn)
        Assert.Contains("type=""password""", form)
        Dim viewState As String = "__VIEWSTATE=" & Uri.EscapeDataString(Text.RegularExpressions.Regex.Match(form, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value)
        Assert.Contains("The user name or password is not correct.", Ask(cookies, signIn, viewState & "&UserName=admin&Password=wrong&OKButton=OK"))
        Assert.StartsWith("302 /Security/SignIn.aspx", Ask(cookies, "Customers/EditCustomersTable.aspx"))
        Assert.StartsWith("302 /Customers/EditCustomersTable.aspx ", Ask(cookies, signIn, viewState & "&UserName=admin&Password=secret&OKButton=OK"))
        Assert.Matches("^200 .*Alice Archer", Ask(cookies, "Customers/EditCustomersTable.aspx").Replace(vbLf, " "))
        Ask(cookies, "Security/SignOut.aspx")
        Assert.StartsWith("302 /Security/SignIn.aspx", Ask(cookies, "Customers/EditCustomersTable.aspx"))
    End Sub

    ' A table definition marked after the code was written from it (the security wizard marks the
    ' columns of its table of users) is built into the table's definition class at the next Build.
    <Fact>
    Public Sub ATableDefinitionMarkedAfterTheCodeWasWrittenIsBuiltAsMarked()
        MakeApplication(System.Management.CodeLanguage.VB)
        Dim tbf As String = Path.Combine(_app, "App_Code", "Data Access Layer", NamingPolicy.GetTbfFileName("Customers"))
        File.WriteAllText(tbf, File.ReadAllText(tbf).Replace("</XMLDefinition>", "<IsUserTable>Y</IsUserTable></XMLDefinition>"))
        BuildWith(_form.miBuild_Build)
        Assert.Contains("<IsUserTable>Y</IsUserTable>", File.ReadAllText(Path.Combine(_app, "App_Code", "Data Access Layer", "CustomersDefinition.vb")))
    End Sub

    ' Tools > Application Security Wizard: users from the Users table (the fields its User step
    ' fills), roles from UserRoles, the Customers page for signed-in users, the Sign In and Sign
    ' Out pages as the steps offer them; Finish.
    Private Sub SecureCustomersPage()
        Dim messages As New List(Of String)
        ' The Pages step lists the pages the Application Explorer shows.
        _form.objTreeView.RefreshRoot("")
        SecurityWizardTests.WalkSecurityWizard(_form, messages,
            Sub(wizard)
                CType(wizard.GetCurrentStep(), SecurityModeStep).rbtnRoleBasedSecurity.Checked = True
                CType(wizard.GetCurrentStep(), SecurityModeStep).rbtnProprietoryRoles.Checked = True
                ' Security, User, Roles, Pages, Sign In, Sign Out, Finish.
                For stepNumber As Integer = 1 To 6
                    CType(wizard.WizardNextButton, Button).PerformClick()
                    SecurityWizardTests.ChooseUsersAndRolesTables(wizard)
                    Dim pagesStep As PagesSecurityStep = TryCast(wizard.GetCurrentStep(), PagesSecurityStep)
                    If pagesStep IsNot Nothing Then
                        ' All pages checked (which enables Set), then all but the Customers page unchecked.
                        pagesStep.chkSelectAll.Checked = True
                        For i As Integer = 0 To CType(pagesStep.dgPages.DataSource, DataView).Count - 1
                            pagesStep.dgPages(i, 0) = CStr(pagesStep.dgPages(i, 1)) = "EditCustomersTable.aspx"
                        Next
                        pagesStep.SecuritySettings1.rbtnSignedIn.Checked = True
                        pagesStep.btnSet.PerformClick()
                    End If
                Next
                CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
            End Sub)
        Assert.Empty(messages)
    End Sub

    ' Asks for the page (posting the form values where given) with the cookies, following no
    ' redirect: its status, the address it redirects to and the page.
    Private Shared Function Ask(ByVal cookies As Net.CookieContainer, ByVal page As String, Optional ByVal values As String = Nothing) As String
        Dim request As Net.HttpWebRequest = CType(Net.WebRequest.Create("http://127.0.0.1:8080/" & page), Net.HttpWebRequest)
        request.CookieContainer = cookies
        request.AllowAutoRedirect = False
        If values IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Using writer As New StreamWriter(request.GetRequestStream())
                writer.Write(values)
            End Using
        End If
        Using response As Net.HttpWebResponse = CType(request.GetResponse(), Net.HttpWebResponse)
            Return CInt(response.StatusCode) & " " & response.Headers("Location") & " " & New StreamReader(response.GetResponseStream()).ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub EditTableWritesTheChangedRows()
        RunWithPage("EditTable")
        Post("EditCustomersTable.aspx", New Specialized.NameValueCollection() From {
             {"TableRows$ctl00$CustomerID", "1"}, {"TableRows$ctl00$Name", "Alice Archer"}, {"TableRows$ctl00$City", "Oslo"},
             {"TableRows$ctl01$CustomerID", "2"}, {"TableRows$ctl01$Name", "Bob Baker"}, {"TableRows$ctl01$City", "Molde"}})
        Assert.Equal("Molde", Query("SELECT City FROM " & _database & ".Customers WHERE CustomerID = 2"))
        Assert.Equal("Oslo", Query("SELECT City FROM " & _database & ".Customers WHERE CustomerID = 1"))
    End Sub

    ' Databases > New Custom Query CustOrd on Customers and Orders (all six fields, the
    ' join found), and a Show Table page on it (CustOrd chosen in File > New > Page's Table list,
    ' which offers it): the built page lists the query's joined rows.
    <Fact>
    Public Sub ShowTableOnACustomQueryListsItsJoinedRows()
        Query("CREATE TABLE " & _database & ".Orders (OrderID INT PRIMARY KEY, CustomerID INT, Amount DECIMAL(10,2), FOREIGN KEY (CustomerID) REFERENCES " & _database & ".Customers(CustomerID))")
        Query("INSERT INTO " & _database & ".Orders VALUES (1, 1, 10.50), (2, 1, 20.00), (3, 2, 30.25)")
        RunWithPage("ShowTable", System.Management.CodeLanguage.VB, Sub()
                                                                        MakeCustOrd("DatabaseShop1", _database)
                                                                        ' File > New > Page: Show Table on CustOrd, chosen in the Location step's Table list.
                                                                        Using dialog As New PageCreationDialog()
                                                                            dialog.Show()
                                                                            With dialog.WizardController
                                                                                .JumpToStep(PageCreationWizard.SelectionStepName)
                                                                                .SelectionStep.PageCreationTree.SelectedNode = .SelectionStep.PageCreationTree.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "ShowTable")
                                                                                .JumpToStep(PageCreationWizard.LocationStepName)
                                                                                .LocationStep.PageNameBoxField.Text = "ShowCustOrdTable"
                                                                                .LocationStep.FieldGroupField.DatabaseGroupTableField.SelectServer("127.0.0.1", False)
                                                                                .LocationStep.FieldGroupField.DatabaseGroupTableField.SelectDatabase(_database, False)
                                                                                Assert.NotEqual(-1, .LocationStep.FieldGroupField.DatabaseGroupTableField.SelectTable("CustOrd", False))
                                                                                .JumpToStep(PageCreationWizard.FinishStepName)
                                                                                CType(.Controls.Find("finish", True)(0), Button).PerformClick()
                                                                            End With
                                                                        End Using
                                                                    End Sub)
        ' Each row's name and amount; the query gives Alice's two orders in no set order.
        Dim values As String() = Text.RegularExpressions.Regex.Matches(New Net.WebClient().DownloadString(Url & "../CustOrd/ShowCustOrdTable.aspx"), "Alice Archer|Bob Baker|\d+\.\d\d").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Value).ToArray()
        Assert.Equal({"Alice Archer 10.50", "Alice Archer 20.00", "Bob Baker 30.25"}, Enumerable.Range(0, values.Length \ 2).Select(Function(i) values(2 * i) & " " & values(2 * i + 1)).OrderBy(Function(row) row))
    End Sub

    ' Databases > New Custom Query CustOrd on the connection's Customers and Orders, all six fields
    ' chosen (the join found), Finish.
    Friend Shared Sub MakeCustOrd(ByVal connection As String, ByVal database As String)
        Using queryDialog As New PageBuilderWizardDialog(PageBuilderWizardDialog.WizardType.CustomQuery, Nothing)
            Dim wizard As New CustomQueryWizard(False, CustomQueryWizard.DatabaseServerStepName, "CustOrd")
            queryDialog.HostWizard(wizard)
            queryDialog.Show()
            queryDialog.CurrentDBConnection = New DatabaseConnectionManager().GetConnection(connection)
            For Each column As String In {"Customers.CustomerID", "Customers.Name", "Customers.City", "Orders.OrderID", "Orders.CustomerID", "Orders.Amount"}
                Dim parts As String() = column.Split("."c)
                queryDialog.AddTableName(parts(0), New TableInfo("127.0.0.1", database, parts(0), parts(0), Definition.TABLETYPES.GENERIC))
                queryDialog.EnsureAllTablesAreLinked(Nothing)
                queryDialog.InsertColumnDef(parts(0), parts(1), parts(0), -1)
            Next
            wizard.JumpToStep(CustomQueryWizard.TablesStepName)
            wizard.JumpToStep(wizard._queryStep)
            CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
        End Using
    End Sub

    ' A Visual Basic Show Table page on whose panel the Table Panel Wizard's Buttons step
    ' ticked Edit, Delete and Export: Edit opens the Edit Record page of the row ticked in its row's
    ' check box, Delete removes the row ticked, Export answers with the rows as CSV.
    <Fact>
    Public Sub ShowTableEditsAndDeletesTheTickedRowAndExportsTheRowsAsCsv()
        RunWithPage("ShowTable", System.Management.CodeLanguage.VB, Sub() TickButtons("ShowCustomersTable", "cbxEditButton", "cbxDeleteButton", "cbxExportButton"))
        Assert.Contains("value=""Bob Baker""", Post("ShowCustomersTable.aspx", New Specialized.NameValueCollection() From {{"TableRows$ctl01$TableRowsSelection", "on"}, {"EditButton", "Edit"}}))
        Post("ShowCustomersTable.aspx", New Specialized.NameValueCollection() From {{"TableRows$ctl00$TableRowsSelection", "on"}, {"DeleteButton", "Delete"}})
        Assert.Equal(0L, Query("SELECT COUNT(*) FROM " & _database & ".Customers WHERE CustomerID = 1"))
        Assert.Equal("CustomerID,Name,City" & vbCrLf & "2,Bob Baker,Bergen" & vbCrLf, Post("ShowCustomersTable.aspx", New Specialized.NameValueCollection() From {{"ExportButton", "Export"}}))
    End Sub

    ' The Table Panel Wizard on the Customers page's TableRows, those boxes ticked on its Buttons
    ' step, Finish and File > Save.
    Private Sub TickButtons(ByVal page As String, ByVal ParamArray boxes As String())
        ChoosePanel(page, "TableRows")
        JobsPageTests.WhenPanelWizardShown(Sub(dialog, wizard)
                                               For i As Integer = 1 To 4
                                                   CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
                                               Next
                                               For Each box As String In boxes
                                                   JobsPageTests.TickAllowingRebuild(wizard, box)
                                               Next
                                               CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                                           End Sub)
        _form.objPageConfigurator.PanelWizardMenuItem.PerformClick()
        _form.miFile_Save.PerformClick()
    End Sub

    ' An Edit Table page whose Buttons step ticked Add, posted as a browser posts
    ' what each answer shows: Add, the new row filled in and Bob's City changed, Add again (what was
    ' typed stays), the second new row filled in, Save and Save again: the table holds each new row
    ' once and Bob's new City.
    <Fact>
    Public Sub EditTableSavesAnAddedRowOnceOverTwoSaves()
        RunWithPage("EditTable", beforeRun:=Sub() TickButtons("EditCustomersTable", "cbxAddButton"))
        Dim html As String = Post("EditCustomersTable.aspx", New Specialized.NameValueCollection(), "AddButton")
        html = Post("EditCustomersTable.aspx", New Specialized.NameValueCollection() From {{"TableRows$ctl02$Name", "Dora"}, {"TableRows$ctl02$City", "Bodo"}, {"TableRows$ctl01$City", "Molde"}}, "AddButton", html)
        html = Post("EditCustomersTable.aspx", New Specialized.NameValueCollection() From {{"TableRows$ctl03$Name", "Eva"}, {"TableRows$ctl03$City", "Alta"}}, form:=html)
        Post("EditCustomersTable.aspx", New Specialized.NameValueCollection(), form:=html)
        Assert.Equal("Molde", Query("SELECT City FROM " & _database & ".Customers WHERE CustomerID = 2"))
        Assert.Equal(1L, Query("SELECT COUNT(*) FROM " & _database & ".Customers WHERE Name = 'Dora' AND City = 'Bodo'"))
        Assert.Equal(1L, Query("SELECT COUNT(*) FROM " & _database & ".Customers WHERE Name = 'Eva' AND City = 'Alta'"))
    End Sub

    ' The server Run has started serves the application as last built: a page added in
    ' a folder of its own and built while it runs answers at the next request.
    <Fact>
    Public Sub APageBuiltWhileTheServerRunsAnswersAtTheNextRequest()
        RunWithPage("ShowTable")
        AddPage("Clients", "ShowRecord")
        BuildWith(_form.miBuild_Build)
        Assert.Contains("Bob Baker", New Net.WebClient().DownloadString("http://127.0.0.1:8080/Clients/ShowClientsRecord.aspx?CustomerID=2"))
    End Sub

End Class
