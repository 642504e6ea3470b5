Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main

' The page group's jobs on the main window, as its menus and toolbar call them (MainForm.Jobs.vb).
' Needs a display (xvfb-run). The no-licence state disables the items; a test enables the one it
' clicks, as a licensed designer would have it.
Public Class JobsPageTests
    Implements IDisposable

    Private ReadOnly _form As MainForm
    Private ReadOnly _livePreview As Boolean = DesignerSettings.Current.ViewLivePreview
    Private ReadOnly _appExplorer As Boolean = DesignerSettings.Current.ViewAppExplorer
    Private _app As String
    Private _database As String
    ' The columns of the shop's Customers table, as a page's definition lists them, and the statement
    ' that makes it in the shop database ({0} the database).
    Private Const CustomersColumns As String = "<Column InternalName=""0""><columnName>CustomerID</columnName><columnType>Number</columnType><columnPK>Y</columnPK></Column><Column InternalName=""1""><columnName>Name</columnName><columnType>String</columnType></Column><Column InternalName=""2""><columnName>City</columnName><columnType>String</columnType></Column>"
    Private Const CustomersTable As String = "CREATE TABLE {0}.Customers (CustomerID INT PRIMARY KEY, Name VARCHAR(50), City VARCHAR(50))"

    Public Sub New()
        _form = New MainForm(New String() {})
        _form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        DesignerSettings.Current.ViewLivePreview = _livePreview
        DesignerSettings.Current.ViewAppExplorer = _appExplorer
        _form.Dispose()
        If _app IsNot Nothing Then
            SessionState.Remove("AppDirectory")
            SessionState.Remove("AppShortName")
            IO.Directory.Delete(_app, True)
        End If
        If _database IsNot Nothing Then JobsAppTests.Execute("DROP DATABASE IF EXISTS " & _database)
    End Sub

    ' Job 9: with a page open on its Design tab but no page editor, Edit > Select All goes to the
    ' edit manager, which works on the focused text box.
    <Fact>
    Public Sub EditSelectAllWithAPageOpenSelectsTheTextOfTheFocusedBox()
        Dim pageFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "jobspage_" & Guid.NewGuid().ToString("N") & ".aspx")
        IO.File.WriteAllText(pageFile, "<html></html>")
        Dim pageNode As New TypedTreeNode("Orders.aspx", 0, 0, TypedTreeNode.TreeNodeType.Aspx, TypedTreeNode.TreeNodeStatusType.Active)
        pageNode.Tag = pageFile
        Try
            WorkAreaManager.SetDesignerTreeNodeSelected(pageNode, True)
            _form.tbxSearchString.Text = "grid panel"
            _form.ActiveControl = _form.tbxSearchString
            _form.tbxSearchString.SelectionLength = 0

            EditMenuHandler.Edit_Click(_form.miEdit_SelectAll, EventArgs.Empty)

            Assert.Equal("grid panel", _form.tbxSearchString.SelectedText)
        Finally
            WorkAreaManager.ClearWorkArea()
            IO.File.Delete(pageFile)
        End Try
    End Sub

    ' Job 11: View > Application Explorer unchecked hides the tree's pane and is remembered;
    ' View > Output hides the output area and clears its check mark.
    <Fact>
    Public Sub ViewItemsHideTheirPanes()
        _form.miView_ApplicationExplorer.Checked = True
        ContextManager.ShowMainTreeView(True)
        ContextManager.ShowOutputArea(True)

        _form.miView_ApplicationExplorer.PerformClick()
        _form.miView_Output.PerformClick()

        Assert.False(_form.objTreeView.Visible)
        Assert.False(DesignerSettings.Current.ViewAppExplorer)
        Assert.False(_form.miView_Output.Checked)
    End Sub

    ' Job 11: View > Toolbox hides the toolbox beside a page and shows it again, as remembered.
    <Fact>
    Public Sub ViewToolboxHidesAndShowsTheToolbox()
        Dim remembered As Boolean = DesignerSettings.Current.ViewToolbox
        _form.miView_Toolbox.Checked = True
        ContextManager.ShowMainToolbox(True, True)
        Assert.True(_form.objToolboxContent.Control.Visible)

        _form.miView_Toolbox.PerformClick()
        Assert.False(_form.objToolboxContent.Control.Visible)
        _form.miView_Toolbox.PerformClick()
        Assert.True(_form.objToolboxContent.Control.Visible)
        DesignerSettings.Current.ViewToolbox = remembered
    End Sub

    ' Job 11: View > Refresh shows a file put into the application's folder outside the designer.
    <Fact>
    Public Sub ViewRefreshShowsAFileAddedOutsideTheDesigner()
        OpenApplication()
        Dim nodePath As String = ProjectTreeView.PresentationLayerName & "\Shared\Help.html"
        IO.File.WriteAllText(IO.Path.Combine(_app, "Shared", "Help.html"), "<html></html>")
        Assert.Null(_form.objTreeView.FindNodeByNodePath(nodePath))
        _form.miView_Refresh.Enabled = True

        _form.miView_Refresh.PerformClick()

        Assert.NotNull(_form.objTreeView.FindNodeByNodePath(nodePath))
    End Sub

    ' Job 12: Live Preview and Design Mode are an exclusive pair, and the choice is what the next
    ' main window's View menu starts with.
    <Fact>
    Public Sub LivePreviewIsKeptForTheNextWindow()
        _form.miView_LivePreview.PerformClick()
        Assert.False(_form.miView_DesignMode.Checked)
        _form.Dispose()

        Using nextForm As New MainForm(New String() {})
            Assert.True(nextForm.miView_LivePreview.Checked)
            Assert.False(nextForm.miView_DesignMode.Checked)
        End Using
    End Sub

    ' Job 13: File > New > Page opens the page creation wizard on its introduction; on its
    ' location step, choosing a user control gives the page name the .ascx extension.
    <Fact>
    Public Sub PageCreationWizardNamesAUserControlAscx()
        Using dialog As New PageCreationDialog()
            dialog.Show()
            Application.DoEvents()
            Dim wizard As PageCreationWizard = dialog.WizardController
            Assert.Same(wizard.IntroductionStep, wizard.CurrentStep)
            Assert.True(wizard.NextEnabled)

            wizard.JumpToStep(PageCreationWizard.LocationStepName)
            wizard.LocationStep.PageNameBoxField.Text = "Orders.aspx"
            wizard.LocationStep.AscxRadioButton.Checked = True

            Assert.Equal("Orders.ascx", wizard.LocationStep.PageNameBoxField.Text)

            ' The wizard's Cancel ends the dialog that hosts it.
            CType(wizard.Controls.Find("cancel", True)(0), Button).PerformClick()
            Assert.True(dialog.IsDisposed)
        End Using
    End Sub

    ' Job 14: File > New > Panel opens the add panel wizard (ShowWizard, shown modeless here) for
    ' the selected page's definition, on its introduction, from which Next leads on to the panel
    ' selection.
    <Fact>
    Public Sub AddPanelWizardOpensOnItsIntroduction()
        Dim pageFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "jobspage_" & Guid.NewGuid().ToString("N") & ".aspx")
        Dim compDef As ComponentDefinitions.ComponentDefinition = ComponentDefinitionCache.GetComponentDefinition(FileManager.GetCBFFilePath(PageFileOperations.GetLayoutFilePath(pageFile)), False)
        Using dialog As New AddPanelWizardDialog(_form.objTreeView, compDef, AddPanelWizardDialog.InsertPanelPosition.None, "")
            dialog.Show()
            Application.DoEvents()
            Dim wizard As AddPanelWizard = dialog.Controller
            Assert.Same(compDef, wizard.ComponentDef)
            Assert.Same(wizard.IntroductionStep, wizard.CurrentStep)
            Assert.True(wizard.NextEnabled)
            Assert.Same(wizard.SelectionStep, wizard.GetStep(wizard.IntroductionStep.NextStep))
            Assert.Equal("ShowTable", wizard.SelectionStep.PanelCreationTreeControl.Nodes(0).Nodes(0).Nodes(0).Text)
        End Using
    End Sub

    ' Job 14 with no page selected in the Application Explorer: File > New > Panel says so.
    <Fact>
    Public Sub NewPanelWithoutAPageSaysSo()
        Dim titles As New List(Of String)
        Dim closer As New Timer()
        closer.Interval = 300
        AddHandler closer.Tick, Sub() TestWindows.CloseMessageBoxes(titles)
        closer.Start()
        Try
            _form.miFile_New_Panel.PerformClick()
        Finally
            closer.Dispose()
        End Try
        Assert.Equal(New String() {"Add Panel"}, titles.ToArray())
    End Sub

    ' Job 14, File > New > Panel on a page of the open application: Finish adds the chosen kind of
    ' panel (the markup of its shipped definition) to the page's layout and a compositor for it to
    ' the page's definition.
    <Fact>
    Public Sub NewPanelFinishAddsThePanelToThePageFiles()
        Dim layout As String = AddShowRecordPanelByMenu(Nothing)
        Assert.Contains("<GEN:CONTROL NAME=""RecordFields"" />", IO.File.ReadAllText(layout))
        Assert.Contains("Name=""ShowRecordPanel1""", IO.File.ReadAllText(IO.Path.ChangeExtension(layout, ".xml")))
    End Sub

    ' Job 14: the page shows anew with Properties on, as when the user selects it.
    <Fact>
    Public Sub NewPanelLeavesThePagePropertiesOn()
        AddShowRecordPanelByMenu(Nothing)
        Assert.True(_form.tbbPageProperties.Enabled)
        Assert.True(_form.miTools_PageProperties.Enabled)
    End Sub

    ' Job 14 on a page built as File > New > Page builds it (shipped definition and page style):
    ' the panel goes at the end of the page's content, above its footer.
    <Fact>
    Public Sub NewPanelGoesIntoThePageContent()
        OpenApplication()
        IO.File.WriteAllText(IO.Path.Combine(_app, "AppInfo.xml"), "<AppInfo><Name>Shop</Name><FrameworkVersion>2.0</FrameworkVersion><Theme>Kilimanjaro</Theme></AppInfo>")
        Designer.AppInfoSettings.GetApplicationSettings()
        Dim page As PreDefinedPageProperties = PredefinedPageManger.CreatePage(_app, "Orders", "Orders", "ShowTable")
        Dim orders As New SchemaManagement.XmlTableDefinition("<XMLDefinition DocType=""TABLE"" Type=""GENERIC""><ColumnDefinition><Column InternalName=""0""><columnName>Amount</columnName><columnType>Number</columnType></Column></ColumnDefinition><TableName>Orders</TableName></XMLDefinition>")
        page.PanelProps.TablePropsList = AppWizardUtils.GetDefaultTableProps(orders, page.PanelProps.PanelTemplateObj, Nothing, True, False, Nothing)
        Call New PreDefinedPageBuilder(page, False, Nothing).Process()

        Dim html As String = IO.File.ReadAllText(AddShowRecordPanelByMenu(IO.Path.Combine(_app, "Orders", "ShowOrdersTable.html")))
        Assert.InRange(html.IndexOf("RecordFields"), html.IndexOf("Pagination"), html.LastIndexOf("</td></tr>", html.IndexOf("PageFooter")))
    End Sub

    ' Job 14 twice on one page: the second panel's controls get names of their own (Title1, ...),
    ' so the page holds no two controls of one name.
    <Fact>
    Public Sub NewPanelNamesItsControlsUniquelyOnThePage()
        Dim layout As String = AddShowRecordPanelByMenu(AddShowRecordPanelByMenu(Nothing))
        Dim html As String = IO.File.ReadAllText(layout)
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(html, "NAME=""Title""").Count)
        Assert.Contains("<GEN:LITERAL NAME=""Title1"" />", html)
        Assert.Contains("<GEN:CONTROL NAME=""RecordFields1"" />", html)
    End Sub

    ' Job 14, then an edit of the page (its panel's Buttons deleted in Page Panels) and File >
    ' Save: the page editor drops the compositors whose tag is not on the page; the added panel's
    ' compositor names its tag, so the page keeps both, also when opened again.
    <Fact>
    Public Sub NewPanelIsKeptWhenThePageIsSaved()
        Dim layout As String = AddShowRecordPanelByMenu(Nothing)
        ChoosePanel("Buttons")
        _form.miEdit_Delete.PerformClick()
        _form.miFile_Save.PerformClick()

        Dim definition As New ComponentDefinitions.ComponentDefinition(IO.Path.ChangeExtension(layout, ".xml"))
        Assert.True(definition.IsCompositorExisting("ShowRecordPanel1"))
        Dim html As String = IO.File.ReadAllText(layout)
        Assert.Contains("<GEN:GROUP NAME=""ShowRecordPanel1"">", html)
        Assert.DoesNotContain("NAME=""Buttons""", html)
    End Sub

    ' File > New > Panel on the page of the layout (Nothing: a page OrdersPage of the open
    ' application), selected in the Application Explorer: a panel of that kind (Show Record unless
    ' told) chosen and Finish. Returns the layout.
    Private Function AddShowRecordPanelByMenu(ByVal layout As String, Optional ByVal kind As String = "ShowRecord") As String
        If layout Is Nothing Then
            OpenApplication()
            IO.Directory.CreateDirectory(IO.Path.Combine(_app, "Orders"))
            layout = IO.Path.Combine(_app, "Orders", "OrdersPage.html")
            IO.File.WriteAllText(layout, "<html><body><table class=""page""></table></body></html>")
            IO.File.WriteAllText(IO.Path.ChangeExtension(layout, ".xml"), "<ComponentDefinition><Self GenerateDirectory=""Orders"" Name=""OrdersPage"" Layout=""Orders\OrdersPage.html"" Type=""Page"" /></ComponentDefinition>")
        End If
        AddPanelByMenu(_form, layout.Substring(_app.Length), kind)
        Return layout
    End Function

    ' File > New > Panel on the page at that path of the application's pages, selected in the
    ' Application Explorer: a panel of that kind chosen and Finish.
    Friend Shared Sub AddPanelByMenu(ByVal form As MainForm, ByVal page As String, ByVal kind As String)
        form.HandleRefreshTree()
        ' In Design Mode: a Live Preview would start the development web server, left running.
        If Not form.miView_DesignMode.Checked Then form.miView_DesignMode.PerformClick()
        form.objTreeView.SelectedNode = form.objTreeView.FindNodeByNodePath(ProjectTreeView.PresentationLayerName & page.Replace("/"c, "\"c))
        Dim closer As New Timer()
        closer.Interval = 300
        AddHandler closer.Tick, Sub()
                                    Dim dialog As AddPanelWizardDialog = AddPanelWizardDialog.Instance
                                    If dialog Is Nothing OrElse Not dialog.Visible Then Return
                                    Dim wizard As AddPanelWizard = dialog.Controller
                                    Dim kinds As TreeView = wizard.SelectionStep.PanelCreationTreeControl
                                    kinds.SelectedNode = kinds.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = kind)
                                    For Each button As String In New String() {"next", "next", "finish"}
                                        CType(wizard.Controls.Find(button, True)(0), Button).PerformClick()
                                    Next
                                    If dialog.Visible Then dialog.Close()
                                End Sub
        closer.Start()
        Try
            form.miFile_New_Panel.PerformClick()
        Finally
            closer.Dispose()
        End Try
    End Sub

    ' The open application the jobs below work on, as File > Open Application leaves it (its
    ' folder and name in the session, the explorer loaded): its folder holds a page, the data
    ' access code, the folders it keeps for itself and a database connection in its Web.config.
    Private Sub OpenApplication()
        _app = IO.Path.Combine(IO.Path.GetTempPath(), "gvpage_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(_app, "Shared"))
        IO.Directory.CreateDirectory(IO.Path.Combine(_app, "Bin"))
        IO.Directory.CreateDirectory(IO.Path.Combine(_app, "App_Code", "Data Access Layer"))
        IO.File.WriteAllText(IO.Path.Combine(_app, "Web.config"), "<configuration><appSettings><add key=""DatabaseShop"" value=""ServerType=MySqlServer;Data Source=127.0.0.1;Initial Catalog=shop"" /></appSettings></configuration>")
        IO.File.WriteAllText(IO.Path.Combine(_app, "AppInfo.xml"), "<AppInfo><Name>Shop</Name><FrameworkVersion>2.0</FrameworkVersion></AppInfo>")
        IO.File.WriteAllText(IO.Path.Combine(_app, "Shared", "Default.aspx"), "")
        IO.File.WriteAllText(IO.Path.Combine(_app, "App_Code", "Data Access Layer", "OrdersTable.vb"), "")
        SessionState.Item("AppDirectory") = _app
        SessionState.Item("AppShortName") = "Shop"
        _form.HandleRefreshTree()
    End Sub

    ' Job 3: the Application Explorer of an opened application shows its pages (without the
    ' folders it keeps for itself), its code layers and its database connections.
    <Fact>
    Public Sub ExplorerShowsThePagesCodeAndDatabasesOfTheApplication()
        OpenApplication()
        Dim tree As ProjectTreeView = _form.objTreeView
        Assert.NotNull(tree.FindNodeByNodePath("Presentation Layer (Pages)\Shared\Default.aspx"))
        Assert.Null(tree.FindNodeByNodePath("Presentation Layer (Pages)\Bin"))
        Assert.Null(tree.FindNodeByNodePath("Presentation Layer (Pages)\App_Code"))
        Assert.NotNull(tree.FindNodeByNodePath("Data Access Layer\OrdersTable.vb"))
        Assert.NotNull(tree.FindNodeByNodePath("Databases\shop on 127.0.0.1"))
    End Sub

    ' Job 13, File > New > Page on an open application: the Page step lists the shipped page
    ' kinds under their groups; on the Location step, Next without a page name gets the wizard's
    ' message and stays. With no application open the item opens nothing.
    <Fact>
    Public Sub NewPageListsThePageKindsAndAsksForAName()
        _form.miFile_New_Page.PerformClick()
        Assert.Null(PageCreationDialog.CurrentInstance)

        OpenApplication()
        Dim kinds As New List(Of String)
        Dim messages As New List(Of String)
        Dim stepAfterNext As Object = Nothing
        Dim boxCloser As New Timer()
        boxCloser.Interval = 300
        AddHandler boxCloser.Tick, Sub() TestWindows.CloseMessageBoxes(messages)
        Dim closer As New Timer()
        closer.Interval = 300
        AddHandler closer.Tick, Sub()
                                    Dim dialog As PageCreationDialog = PageCreationDialog.CurrentInstance
                                    If dialog Is Nothing OrElse Not dialog.Visible OrElse kinds.Count > 0 Then Return
                                    Dim wizard As PageCreationWizard = dialog.WizardController
                                    For Each group As TreeNode In wizard.SelectionStep.PageCreationTree.Nodes(0).Nodes
                                        For Each kind As TreeNode In group.Nodes
                                            kinds.Add(group.Text & "\" & kind.Text)
                                        Next
                                    Next
                                    wizard.JumpToStep(PageCreationWizard.LocationStepName)
                                    CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
                                    stepAfterNext = wizard.CurrentStep
                                    dialog.Close()
                                End Sub
        boxCloser.Start()
        closer.Start()
        Try
            _form.miFile_New_Page.PerformClick()
        Finally
            closer.Dispose()
            boxCloser.Dispose()
        End Try

        Assert.Contains("Data Display\ShowTable", kinds)
        Assert.Contains("Data Entry\AddRecord", kinds)
        Assert.Equal(New String() {"New Page"}, messages.ToArray())
        Assert.IsType(Of PageFolderSettingsControl)(stepAfterNext)
    End Sub

    ' Job 13, what File > New > Page's Finish (and the Application Wizard's table pages) build:
    ' the page of a kind for a table, from the shipped page definition inside the page layout of
    ' the application's page style, written as the page's layout and component definition.
    <Fact>
    Public Sub NewPageIsWrittenFromTheShippedDefinitionAndPageStyle()
        Dim html As String = IO.File.ReadAllText(BuildOrdersTablePage())
        Assert.Contains("<title>OrdersTable</title>", html)
        Assert.Contains("<GEN:CONTROL NAME=""PageHeader"" />", html)
        Assert.Contains("<GEN:CONTROL NAME=""Pagination"" />", html)
        Assert.Contains("<GEN:FIELDVALUE NAME=""Amount"" />", html)
        ' The fields' table stands in the panel's cell, not in an empty table of its own.
        Assert.DoesNotContain("<table><table", html)
        Assert.True(IO.File.Exists(IO.Path.Combine(_app, "Orders", "OrdersTable.xml")))
    End Sub

    ' The Show Table page File > New > Page (and the Application Wizard) builds has its
    ' Pagination on the theme's Pagination layout, linked to TableRows and moving its pages, and
    ' TableRows its default page size.
    <Fact>
    Public Sub NewTablePageHasThePaginationOfItsRowsWithTheirPageSize()
        Dim definition As New ComponentDefinitions.ComponentDefinition(IO.Path.ChangeExtension(BuildOrdersTablePage(), ".xml"))
        Assert.Equal("Pagination", definition.GetCompositorAttribute("Pagination", "Type"))
        Assert.Equal("..\Shared\Pagination.html", definition.GetCompositorAttribute("Pagination", "Layout"))
        Assert.Equal("10", definition.GetCompositorPassthroughAttribute("TableRows", "PageSize"))
        Assert.Equal("Pagination-CurrentPage", definition.GetCompositorPassthroughAttribute("TableRows", "PaginationCurrentPage"))
        Assert.Equal("TableRows", definition.GetCompositorPassthroughAttribute("Pagination", "NextPage-Consumers"))
    End Sub

    ' The Show Table page OrdersTable of the open application's page style, as File > New > Page
    ' builds it for a table Orders with a field Amount. Returns its layout.
    Private Function BuildOrdersTablePage() As String
        Return BuildShowTablePage("Orders", "OrdersTable", "<Column InternalName=""0""><columnName>Amount</columnName><columnType>Number</columnType></Column>")
    End Function

    ' The Show Table page (or the page of that kind) of a table with those columns, in the open
    ' application's page style, as File > New > Page builds it under pageName, or the Application
    ' Wizard under its own name (ShowOrdersTable) when pageName is Nothing. Returns its layout.
    Private Function BuildShowTablePage(ByVal table As String, ByVal pageName As String, ByVal columns As String, Optional ByVal kind As String = "ShowTable") As String
        OpenApplication()
        IO.File.WriteAllText(IO.Path.Combine(_app, "AppInfo.xml"), "<AppInfo><Name>Shop</Name><Theme>Kilimanjaro</Theme><FrameworkVersion>2.0</FrameworkVersion></AppInfo>")
        Designer.AppInfoSettings.GetApplicationSettings()

        Dim page As PreDefinedPageProperties = PredefinedPageManger.CreatePage(_app, table, table, kind)
        If pageName IsNot Nothing Then page.DestinationLayoutPageName = pageName
        Dim definition As New SchemaManagement.XmlTableDefinition("<XMLDefinition DocType=""TABLE"" Type=""GENERIC""><ColumnDefinition>" & columns & "</ColumnDefinition><TableName>" & table & "</TableName></XMLDefinition>")
        page.PanelProps.TablePropsList = AppWizardUtils.GetDefaultTableProps(definition, page.PanelProps.PanelTemplateObj, Nothing, True, False, Nothing)
        Dim builder As New PreDefinedPageBuilder(page, False, Nothing)
        builder.Process()
        Return IO.Path.Combine(_app, table, page.DestinationLayoutPageName & ".html")
    End Function

    ' A page the Application Wizard writes, opened from the Application Explorer on the
    ' Design tab, is handed to the browser with every item of its layout, past the page style's
    ' single GEN:CONTROL tags (PageHeader, Menu ...).
    <Fact>
    Public Sub DesignTabHandsTheBrowserEveryItemOfThePage()
        BuildShowTablePage("Customers", Nothing, CustomersColumns)
        OpenPage("Customers\ShowCustomersTable.html")

        ' The page the editor last wrote for its browser (WebBrowserControl.UpdateContent).
        Dim written As String = IO.Directory.GetFiles(IO.Path.GetTempPath(), "GalvaVikPreview_" & Process.GetCurrentProcess().Id & "_*.htm").OrderBy(Function(f) CInt(IO.Path.GetFileNameWithoutExtension(f).Split("_"c).Last())).Last()
        Dim html As String = IO.File.ReadAllText(written)
        Assert.Contains(">Title</span>", html)
        Assert.Contains(">CityLabel</span>", html)
        Assert.Contains(">City</span>", html)
        Assert.Contains("ISDNAME=""Pagination""", html)
        Assert.Contains("ISDNAME=""PageFooter""", html)
    End Sub

    ' Job: an edit in a page's HTML tab marks the page changed; File > Save writes the layout as
    ' edited, and the Design tab works on it, so its save keeps the edit (and the table's rows tag
    ' where it was).
    <Fact>
    Public Sub HtmlTabEditIsSavedAsEditedAndKeptByTheDesignTab()
        Dim layout As String = BuildOrdersTablePage()
        Dim view As TextBoxBase = OpenOrdersTableHtmlTab()
        Dim tabs As PagePropertiesTabControl = _form.objPagePropertiesTabControl
        view.Select(view.Text.IndexOf("OrdersTable</title>"), "OrdersTable".Length)
        view.SelectedText = "Order List"
        Dim expected As String = IO.File.ReadAllText(layout).Replace("<title>OrdersTable</title>", "<title>Order List</title>")
        Assert.True(_form.miFile_Save.Enabled)

        _form.miFile_Save.PerformClick()
        Assert.Equal(expected, IO.File.ReadAllText(layout))

        tabs.SelectedTab = tabs.tabpageDesign
        ChoosePanel("Pagination")
        _form.miEdit_Delete.PerformClick()
        _form.miFile_Save.PerformClick()
        Dim html As String = IO.File.ReadAllText(layout)
        Assert.Contains("<title>Order List</title>", html)
        Assert.DoesNotContain("Pagination", html)
        Assert.Contains("</tr><GEN:TABLE NAME=""TableRows""><tr>", html)
    End Sub

    ' A layout ending in one character after its last tag (a single line feed) keeps
    ' it when the Design tab saves the page.
    <Fact>
    Public Sub DesignTabSaveKeepsTheLastCharacterAfterTheLastTag()
        Dim layout As String = BuildOrdersTablePage()
        IO.File.WriteAllText(layout, IO.File.ReadAllText(layout).TrimEnd() & vbLf)
        OpenPage("Orders\OrdersTable.html")
        ChoosePanel("Pagination")
        _form.miEdit_Delete.PerformClick()
        _form.miFile_Save.PerformClick()
        Dim html As String = IO.File.ReadAllText(layout)
        Assert.DoesNotContain("Pagination", html)
        Assert.EndsWith(">" & vbLf, html)
    End Sub

    ' The panel chosen in Page Panels after an HTML-tab save is the one Edit > Delete
    ' takes off, also when it was chosen before the save (the reloaded page editor had selected
    ' PageHeader while the pane kept its old choice).
    <Fact>
    Public Sub PanelChosenAfterAnHtmlTabSaveIsTheOneDeleted()
        Dim layout As String = BuildOrdersTablePage()
        Dim view As TextBoxBase = OpenOrdersTableHtmlTab()
        ChoosePanel("Pagination")
        view.Select(view.Text.IndexOf("OrdersTable</title>"), "OrdersTable".Length)
        view.SelectedText = "Order List"
        _form.miFile_Save.PerformClick()

        _form.objPagePropertiesTabControl.SelectedTab = _form.objPagePropertiesTabControl.tabpageDesign
        ChoosePanel("Pagination")
        _form.miEdit_Delete.PerformClick()
        _form.miFile_Save.PerformClick()
        Dim html As String = IO.File.ReadAllText(layout)
        Assert.Contains("<GEN:CONTROL NAME=""PageHeader"" />", html)
        Assert.DoesNotContain("Pagination", html)
    End Sub

    ' Page Panels › Panel Wizard… from a right click on a table panel in the pane opens
    ' the Table Panel Wizard (the page builder's dialog hosting TableWizard) on that panel's record.
    <Fact>
    Public Sub PanelWizardItemOpensTheTablePanelWizardOnTheChosenPanel()
        BuildOrdersTablePage()
        UseShopDatabase("CREATE TABLE {0}.Orders (OrderID INT PRIMARY KEY, CustomerID INT, Amount DECIMAL(10,2))")
        OpenOrdersTablePage()
        RightClickPanel("TableRows")
        Dim wizard As Form = Nothing
        Dim record As Object = Nothing
        WhenPanelWizardShown(Sub(dialog, shown)
                                 wizard = shown
                                 record = dialog.Record
                             End Sub)

        _form.objPageConfigurator.PanelWizardMenuItem.PerformClick()

        Assert.IsType(Of TableWizard)(wizard)
        Assert.Equal("TableRows", record.Name)
    End Sub

    ' On a page of the application's database, Page Panels › Panel Wizard… on its table
    ' panel showing Amount, with OrderID and CustomerID added after it on the Fields step, Finish
    ' and Save, leaves the page's saved component definition binding the Orders fields to the
    ' panel and its saved layout holding their labels and values in that order, column by column.
    <Fact>
    Public Sub PanelWizardFinishBindsTheChosenTablesFieldsToThePanel()
        Dim layout As String = BuildOrdersTablePage()
        UseShopDatabase("CREATE TABLE {0}.Orders (OrderID INT PRIMARY KEY, CustomerID INT, Amount DECIMAL(10,2))")
        OpenOrdersTablePage()
        ChoosePanel("TableRows")
        WhenPanelWizardShown(Sub(dialog, wizard)
                                 ToFieldsStep(wizard)
                                 Dim fieldsStep As FieldsStep = CType(wizard, PageBuilderBaseWizard)._fieldsStep
                                 Dim tree As TreeView = fieldsStep.Controls.Find("tvSelectedTables", True).OfType(Of TreeView)().First()
                                 fieldsStep.Controls.Find("lbxSelectedFields", True).OfType(Of ListBox)().First().SelectedIndex = 0
                                 For Each field As String In New String() {"OrderID", "CustomerID"}
                                     tree.SelectedNode = tree.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = field)
                                     CType(fieldsStep.Controls.Find("btnAdd", True)(0), Button).PerformClick()
                                 Next
                                 CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                             End Sub)

        _form.objPageConfigurator.PanelWizardMenuItem.PerformClick()
        _form.miFile_Save.PerformClick()

        Dim binding As New ComponentDefinitions.ComponentDefinition()
        binding.FromStrXml(IO.File.ReadAllText(IO.Path.ChangeExtension(layout, ".xml")))
        Dim html As String = IO.File.ReadAllText(layout)
        For Each field As String In New String() {"OrderID", "CustomerID", "Amount"}
            Assert.Equal("Orders", binding.GetCompositor(field).GetAttribute("Table"))
            Assert.Equal("TableRows", binding.GetCompositor(field).GetAttribute("InsideControl"))
        Next
        Dim tags As String = String.Join(" ", Text.RegularExpressions.Regex.Matches(html, "<GEN:Field(?:Label|Value) Name=""(\w+)""", Text.RegularExpressions.RegexOptions.IgnoreCase).Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value))
        Assert.Equal("AmountLabel OrderIDLabel CustomerIDLabel Amount OrderID CustomerID", tags)
    End Sub

    ' Page Panels › Panel Wizard… on the table panel of ShowCustomersTable opens with its
    ' table chosen and its fields listed in the panel's order; City taken off on the Fields step,
    ' Finish and Save take City's value and its column label off the saved page.
    <Fact>
    Public Sub PanelWizardFinishTakesARemovedFieldAndItsLabelOffThePanel()
        Dim layout As String = BuildShowTablePage("Customers", Nothing, CustomersColumns)
        UseShopDatabase(CustomersTable)
        OpenPage("Customers\ShowCustomersTable.html")
        ChoosePanel("TableRows")
        Dim listed As String = Nothing
        WhenPanelWizardShown(Sub(dialog, wizard)
                                 ToFieldsStep(wizard)
                                 Dim fields As ListBox = wizard.Controls.Find("lbxSelectedFields", True).OfType(Of ListBox)().First()
                                 listed = String.Join(" ", fields.Items.Cast(Of Object)().Select(Function(item) item.ToString().Substring(item.ToString().LastIndexOf("Customers."))))
                                 fields.SelectedIndex = -1
                                 fields.SelectedIndex = Enumerable.Range(0, fields.Items.Count).First(Function(i) fields.Items(i).ToString().EndsWith("City"))
                                 CType(fields.Parent.Controls.Find("btnRemove", True)(0), Button).PerformClick()
                                 CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                             End Sub)

        _form.objPageConfigurator.PanelWizardMenuItem.PerformClick()
        _form.miFile_Save.PerformClick()

        Assert.Equal("Customers.CustomerID Customers.Name Customers.City", listed)
        Dim html As String = IO.File.ReadAllText(layout)
        Assert.Contains("NAME=""Name""", html)
        Assert.DoesNotContain("NAME=""City""", html)
        Assert.DoesNotContain("CityLabel", html)
    End Sub

    ' Page Panels › Panel Wizard… on the table panel of ShowCustomersTable, the custom
    ' query CustOrd (Customers + Orders) swapped in for Customers on the Tables step, on to the
    ' Fields step, Finish and Save bind the panel and its fields to the query.
    <Fact>
    Public Sub PanelWizardFinishBindsThePanelToACustomQuery()
        Dim layout As String = BuildShowTablePage("Customers", Nothing, CustomersColumns)
        UseShopDatabase(CustomersTable, "CREATE TABLE {0}.Orders (OrderID INT PRIMARY KEY, CustomerID INT, Amount DECIMAL(10,2), FOREIGN KEY (CustomerID) REFERENCES {0}.Customers(CustomerID))")
        BuiltPagesTests.MakeCustOrd("DatabaseShop", _database)
        OpenPage("Customers\ShowCustomersTable.html")
        ChoosePanel("TableRows")
        Dim messages As New List(Of String)
        WhenPanelWizardShown(Sub(dialog, wizard)
                                 CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
                                 Dim tables As DatabaseTableSelection = wizard.Controls.Find("DatabaseTableSelection1", True).OfType(Of DatabaseTableSelection)().First()
                                 tables.tvSelectedTables.SelectedNode = tables.tvSelectedTables.Nodes(0)
                                 tables.btnRemove.PerformClick()
                                 tables.tvAvailableTables.SelectedNode = tables.tvAvailableTables.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Custom Queries").Nodes(0)
                                 tables.btnAdd.PerformClick()
                                 CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
                                 Using closer As New Timer()
                                     closer.Interval = 300
                                     AddHandler closer.Tick, Sub() TestWindows.CloseMessageBoxes(messages)
                                     closer.Start()
                                     CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                                 End Using
                             End Sub)

        _form.objPageConfigurator.PanelWizardMenuItem.PerformClick()
        _form.miFile_Save.PerformClick()

        Assert.Empty(messages)
        Dim binding As New ComponentDefinitions.ComponentDefinition()
        binding.FromStrXml(IO.File.ReadAllText(IO.Path.ChangeExtension(layout, ".xml")))
        Assert.Equal("CustOrd", binding.GetCompositor("TableRows").GetAttribute("Table"))
        Assert.Equal("Amount", binding.GetCompositor("Orders_Amount").GetAttribute("Field"))
        Assert.Equal("TableRows", binding.GetCompositor("Orders_Amount").GetAttribute("InsideControl"))
    End Sub

    ' On the panel wizard's Buttons step, ticking a button asks once whether the panel may
    ' be rebuilt for it and, answered Yes, keeps the tick.
    <Fact>
    Public Sub PanelWizardButtonsStepKeepsATickedButtonOnceItsRebuildIsAllowed()
        BuildShowTablePage("Customers", Nothing, "<Column InternalName=""0""><columnName>CustomerID</columnName><columnType>Number</columnType><columnPK>Y</columnPK></Column>")
        UseShopDatabase("CREATE TABLE {0}.Customers (CustomerID INT PRIMARY KEY)")
        OpenPage("Customers\ShowCustomersTable.html")
        ChoosePanel("TableRows")
        Dim questions As New List(Of String)
        Dim ticked As Object = Nothing
        WhenPanelWizardShown(Sub(dialog, wizard)
                                 ToFieldsStep(wizard)
                                 CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
                                 CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
                                 Dim box As CheckBox = wizard.Controls.Find("cbxNewButton", True).OfType(Of CheckBox)().First()
                                 Using yes As New Timer()
                                     yes.Interval = 200
                                     AddHandler yes.Tick, Sub()
                                                              For Each open As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
                                                                  questions.Add(open.Text)
                                                                  open.DialogResult = DialogResult.Yes
                                                              Next
                                                          End Sub
                                     yes.Start()
                                     Try
                                         box.Checked = True
                                         ticked = box.Checked
                                     Catch ex As Exception
                                         ticked = ex.Message
                                     End Try
                                 End Using
                             End Sub)

        _form.objPageConfigurator.PanelWizardMenuItem.PerformClick()

        Assert.Equal(True, ticked)
        Assert.Equal(New String() {"Rebuild Panel"}, questions)
    End Sub

    ' Page Panels › Panel Wizard… on the record panel of EditCustomersRecord shows the
    ' page's Save button ticked on its Buttons step; Finish and Save keep it on the page.
    <Fact>
    Public Sub PanelWizardButtonsStepShowsThePanelsSaveButtonTicked()
        Dim layout As String = OpenCustomersPageInPanelWizard("EditRecord", "RecordFields", "cbxSaveButton", Sub(dialog, wizard, save) Assert.True(save.Checked))

        Assert.Contains("<GEN:PUSHBUTTON NAME=""SaveButton""", IO.File.ReadAllText(layout), StringComparison.OrdinalIgnoreCase)
        Assert.Contains("Name=""SaveButton""", IO.File.ReadAllText(IO.Path.ChangeExtension(layout, ".xml")))
    End Sub

    ' On EditCustomersTable, whose Save button stands under its table panel, the Table
    ' Panel Wizard's Buttons step shows Save ticked.
    <Fact>
    Public Sub TablePanelWizardButtonsStepShowsTheTablesSaveButtonTicked()
        Dim ticked As Boolean = False
        OpenCustomersPageInPanelWizard("EditTable", "TableRows", "cbxSaveTableButton", Sub(dialog, wizard, save) ticked = save.Checked)

        Assert.True(ticked)
    End Sub

    ' On EditCustomersRecord, Save unticked on the panel wizard's Buttons step, Finish and
    ' Save take the Save button's tag and compositor off the page.
    <Fact>
    Public Sub PanelWizardFinishTakesAnUntickedButtonOffThePage()
        Dim layout As String = OpenCustomersPageInPanelWizard("EditRecord", "RecordFields", "cbxSaveButton", Sub(dialog, wizard, save) save.Checked = False)

        Assert.DoesNotContain("SaveButton", IO.File.ReadAllText(layout))
        Assert.DoesNotContain("SaveButton", IO.File.ReadAllText(IO.Path.ChangeExtension(layout, ".xml")))
        Assert.Contains("NAME=""City""", IO.File.ReadAllText(layout))
    End Sub

    ' On ShowCustomersRecord, the Record Panel Wizard's Master-Detail step with Orders
    ' (CustomerID) included, Finish and Save add a table panel of Orders under the record, bound
    ' to it through the relation's key; taken off there again, Finish and Save remove it.
    <Fact>
    Public Sub MasterDetailFinishAddsTheOrdersPanelBoundToTheRecord()
        Dim layout As String = BuildShowTablePage("Customers", Nothing, CustomersColumns, "ShowRecord")
        UseShopDatabase(CustomersTable, "CREATE TABLE {0}.Orders (OrderID INT PRIMARY KEY, CustomerID INT, Amount DECIMAL(10,2), CONSTRAINT OrdersCustomer FOREIGN KEY (CustomerID) REFERENCES {0}.Customers (CustomerID))")
        OpenPage("Customers\ShowCustomersRecord.html")
        ChoosePanel("RecordFields")
        IncludeTheDetailOnTheMasterDetailStep()
        Dim messages As New List(Of String)
        Using closer As New Timer() With {.Interval = 300}
            AddHandler closer.Tick, Sub() TestWindows.CloseMessageBoxes(messages)
            closer.Start()
            _form.objPageConfigurator.PanelWizardMenuItem.PerformClick()
        End Using
        _form.miFile_Save.PerformClick()

        Assert.Empty(messages)
        Dim binding As New ComponentDefinitions.ComponentDefinition()
        binding.FromStrXml(IO.File.ReadAllText(IO.Path.ChangeExtension(layout, ".xml")))
        Dim detail As ComponentDefinitions.ComponentAttributeGroup = binding.GetCompositors().Single(Function(g) g.GetAttribute("Type") = "Table")
        Assert.Equal("Orders", detail.GetAttribute("Table"))
        Assert.Equal("OrdersCustomer", detail.GetPassthroughAttribute("ParentIdField"))
        Assert.Equal("RecordFields", detail.GetPassthroughAttribute("ParentControlName"))
        Assert.Contains("<GEN:TABLE NAME=""" & detail.GetAttribute("Name") & """", IO.File.ReadAllText(layout), StringComparison.OrdinalIgnoreCase)
        ' Taken off again, the detail panel leaves the page whole.
        ChoosePanel("RecordFields")
        IncludeTheDetailOnTheMasterDetailStep(False)
        _form.objPageConfigurator.PanelWizardMenuItem.PerformClick()
        _form.miFile_Save.PerformClick()
        Assert.DoesNotContain("Orders", IO.File.ReadAllText(IO.Path.ChangeExtension(layout, ".xml")))
        Assert.DoesNotContain("Show Multiple Records", IO.File.ReadAllText(layout))
    End Sub

    ' In the Record Panel Wizard once shown: on to its Master-Detail step, the first detail table
    ' included (or taken off), Finish.
    Friend Shared Sub IncludeTheDetailOnTheMasterDetailStep(Optional ByVal included As Boolean = True)
        WhenPanelWizardShown(Sub(dialog, wizard)
                                 While Not TypeOf CType(wizard, PageBuilderBaseWizard).CurrentStep Is MasterDetailStep
                                     CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
                                 End While
                                 wizard.Controls.Find("Included", True).OfType(Of CheckBox)().First().Checked = included
                                 CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                             End Sub)
    End Sub

    ' On EditCustomersRecord, Cancel ticked on the panel wizard's Buttons step (its
    ' rebuild allowed), Finish and Save put the Cancel button's tag and compositor on the page.
    <Fact>
    Public Sub PanelWizardFinishPutsATickedButtonOnThePage()
        Dim layout As String = OpenCustomersPageInPanelWizard("EditRecord", "RecordFields", "cbxCancelButton", Sub(dialog, wizard, cancel) TickAllowingRebuild(wizard, "cbxCancelButton"))

        Assert.Contains("<GEN:PUSHBUTTON NAME=""CancelButton""", IO.File.ReadAllText(layout), StringComparison.OrdinalIgnoreCase)
        Dim binding As New ComponentDefinitions.ComponentDefinition()
        binding.FromStrXml(IO.File.ReadAllText(IO.Path.ChangeExtension(layout, ".xml")))
        Assert.Equal("PushButton", binding.GetCompositor("CancelButton").GetAttribute("Type"))
        Assert.Equal("Cancel", binding.GetCompositor("CancelButton").GetPassthroughAttribute("Text"))
        Assert.Contains("NAME=""City""", IO.File.ReadAllText(layout))
    End Sub

    ' Ticks the wizard's box of that name, answering Yes when asked whether the panel may be rebuilt.
    Friend Shared Sub TickAllowingRebuild(ByVal wizard As Form, ByVal box As String)
        Using yes As New Timer() With {.Interval = 200}
            AddHandler yes.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList().ForEach(Sub(f) f.DialogResult = DialogResult.Yes)
            yes.Start()
            wizard.Controls.Find(box, True).OfType(Of CheckBox)().First().Checked = True
        End Using
    End Sub

    ' The Application Wizard's Customers page of that kind (EditCustomersRecord for EditRecord) on
    ' the shop database; Page Panels › Panel Wizard… on its panel, Customers chosen, on to the
    ' Buttons step, where act is run on its box of that name; then Finish and File › Save.
    ' Returns the page's layout.
    Private Function OpenCustomersPageInPanelWizard(ByVal kind As String, ByVal panel As String, ByVal box As String, ByVal act As Action(Of PageBuilderWizardDialog, Form, CheckBox)) As String
        Dim layout As String = BuildShowTablePage("Customers", Nothing, CustomersColumns, kind)
        UseShopDatabase(CustomersTable)
        OpenPage("Customers\" & IO.Path.GetFileName(layout))
        ChoosePanel(panel)
        Dim failure As Exception = Nothing
        WhenPanelWizardShown(Sub(dialog, wizard)
                                 Try
                                     ToFieldsStep(wizard)
                                     CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
                                     CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
                                     act(dialog, wizard, wizard.Controls.Find(box, True).OfType(Of CheckBox)().First())
                                     CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                                 Catch ex As Exception
                                     failure = ex
                                 End Try
                             End Sub)

        _form.objPageConfigurator.PanelWizardMenuItem.PerformClick()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
        _form.miFile_Save.PerformClick()
        Return layout
    End Function

    ' Page Panels › Panel Wizard… on the table panel of ShowCustomersTable: the Search
    ' step offers the panel's fields, and with Name chosen there (kept on Next and Back) Finish
    ' gives the panel's record a search of its table on Name.
    <Fact>
    Public Sub PanelWizardSearchStepGivesThePanelASearchOnTheChosenField()
        BuildShowTablePage("Customers", Nothing, CustomersColumns)
        UseShopDatabase(CustomersTable)
        OpenPage("Customers\ShowCustomersTable.html")
        ChoosePanel("TableRows")
        Dim search As PageBuilder.SearchInfo = Nothing
        WhenPanelWizardShown(Sub(dialog, wizard)
                                 While Not TypeOf CType(wizard, PageBuilderBaseWizard).CurrentStep Is SearchStep
                                     CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
                                 End While
                                 Dim picker As FieldPickerControl = wizard.Controls.Find("PageBuilderOrderedFieldSelector1", True).OfType(Of FieldPickerControl)().First()
                                 picker.AvailableFieldsBox.SelectedItem = picker.AvailableFieldsBox.Items.Cast(Of Object)().First(Function(i) i.ToString() = "Name")
                                 picker.AddFieldsControl.PerformClick()
                                 ' On to the next step and back: the choice is kept.
                                 CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
                                 CType(wizard.Controls.Find("back", True)(0), Button).PerformClick()
                                 CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                                 search = CType(dialog.Record, PageBuilder.RecordInfo).GetSearch()
                             End Sub)

        _form.objPageConfigurator.PanelWizardMenuItem.PerformClick()
        _form.miFile_Save.PerformClick()

        Assert.Equal("Customers", search.TableAlias)
        Assert.Equal(New String() {"Name"}, search.Fields.Cast(Of String)().ToArray())
        ' The saved page holds the search in its panel, the panel not nested, and binds it to Name.
        Dim html As String = IO.File.ReadAllText(IO.Path.Combine(_app, "Customers", "ShowCustomersTable.html"))
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(html, "<GEN:SEARCHFILTER NAME=""" & search.Name & """", Text.RegularExpressions.RegexOptions.IgnoreCase).Count)
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(html, "NAME=""TableRows""", Text.RegularExpressions.RegexOptions.IgnoreCase).Count)
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(html, "NAME=""Title""", Text.RegularExpressions.RegexOptions.IgnoreCase).Count)
        Dim binding As New ComponentDefinitions.ComponentDefinition()
        binding.FromStrXml(IO.File.ReadAllText(IO.Path.Combine(_app, "Customers", "ShowCustomersTable.xml")))
        Assert.Equal("SearchFilter", binding.GetCompositor(search.Name).GetAttribute("Type"))
        Assert.Equal("Name", binding.GetCompositor(search.Name).GetPassthroughAttribute("Fields"))
        Assert.Equal("TableRows", binding.GetCompositor(search.Name).GetPassthroughAttribute("SearchArea-Consumers"))
    End Sub

    ' Page Panels › Panel Wizard… on the table panel of ShowCustomersTable, opened again
    ' after its Finish gave the panel a search on Name "contains" and the sort order Name descending
    ' and Save, shows both on its Search and Order By steps; Finish with no change and Save keep the
    ' sort order (DataReaderSortBy) and the panel's WHERE clause.
    <Fact>
    Public Sub PanelWizardOpensWithThePanelsSearchAndSortOrderAndKeepsThem()
        Dim file As String = IO.Path.ChangeExtension(BuildShowTablePage("Customers", Nothing, CustomersColumns), ".xml")
        Dim query As New ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition()
        query.AddTableAlias("Customers", "Customers")
        query.whereClauses(1) = New SortedList From {{"TableAlias", "Customers"}, {"Field", "[Customers].[City]"}, {"Operator", "="}, {"Operand.Type", "Constant"}, {"Operand.Value", "Oslo"}}
        Dim binding As New ComponentDefinitions.ComponentDefinition(file)
        Call New PageBuilder.PanelBinder(binding).BindTable("TableRows", "Customers", "", "", query, Nothing, Nothing, "", False)
        binding.PrintToFile(file)
        UseShopDatabase(CustomersTable)
        OpenPage("Customers\ShowCustomersTable.html")
        Dim shown As String = Nothing
        For Each round As Integer In {1, 2}
            ChoosePanel("TableRows")
            WhenPanelWizardShown(Sub(dialog, wizard)
                                     While Not TypeOf CType(wizard, PageBuilderBaseWizard).CurrentStep Is SearchStep
                                         CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
                                     End While
                                     Dim picker As FieldPickerControl = wizard.Controls.Find("PageBuilderOrderedFieldSelector1", True).OfType(Of FieldPickerControl)().First()
                                     Dim searchOperator As ComboBox = wizard.Controls.Find("cmbOperator", True).OfType(Of ComboBox)().First()
                                     Dim order As OrderByStep = CType(wizard, TableWizard)._orderByStep
                                     If round = 1 Then
                                         picker.AvailableFieldsBox.SelectedItem = picker.AvailableFieldsBox.Items.Cast(Of Object)().First(Function(i) i.ToString() = "Name")
                                         picker.AddFieldsControl.PerformClick()
                                         searchOperator.SelectedIndex = 1
                                         order.cmbSortOrder.SelectedIndex = order.cmbSortOrder.FindStringExact("Name")
                                         order.rbtnSortByDescending.Checked = True
                                     End If
                                     shown = String.Join(",", picker.SelectedFieldItems.Cast(Of Object)()) & " " & searchOperator.Text & " " & order.cmbSortOrder.Text & " " & order.rbtnSortByDescending.Checked
                                     CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                                 End Sub)
            _form.objPageConfigurator.PanelWizardMenuItem.PerformClick()
            _form.miFile_Save.PerformClick()
        Next

        Assert.Equal("Name contains Name True", shown)
        Assert.Equal("Name DESC", New ComponentDefinitions.ComponentDefinition(file).GetCompositorPassthroughAttribute("TableRows", "DataReaderSortBy"))
        Assert.Contains("<Field>[Customers].[City]</Field>", IO.File.ReadAllText(file))
    End Sub

    ' On EditCustomersTable, Filter ticked on City and Sort on Name on the Filters step,
    ' Finish and Save put the filter's tag above the panel's rows, its compositor filtering the
    ' panel on City, and make Name's label a sort link of the panel.
    <Fact>
    Public Sub TablePanelWizardFiltersStepWritesATickedFilterAndSort()
        Dim layout As String = BuildShowTablePage("Customers", Nothing, CustomersColumns, "EditTable")
        UseShopDatabase(CustomersTable)
        OpenPage("Customers\EditCustomersTable.html")
        ChoosePanel("TableRows")
        Dim boxes As New List(Of String)
        Using closer As New Timer() With {.Interval = 300}
            AddHandler closer.Tick, Sub() TestWindows.CloseMessageBoxes(boxes)
            closer.Start()
            WhenPanelWizardShown(Sub(dialog, wizard)
                                     While Not TypeOf CType(wizard, PageBuilderBaseWizard).CurrentStep Is FilterStep
                                         CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
                                     End While
                                     Dim rows As Control = wizard.Controls.Find("pnlFieldRows", True)(0)
                                     rows.Controls.OfType(Of CheckBox)().First(Function(b) b.Text = "Filter" AndAlso CType(b.Tag, String())(1) = "City").Checked = True
                                     rows.Controls.OfType(Of CheckBox)().First(Function(b) b.Text = "Sort" AndAlso CType(b.Tag, String())(1) = "Name").Checked = True
                                     CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                                 End Sub)
            _form.objPageConfigurator.PanelWizardMenuItem.PerformClick()
        End Using
        _form.miFile_Save.PerformClick()

        Assert.Empty(boxes)
        Dim filter As String = Text.RegularExpressions.Regex.Match(IO.File.ReadAllText(layout), "<GEN:FieldFilter NAME=""(\w+)"" />(?=.*<GEN:TABLE)", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline).Groups(1).Value
        Dim binding As New ComponentDefinitions.ComponentDefinition()
        binding.FromStrXml(IO.File.ReadAllText(IO.Path.ChangeExtension(layout, ".xml")))
        Assert.Equal("City", binding.GetCompositor(filter).GetAttribute("Field"))
        Assert.Equal("TableRows", binding.GetCompositor(filter).GetPassthroughAttribute("Consumers"))
        Assert.Equal(New String() {"Label", "FieldSort", "Label"}, {"CustomerIDLabel", "NameLabel", "CityLabel"}.Select(Function(n) binding.GetCompositor(n).GetAttribute("Type")))
    End Sub

    ' On ShowCustomersTable with a Show Table panel added by File › New › Panel, Page
    ' Panels › Panel Wizard… on its TableRows1, with table Orders added and Finish, leaves the
    ' page's component definition binding the Orders fields to that panel.
    <Fact>
    Public Sub PanelWizardFinishBindsTheOrdersFieldsToAPanelAddedByNewPanel()
        Dim layout As String = BuildShowTablePage("Customers", Nothing, CustomersColumns)
        UseShopDatabase(CustomersTable, "CREATE TABLE {0}.Orders (OrderID INT PRIMARY KEY, CustomerID INT, Amount DECIMAL(10,2))")
        AddShowRecordPanelByMenu(layout, "ShowTable")
        GivePanelItsTable(_form, "TableRows1", "Orders")
        _form.miFile_Save.PerformClick()

        Dim binding As New ComponentDefinitions.ComponentDefinition()
        binding.FromStrXml(IO.File.ReadAllText(IO.Path.ChangeExtension(layout, ".xml")))
        Assert.Equal("Orders", binding.GetCompositor("TableRows1").GetAttribute("Table"))
        For Each field As String() In {New String() {"OrderID", "OrderID"}, New String() {"CustomerID1", "CustomerID"}, New String() {"Amount", "Amount"}}
            Assert.Equal("Orders", binding.GetCompositor(field(0)).GetAttribute("Table"))
            Assert.Equal(field(1), binding.GetCompositor(field(0)).GetAttribute("Field"))
            Assert.Equal("TableRows1", binding.GetCompositor(field(0)).GetAttribute("InsideControl"))
            Assert.Equal("%ISD_DEFAULT%Orders%" & field(1), binding.GetCompositorPassthroughAttribute(field(0) & "Label", "Text"))
        Next
        ' Its Title1 has its compositor.
        Assert.Equal("Literal", binding.GetCompositor("Title1").GetAttribute("Type"))
    End Sub

    ' File › New › Panel's Show Table panel on a page with no table or record panel gets
    ' its title and the Pagination compositors, the Pagination moving the panel's rows.
    <Fact>
    Public Sub NewTablePanelGetsItsTitleAndPagination()
        Dim definition As New ComponentDefinitions.ComponentDefinition(IO.Path.ChangeExtension(AddShowRecordPanelByMenu(Nothing, "ShowTable"), ".xml"))
        Assert.Equal("Table", definition.GetCompositorPassthroughAttribute("Title", "Text"))
        Assert.Equal("Pagination-CurrentPage", definition.GetCompositorPassthroughAttribute("TableRows", "PaginationCurrentPage"))
        Assert.Equal("TableRows", definition.GetCompositorPassthroughAttribute("Pagination", "NextPage-Consumers"))
        Assert.Equal("10", definition.GetCompositorPassthroughAttribute("TableRows", "PageSize"))
    End Sub

    ' The application's database Shop (DatabaseShop in its Web.config) made anew with the tables
    ' of those statements ({0} the database).
    Private Sub UseShopDatabase(ByVal ParamArray tables As String())
        _database = "gvtest_" & Guid.NewGuid().ToString("N").Substring(0, 10)
        JobsAppTests.Execute("CREATE DATABASE " & _database)
        For Each sql As String In tables
            JobsAppTests.Execute(String.Format(sql, _database))
        Next
        IO.File.WriteAllText(IO.Path.Combine(_app, "Web.config"), "<configuration><appSettings><add key=""DatabaseShop"" value=""" & Security.SecurityElement.Escape(TestDatabases.MySqlConnection("DatabaseShop", _database).ToConfigurationString()) & """ /></appSettings></configuration>")
        ' As the program does when a user opens the application (DesignerContext): its schema
        ' cache and its linked tables are read anew, not kept from an application opened before.
        Schema.ApplicationCache.Reset()
        SchemaManagement.Common.LoadLinkedTables()
    End Sub

    ' In the panel wizard, opened on a panel with its table chosen: Next to its Tables step, Next
    ' to its Fields step.
    Private Shared Sub ToFieldsStep(ByVal wizard As Form)
        CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
        CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
    End Sub

    ' In the panel wizard on a panel with no table yet: Next to its Tables step, the table added,
    ' Next to its Fields step.
    Private Shared Sub ChooseTable(ByVal wizard As Form, ByVal table As String)
        CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
        Dim tables As DatabaseTableSelection = wizard.Controls.Find("DatabaseTableSelection1", True).OfType(Of DatabaseTableSelection)().First()
        tables.tvAvailableTables.SelectedNode = tables.tvAvailableTables.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Tables").Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = table)
        tables.btnAdd.PerformClick()
        CType(wizard.Controls.Find("next", True)(0), Button).PerformClick()
    End Sub

    ' File > New > Page with "Launch the panel wizard" ticked: once the page is written,
    ' the panel wizard opens on its panel, the Table Panel Wizard on the page's table panel, not
    ' the Add Panel Wizard; its Cancel leaves the page as written.
    <Fact>
    Public Sub NewPageLaunchOpensThePanelWizardOnTheNewPagesPanel()
        Dim layout As String = BuildOrdersTablePage()
        UseShopDatabase("CREATE TABLE {0}.Orders (OrderID INT PRIMARY KEY, CustomerID INT, Amount DECIMAL(10,2))")
        Dim written As String = IO.File.ReadAllText(layout)
        If Not _form.miView_DesignMode.Checked Then _form.miView_DesignMode.PerformClick()
        Dim closer As New Timer()
        closer.Interval = 300
        AddHandler closer.Tick, Sub()
                                    Dim dialog As PageCreationDialog = PageCreationDialog.CurrentInstance
                                    If dialog Is Nothing OrElse Not dialog.Visible Then Return
                                    ' As the wizard's Finish leaves it, the page written.
                                    dialog.WizardController.CreatedLayoutPath = layout
                                    dialog.DialogResult = DialogResult.OK
                                End Sub
        closer.Start()
        Dim addPanelWizard As Boolean = False
        Dim wizard As Form = Nothing
        Dim watcher As New Timer()
        watcher.Interval = 300
        AddHandler watcher.Tick, Sub()
                                     If AddPanelWizardDialog.Instance IsNot Nothing AndAlso AddPanelWizardDialog.Instance.Visible Then
                                         addPanelWizard = True
                                         AddPanelWizardDialog.Instance.Close()
                                     End If
                                 End Sub
        watcher.Start()
        WhenPanelWizardShown(Sub(dialog, shown)
                                 wizard = shown
                                 CType(shown.Controls.Find("cancel", True)(0), Button).PerformClick()
                             End Sub)
        Try
            PageCreationDialog.ShowDialog()
        Finally
            closer.Dispose()
            watcher.Dispose()
        End Try

        Assert.False(addPanelWizard)
        Assert.IsType(Of TableWizard)(wizard)
        Assert.Equal(written, IO.File.ReadAllText(layout))
    End Sub

    ' The Table Panel Wizard's window holds its steps: every step's name in the
    ' breadcrumb strip, left of the logo, and every control of its Database Servers step (the
    ' server types, the connection and help texts, the Add buttons) inside the step.
    <Fact>
    Public Sub TablePanelWizardShowsEveryStepNameAndItsDatabaseServersStepWhole()
        BuildOrdersTablePage()
        UseShopDatabase("CREATE TABLE {0}.Orders (OrderID INT PRIMARY KEY, CustomerID INT, Amount DECIMAL(10,2))")
        OpenOrdersTablePage()
        ChoosePanel("TableRows")
        Dim cut As New List(Of String)
        WhenPanelWizardShown(Sub(dialog, wizard)
                                 Dim strip As Control = wizard.Controls.Find("breadCrumbPanel", True)(0)
                                 Dim logo As PictureBox = strip.Controls.OfType(Of PictureBox)().First()
                                 cut.AddRange(From crumb In strip.Controls.OfType(Of TSWizards.BreadCrumb)() Where crumb.Right > logo.Left Select crumb.Text)
                                 Dim shownStep As Control = CType(wizard, PageBuilderBaseWizard).CurrentStep
                                 Dim stepArea As Drawing.Rectangle = shownStep.RectangleToScreen(shownStep.ClientRectangle)
                                 Dim controls As New Queue(Of Control)(shownStep.Controls.Cast(Of Control)())
                                 While controls.Count > 0
                                     Dim c As Control = controls.Dequeue()
                                     If Not c.Visible Then Continue While
                                     If Not stepArea.Contains(c.Parent.RectangleToScreen(c.Bounds)) Then cut.Add(c.Name)
                                     For Each child As Control In c.Controls
                                         controls.Enqueue(child)
                                     Next
                                 End While
                             End Sub)

        _form.objPageConfigurator.PanelWizardMenuItem.PerformClick()

        Assert.Empty(cut)
    End Sub

    ' Runs act on the Table or Record Panel Wizard (its dialog and hosted wizard) once its first
    ' step is shown; the dialog is closed afterwards if act left it open.
    Friend Shared Sub WhenPanelWizardShown(ByVal act As Action(Of PageBuilderWizardDialog, Form))
        Dim timer As New Timer()
        timer.Interval = 300
        AddHandler timer.Tick, Sub()
                                   Dim dialog As PageBuilderWizardDialog = PageBuilderWizardDialog.Instance
                                   If dialog Is Nothing OrElse Not dialog.Visible Then Return
                                   Dim wizard As PageBuilderBaseWizard = dialog.Controls.OfType(Of PageBuilderBaseWizard)().First()
                                   If wizard.CurrentStep Is Nothing Then Return
                                   timer.Dispose()
                                   Try
                                       act(dialog, wizard)
                                   Finally
                                       If dialog.Visible Then dialog.Close()
                                   End Try
                               End Sub
        timer.Start()
    End Sub

    ' Page Panels › Panel Wizard… on the open page's panel of that name (one File › New › Panel
    ' added): the table added and Finish; the panel, with no fields yet, rebuilt as the user agrees.
    Friend Shared Sub GivePanelItsTable(ByVal form As MainForm, ByVal panel As String, ByVal table As String)
        Dim tree As TreeView = form.objPageConfigurator.PageTree
        tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = panel)
        WhenPanelWizardShown(Sub(dialog, wizard)
                                 ChooseTable(wizard, table)
                                 CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                             End Sub)
        Dim rebuild As New Timer()
        rebuild.Interval = 300
        AddHandler rebuild.Tick, Sub()
                                     For Each question As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Text = "Rebuild Panel").ToArray()
                                         question.DialogResult = DialogResult.Yes
                                     Next
                                 End Sub
        rebuild.Start()
        Try
            form.objPageConfigurator.PanelWizardMenuItem.PerformClick()
        Finally
            rebuild.Dispose()
        End Try
    End Sub

    ' The page OrdersTable opened from the Application Explorer, in Design Mode.
    Private Sub OpenOrdersTablePage()
        _form.HandleRefreshTree()
        ' In Design Mode: a Live Preview would start the development web server.
        If Not _form.miView_DesignMode.Checked Then _form.miView_DesignMode.PerformClick()
        _form.objTreeView.SelectedNode = _form.objTreeView.FindNodeByNodePath(ProjectTreeView.PresentationLayerName & "\Orders\OrdersTable.html")
    End Sub

    ' Chooses the open page's panel of that name in the Page Panels pane, as a click on it does.
    Private Sub ChoosePanel(ByVal name As String)
        Dim tree As TreeView = _form.objPageConfigurator.PageTree
        tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = name)
    End Sub

    ' A right click on the open page's panel of that name in the Page Panels pane, as the mouse
    ' gives it to the tree (its button's down and up over the node).
    Private Sub RightClickPanel(ByVal name As String)
        Dim tree As TreeView = _form.objPageConfigurator.PageTree
        Dim bounds As Drawing.Rectangle = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = name).Bounds
        Dim position As New IntPtr(((bounds.Y + bounds.Height \ 2) << 16) Or (bounds.X + 4))
        Dim wndProc As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        wndProc.Invoke(tree, New Object() {Message.Create(tree.Handle, &H204, New IntPtr(2), position)})
        wndProc.Invoke(tree, New Object() {Message.Create(tree.Handle, &H205, IntPtr.Zero, position)})
        Application.DoEvents()
    End Sub

    ' The page OrdersTable opened from the Application Explorer, in Design Mode, with its HTML tab
    ' in front; returns the tab's text view.
    Private Function OpenOrdersTableHtmlTab() As TextBoxBase
        OpenPage("Orders\OrdersTable.html")
        Dim tabs As PagePropertiesTabControl = _form.objPagePropertiesTabControl
        tabs.SelectedTab = tabs.tabpageSource
        Return tabs.tabpageSource.Controls(0).Controls(0).Controls.OfType(Of TextBoxBase)().First()
    End Function

    ' The page at that path of the application's pages opened from the Application Explorer, in
    ' Design Mode.
    Private Sub OpenPage(ByVal path As String)
        _form.HandleRefreshTree()
        ' In Design Mode: a Live Preview would start the development web server.
        If Not _form.miView_DesignMode.Checked Then _form.miView_DesignMode.PerformClick()
        _form.objTreeView.SelectedNode = _form.objTreeView.FindNodeByNodePath(ProjectTreeView.PresentationLayerName & "\" & path)
    End Sub

    ' Job 13, the user control choice: File > New > Page's Finish marks the page a user control
    ' (its page panel "UserControl"), which is written as its panel alone with Type UserControl,
    ' and Build generates it as an .ascx whose code-behind is a UserControl.
    <Fact>
    Public Sub NewUserControlIsWrittenAndBuiltAsAnAscx()
        OpenApplication()
        IO.File.WriteAllText(IO.Path.Combine(_app, "AppInfo.xml"), "<AppInfo><Name>Shop</Name><Theme>Kilimanjaro</Theme><FrameworkVersion>2.0</FrameworkVersion><CodeLanguage>VB</CodeLanguage></AppInfo>")
        Designer.AppInfoSettings.GetApplicationSettings()
        Dim page As PreDefinedPageProperties = PredefinedPageManger.CreatePage(_app, "Orders", "Orders", "ShowRecord")
        page.DestinationLayoutPageName = "OrderCard"
        page.PagePanelProps.PanelTemplateObj.PanelType = "UserControl"
        Dim orders As New SchemaManagement.XmlTableDefinition("<XMLDefinition DocType=""TABLE"" Type=""GENERIC""><ColumnDefinition><Column InternalName=""0""><columnName>Amount</columnName><columnType>Number</columnType></Column></ColumnDefinition><TableName>Orders</TableName></XMLDefinition>")
        page.PanelProps.TablePropsList = AppWizardUtils.GetDefaultTableProps(orders, page.PanelProps.PanelTemplateObj, Nothing, True, False, Nothing)
        Call New PreDefinedPageBuilder(page, False, Nothing).Process()

        Assert.DoesNotContain("<html", IO.File.ReadAllText(IO.Path.Combine(_app, "Orders", "OrderCard.html")))
        Assert.Contains("Type=""UserControl""", IO.File.ReadAllText(IO.Path.Combine(_app, "Orders", "OrderCard.xml")))
        Designer.CodeGenerator.XslCodeGenerator.LoadVisualBasicTransform()
        Dim generator As New Designer.CodeGenerator.XslCodeGenerator()
        generator.LanguageValue = System.Management.CodeLanguage.VB
        Designer.CodeGenerator.ComponentGenerator2.GenerateCodeForComponentAndCDF(IO.Path.Combine(_app, "Orders", "OrderCard.xml"), DateTime.Now, generator, Nothing, Nothing)
        Dim ascx As String = IO.File.ReadAllText(IO.Path.Combine(_app, "Orders", "OrderCard.ascx"))
        Assert.StartsWith("<%@ Control ", ascx)
        Assert.Contains("<asp:Literal ID=""Amount"" runat=""server"" Mode=""Encode"">", ascx)
        Assert.Contains("Inherits System.Web.UI.UserControl", IO.File.ReadAllText(IO.Path.Combine(_app, "Orders", "OrderCard.ascx.vb")))
        Assert.False(IO.File.Exists(IO.Path.Combine(_app, "Orders", "OrderCard.aspx")))
    End Sub

    ' Job 18 (Tools > Page Properties): selecting a page in the Application Explorer opens it in
    ' the page editor on the Design tab, the editor the Properties item hands the page to.
    <Fact>
    Public Sub SelectingAPageOpensItInThePageEditor()
        OpenApplication()
        Dim pageFile As String = IO.Path.Combine(_app, "Orders.html")
        IO.File.WriteAllText(pageFile, "<html><body><GEN:CONTROL NAME=""PageHeader"" /></body></html>")
        Dim pageNode As New TypedTreeNode("Orders.html", 0, 0, TypedTreeNode.TreeNodeType.Html, TypedTreeNode.TreeNodeStatusType.Active)
        pageNode.Tag = pageFile
        ' In Design Mode: a Live Preview would start the development web server.
        If Not _form.miView_DesignMode.Checked Then _form.miView_DesignMode.PerformClick()
        Try
            WorkAreaManager.SetDesignerTreeNodeSelected(pageNode, True)

            Assert.IsType(Of DesignerUI.PageBuilder.HTMLEditor)(_form.objWebBrowserControl.Editor)
            Assert.Same(WorkAreaManager.PagePropPage.tabpageDesign, WorkAreaManager.PagePropPage.SelectedTab)
        Finally
            WorkAreaManager.ClearWorkArea()
        End Try
    End Sub

    ' Job 44: the New button's arrow opens the drop-down with the File > New items.
    <Fact>
    Public Sub NewDropDownOffersTheNewItems()
        _form.tbbNewMenu.Enabled = True
        _form.tbbNewMenu.PerformClick()
        Application.DoEvents()

        Assert.True(_form.tbbNewMenu.DropDown.Visible)
        Assert.Contains(_form.miFile_New_Page2a, _form.tbbNewMenu.DropDownItems.Cast(Of ToolStripItem)())
        _form.tbbNewMenu.HideDropDown()
    End Sub

End Class
