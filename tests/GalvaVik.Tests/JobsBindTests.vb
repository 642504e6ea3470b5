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
        WorkAreaManager.ClearWorkArea()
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

    ' The page selected in the Application Explorer; Properties on the toolbar opens the dialog,
    ' in which the Pagination control is bound and hooked up to the page, and OK pressed.
    <Fact>
    Public Sub PropertiesOkWritesTheBindingsOfThePage()
        Dim layout As String = CreateShopWithOrdersPage()
        Using form As New MainForm(New String() {})
            form.Show()
            Dim pageNode As New TypedTreeNode("OrdersTable.html", 0, 0, TypedTreeNode.TreeNodeType.Html, TypedTreeNode.TreeNodeStatusType.Active)
            pageNode.Tag = layout
            WorkAreaManager.SetDesignerTreeNodeSelected(pageNode, True)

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
                                        Dim grid As System.Windows.Forms.DataGrid = CType(wizard.Controls.Find("dgridEventBindings", True)(0), System.Windows.Forms.DataGrid)
                                        CType(grid.DataSource, DataTable).Rows.Add("Pagination", "OrdersTable.html", "OrdersTable.html")
                                        wizard.cmdOK.PerformClick()
                                        result = wizard.DialogResult
                                    End Sub
            closer.Start()
            Try
                form.tbbPageProperties.PerformClick()
            Finally
                closer.Dispose()
            End Try

            Assert.Equal("Page Properties - OrdersTable", title)
            Assert.Contains("PageHeader", nodes)
            Assert.Equal(DialogResult.OK, result)
            Dim bindings As New ComponentDefinitions.ComponentDefinition(FileManager.GetCBFFilePath(layout))
            Assert.True(bindings.IsCompositorExisting("Pagination"))
            Dim hookup As ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair = CType(bindings.GetEventBindingsForSelf()(0), ComponentDefinitions.ComponentDefinitionTypes.ProducerConsumerPair)
            Assert.Equal("Pagination", hookup.Producer)
            Assert.Equal("OrdersTable.html", hookup.Consumer)
        End Using
    End Sub

End Class
