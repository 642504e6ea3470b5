Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main

''' <summary>
''' Tools > Page Properties (and the toolbar's Properties): the page's properties (bindings) dialog
''' on a page of an application the designer made. Needs a display (xvfb-run).
''' </summary>
Public Class JobsBindTests
    Implements IDisposable

    Private ReadOnly _appDir As String = Path.Combine(Path.GetTempPath(), "gvbind_" & Guid.NewGuid().ToString("N"), "Shop")

    Public Sub Dispose() Implements IDisposable.Dispose
        SessionState.Remove("AppDirectory")
        If Directory.Exists(Path.GetDirectoryName(_appDir)) Then Directory.Delete(Path.GetDirectoryName(_appDir), True)
    End Sub

    ' The application as the Application Wizard creates it, with the Orders table page that
    ' File > New > Page writes; the page's layout.
    Private Function CreateShopWithOrdersPage() As String
        Dim done As New AutoResetEvent(False)
        WizardHelpers.ApplyDelegate.Invoke(False, "Shop", "Shop", _appDir, "Shop", System.Management.CodeLanguage.VB, "Kilimanjaro", "en-US", "en-US", False,
                                           DesignerSettings.WhichFrameworkVersion.V3_5, DesignerSettings.WhichCompilerValue.DotNetFramework, False, False, Nothing, done, Nothing)
        Assert.True(done.WaitOne(0))
        SessionState.Item("AppDirectory") = _appDir
        AppInfoSettings.GetApplicationSettings()
        Dim page As PreDefinedPageProperties = PredefinedPageManger.CreatePage(_appDir, "Orders", "Orders", "ShowTable")
        page.DestinationLayoutPageName = "OrdersTable"
        Dim orders As New SchemaManagement.XmlTableDefinition("<XMLDefinition DocType=""TABLE"" Type=""GENERIC""><ColumnDefinition><Column InternalName=""0""><columnName>Amount</columnName><columnType>Number</columnType></Column></ColumnDefinition><TableName>Orders</TableName></XMLDefinition>")
        page.PanelProps.TablePropsList = AppWizardUtils.GetDefaultTableProps(orders, page.PanelProps.PanelTemplateObj, Nothing, True, False, Nothing)
        Call New PreDefinedPageBuilder(page, False, Nothing).Process()
        Return Path.Combine(_appDir, "Orders", "OrdersTable.html")
    End Function

    ' Picks a value in the drop-down list of a cell of the grid, as a click in the list does.
    Private Shared Sub Choose(ByVal grid As System.Windows.Forms.DataGrid, ByVal row As Integer, ByVal column As Integer, ByVal value As String)
        grid.CurrentCell = New DataGridCell(row, column)
        Dim list As ComboBox = CType(grid.TableStyles(0).GridColumnStyles(column), DesignerUI.DataGrid.DataGridComboBoxColumnStyle).ComboBox
        list.SelectedIndex = list.FindStringExact(value)
        GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list, New Object() {EventArgs.Empty})
    End Sub

    ' The page selected in the Application Explorer; Properties on the toolbar opens the dialog,
    ' in which the Pagination control is bound and, on the page, hooked up to it in the event
    ' grid's drop-down lists (on its new row), and OK pressed.
    <Fact>
    Public Sub PropertiesOkWritesTheBindingsOfThePage()
        Dim layout As String = CreateShopWithOrdersPage()
        Dim title As String = Nothing
        Dim nodes As New List(Of String)
        Dim result As DialogResult = DialogResult.None
        Dim closer As New System.Windows.Forms.Timer With {.Interval = 300}
        AddHandler closer.Tick, Sub()
                                    Dim wizard As BindingWizard = BindingWizard.Instance
                                    If wizard Is Nothing OrElse Not wizard.Visible OrElse title IsNot Nothing Then Return
                                    title = wizard.Text
                                    For Each node As TreeNode In wizard.treeBinderMain.Nodes(0).Nodes
                                        nodes.Add(node.Text)
                                        If node.Text = "Pagination" Then node.Checked = True
                                    Next
                                    wizard.treeBinderMain.SelectedNode = wizard.treeBinderMain.Nodes(0)
                                    Dim grid As System.Windows.Forms.DataGrid = CType(wizard.Controls.Find("dgridEventBindings", True)(0), System.Windows.Forms.DataGrid)
                                    Choose(grid, 0, 0, "Pagination")
                                    Choose(grid, 0, 1, "OrdersTable.html")
                                    grid.CurrentCell = New DataGridCell(0, 2)
                                    wizard.cmdOK.PerformClick()
                                    result = wizard.DialogResult
                                End Sub
        Using form As New MainForm(New String() {})
            form.Show()
            Dim pageNode As New TypedTreeNode("OrdersTable.html", 0, 0, TypedTreeNode.TreeNodeType.Html, TypedTreeNode.TreeNodeStatusType.Active)
            pageNode.Tag = layout
            Try
                WorkAreaManager.SetDesignerTreeNodeSelected(pageNode, True)
                closer.Start()
                form.tbbPageProperties.PerformClick()
                closer.Stop()

                Assert.Equal("Page Properties - OrdersTable", title)
                Assert.Contains("PageHeader", nodes)
                Assert.Equal(DialogResult.OK, result)
                Dim bindings As New ComponentDefinitions.ComponentDefinition(FileManager.GetCBFFilePath(layout))
                Assert.True(bindings.IsCompositorExisting("Pagination"))
                Dim hookup As ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair = CType(bindings.GetEventBindingsForSelf()(0), ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair)
                Assert.Equal("Pagination", hookup.Producer)
                Assert.Equal("OrdersTable.html", hookup.Consumer)
                ' The page in the editor has the new bindings, as one edit to undo.
                Assert.True(CType(form.objWebBrowserControl.Editor, DesignerUI.PageBuilder.HTMLEditor).ComponentBinding.IsCompositorExisting("Pagination"))
                Assert.True(form.tbbUndo.Enabled)
            Finally
                closer.Dispose()
                WorkAreaManager.ClearWorkArea()
            End Try
        End Using
    End Sub

    ' A page named otherwise than its layout file (page OrdersPage, layout Orders.html): OK keeps
    ' the page's hookup that the event grid shows.
    <Fact>
    Public Sub OkKeepsThePageHookupOfAPageNamedOtherwiseThanItsLayout()
        Dim layout As String = Path.Combine(Path.GetDirectoryName(_appDir), "Orders.html")
        Directory.CreateDirectory(Path.GetDirectoryName(layout))
        File.WriteAllText(layout, "<html><GEN:CONTROL NAME=""Pagination"" /></html>")
        Dim bindings As New ComponentDefinitions.ComponentDefinition(FileManager.GetCBFFilePath(layout))
        bindings.CreateOrUpdateSelfAttribute("Name", "OrdersPage")
        bindings.CreateOrUpdateSelfAttribute("Layout", "Orders\Orders.html")
        bindings.AddCompositor("Pagination", New ComponentDefinitions.ComponentAttributeGroup("Pagination", Nothing))
        bindings.setEventBindingsInSelf(New ArrayList From {New ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair("Pagination", "OrdersPage.html")})
        Using wizard As New BindingWizard(layout, bindings)
            wizard.Show()
            wizard.cmdOK.PerformClick()
            Dim hookups As ArrayList = wizard.ComponentBinding.GetEventBindingsForSelf()
            Assert.Equal(1, hookups.Count)
            Assert.Equal("Pagination", CType(hookups(0), ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair).Producer)
        End Using
    End Sub

    ' Cancel leaves the bindings it was given (the page editor's) and the file as they were.
    <Fact>
    Public Sub CancelChangesNothing()
        Dim layout As String = Path.Combine(Path.GetDirectoryName(_appDir), "Orders.html")
        Directory.CreateDirectory(Path.GetDirectoryName(layout))
        File.WriteAllText(layout, "<html><GEN:CONTROL NAME=""Pagination"" /></html>")
        Dim bindings As New ComponentDefinitions.ComponentDefinition(FileManager.GetCBFFilePath(layout))
        Using wizard As New BindingWizard(layout, bindings)
            wizard.Show()
            wizard.treeBinderMain.Nodes(0).Nodes(0).Checked = True
            wizard.cmdCancel.PerformClick()
            Assert.Equal(DialogResult.Cancel, wizard.DialogResult)
        End Using
        Assert.False(bindings.IsCompositorExisting("Pagination"))
        Assert.False(File.Exists(FileManager.GetCBFFilePath(layout)))
    End Sub

    ' The tree nests each tag under the tag that holds it, as the binder's users look for a
    ' repeated row's table (URLParameterEditor); an end tag closes its tag.
    <Fact>
    Public Sub TreeNestsTheTagsAsTheLayoutDoes()
        Dim html As String = "<GEN:TABLE NAME=""OrdersTable""><GEN:ITEMTEMPLATE NAME=""OrdersRow""><GEN:FIELDVALUE NAME=""Amount"" /></GEN:ITEMTEMPLATE></GEN:TABLE><GEN:CONTROL NAME=""Pagination"" />"
        Using wizard As New BindingWizard(Path.Combine(Path.GetTempPath(), "Orders.html"), Nothing, html)
            Dim page As TreeNode = wizard.treeBinderMain.Nodes(0)
            Assert.Equal(New String() {"OrdersTable", "Pagination"}, page.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
            Dim row As BinderTreeNode = CType(page.Nodes(0).Nodes(0), BinderTreeNode)
            Assert.Equal("ITEMTEMPLATE", row.TagType)
            Assert.Equal("Amount", row.Nodes(0).Text)
        End Using
    End Sub

End Class
