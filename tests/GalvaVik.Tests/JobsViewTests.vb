Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main

' The View menu's page items (Page Panels, Design Mode / Live Preview, HTML Tab) and the Edit menu
' on the page editor, on a page File > New > Page writes from the shipped definition into an open
' application, as the main window's menu handlers call them. Needs a display (xvfb-run).
Public Class JobsViewTests
    Implements IDisposable

    Private ReadOnly _form As MainForm
    Private ReadOnly _app As String = IO.Path.Combine(IO.Path.GetTempPath(), "gvview_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _page As String = IO.Path.Combine(_app, "Orders", "OrdersTable.html")
    Private ReadOnly _settings() As Boolean = {DesignerSettings.Current.ViewConfigurator, DesignerSettings.Current.ViewLivePreview, DesignerSettings.Current.ViewHTMLTab}

    Public Sub New()
        _form = New MainForm(New String() {})
        _form.Show()
        Application.DoEvents()
        IO.Directory.CreateDirectory(_app)
        IO.File.WriteAllText(IO.Path.Combine(_app, "AppInfo.xml"), "<AppInfo><Name>Shop</Name><Theme>Kilimanjaro</Theme></AppInfo>")
        SessionState.Item("AppDirectory") = _app
        SessionState.Item("AppShortName") = "Shop"
        AppInfoSettings.GetApplicationSettings()
        Dim page As PreDefinedPageProperties = PredefinedPageManger.CreatePage(_app, "Orders", "Orders", "ShowTable")
        page.DestinationLayoutPageName = "OrdersTable"
        Dim orders As New SchemaManagement.XmlTableDefinition("<XMLDefinition DocType=""TABLE"" Type=""GENERIC""><ColumnDefinition><Column InternalName=""0""><columnName>Amount</columnName><columnType>Number</columnType></Column></ColumnDefinition><TableName>Orders</TableName></XMLDefinition>")
        page.PanelProps.TablePropsList = AppWizardUtils.GetDefaultTableProps(orders, page.PanelProps.PanelTemplateObj, Nothing, True, False, Nothing)
        Call New PreDefinedPageBuilder(page, False, Nothing).Process()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        WorkAreaManager.ClearWorkArea()
        DesignerSettings.Current.ViewConfigurator = _settings(0)
        DesignerSettings.Current.ViewLivePreview = _settings(1)
        DesignerSettings.Current.ViewHTMLTab = _settings(2)
        _form.Dispose()
        SessionState.Remove("AppDirectory")
        SessionState.Remove("AppShortName")
        IO.Directory.Delete(_app, True)
    End Sub

    ' The page selected in the Application Explorer, in Design Mode.
    Private Sub OpenPage()
        If Not _form.miView_DesignMode.Checked Then _form.miView_DesignMode.PerformClick()
        Dim node As New TypedTreeNode("OrdersTable.html", 0, 0, TypedTreeNode.TreeNodeType.Html, TypedTreeNode.TreeNodeStatusType.Active)
        node.Tag = _page
        WorkAreaManager.SetDesignerTreeNodeSelected(node, True)
    End Sub

    Private Function PanelNames() As String()
        Return _form.objPageConfigurator.PageTree.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    ' Job: View > Page Panels shows the Page Panels pane beside the page, listing its panels, and
    ' hides it again.
    <Fact>
    Public Sub PagePanelsShowsAndHidesThePanelsOfThePage()
        OpenPage()
        If Not _form.miView_Configurator.Checked Then _form.miView_Configurator.PerformClick()
        Dim pane As Control = _form.objPageConfigurator.PageTree
        Assert.True(pane.Visible)
        Assert.Equal(New String() {"PageHeader", "Menu", "TableRows", "Pagination", "PageFooter"}, PanelNames())

        _form.miView_Configurator.PerformClick()

        Assert.False(pane.Visible)
        Assert.False(DesignerSettings.Current.ViewConfigurator)
    End Sub

    ' Job: View > Live Preview shows the page running on the development web server instead of
    ' in the page editor; View > Design Mode brings the page editor back.
    <Fact>
    Public Sub LivePreviewAndDesignModeSwitchTheViewOfThePage()
        OpenPage()
        Dim configurator As PageConfiguratorControl = _form.objPageConfigurator
        Assert.True(configurator.BlockEditPanel.Visible)

        _form.miView_LivePreview.PerformClick()
        Try
            Assert.True(configurator.PreviewPanel.Visible)
            Assert.False(configurator.BlockEditPanel.Visible)
            Assert.Equal(_page, configurator.UrlTextBox.Text)
            Assert.False(_form.miView_DesignMode.Checked)
            ' The server serves this application only: for another one opened after it, it is not there.
            SessionState.Item("AppDirectory") = IO.Path.GetTempPath()
            Assert.False(DesignerMode.IsWebServerRunning())
            SessionState.Item("AppDirectory") = _app
        Finally
            ' The development web server the preview started ends with the test.
            Dim server As Process = CType(GetType(DesignerMode).GetField("_webServer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Process)
            server.Kill()
            server.WaitForExit()
        End Try

        _form.miView_DesignMode.PerformClick()

        Assert.True(configurator.BlockEditPanel.Visible)
        Assert.False(configurator.PreviewPanel.Visible)
    End Sub

    ' Job: View > HTML Tab takes the page's HTML tab away and brings it back after Design.
    <Fact>
    Public Sub HtmlTabHidesAndShowsTheHtmlOfThePage()
        OpenPage()
        Dim tabs As PagePropertiesTabControl = _form.objPagePropertiesTabControl
        If Not _form.miView_HTMLTab.Checked Then _form.miView_HTMLTab.PerformClick()
        Assert.Equal("HT&ML", tabs.TabPages(1).Text)

        _form.miView_HTMLTab.PerformClick()
        Assert.False(tabs.TabPages.Contains(tabs.tabpageSource))

        _form.miView_HTMLTab.PerformClick()
        Assert.Same(tabs.tabpageSource, tabs.TabPages(1))
    End Sub

    ' Job: Edit > Delete on the page editor takes the panel chosen in Page Panels off the page,
    ' Undo puts it back, and File > Save writes the page without it.
    <Fact>
    Public Sub EditDeleteUndoAndSaveActOnThePage()
        OpenPage()
        Dim tree As TreeView = _form.objPageConfigurator.PageTree
        tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "TableRows")

        _form.miEdit_Delete.PerformClick()
        Assert.Equal(New String() {"PageHeader", "Menu", "Pagination", "PageFooter"}, PanelNames())

        _form.miEdit_Undo.PerformClick()
        Assert.Contains("TableRows", PanelNames())

        tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "TableRows")
        _form.miEdit_Delete.PerformClick()
        ' The page's HTML tab shows the page as edited.
        _form.objPagePropertiesTabControl.SelectedTab = _form.objPagePropertiesTabControl.tabpageSource
        Assert.DoesNotContain("NAME=""TableRows""", CType(_form.objPagePropertiesTabControl.tabpageSource.Controls(0), PagePropertiesSourcePage).tbxSourceCode.Document.Text)
        _form.objPagePropertiesTabControl.SelectedTab = _form.objPagePropertiesTabControl.tabpageDesign
        _form.miFile_Save.PerformClick()
        Dim html As String = IO.File.ReadAllText(_page)
        Assert.DoesNotContain("NAME=""TableRows""", html)
        Assert.Contains("NAME=""Pagination""", html)
    End Sub

    ' Job: the page editor's layout source (View > Layout Source) shows the panel chosen in Page
    ' Panels; an edit of it enables Save, which writes it into the page.
    <Fact>
    Public Sub LayoutSourceEditIsSavedIntoThePage()
        OpenPage()
        Dim tree As TreeView = _form.objPageConfigurator.PageTree
        tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Pagination")
        _form.miView_LayoutSource.PerformClick()
        Dim source As PageBuilderPanel = _form.CurrentPageBuilderPanel
        Assert.True(source.Visible)
        Assert.StartsWith("<GEN:CONTROL NAME=""Pagination""", source.SourceText)

        Dim view As Compona.Windows.Forms.SyntaxBox.EditViewControl = source.SyntaxBoxControl1.Controls.OfType(Of Compona.Windows.Forms.SyntaxBox.EditViewControl)().First()
        view.SelectionStart = 0
        view.SelectedText = "<b>Pages</b>"
        Assert.True(_form.miFile_Save.Enabled)
        _form.miFile_Save.PerformClick()

        Assert.Contains("<b>Pages</b><GEN:CONTROL NAME=""Pagination""", IO.File.ReadAllText(_page))
    End Sub

End Class
