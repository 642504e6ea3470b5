Imports System.IO
Imports System.Text
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.PageBuilder

Public Class PageBuilderGroupTests

    ''' <summary>
    ''' A minimal table with one primary-key column, enough to carry the record permissions set
    ''' below.
    ''' </summary>
    Private Const OrdersDefinition As String =
        "<XMLDefinition Generator=""GalvaVik Designer"" Version=""1.3.9"" DocType=""TABLE"" Type=""GENERIC""><ColumnDefinition>" &
        "<Column InternalName=""id"" Priority=""1"" ColumnNum=""0""><columnName>id</columnName><columnType>Number</columnType><columnPK>Y</columnPK></Column>" &
        "</ColumnDefinition><TableName>Orders</TableName></XMLDefinition>"

    <Fact>
    Public Sub APreviewWritesThePageHtmlToATempFileAndLoadsItInTheBrowser()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "pagebuilder-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        ' The preview's temp file is looked for in this folder, which is set as the application
        ' directory.
        SessionState.Item("AppDirectory") = folder
        Try
            Using preview As New HtmlPreviewControl()
                preview.SetPreviewContent(New StringBuilder("<p>Orders</p>"), False)
                ' Exactly one file matching the prefix followed by 0_ is expected for the first
                ' preview, holding the content unchanged.
                Dim files As String() = Directory.GetFiles(folder, HtmlPreviewControl.PreviewFilePrefix & "0_*.html")
                Assert.Single(files)
                Assert.Equal("<p>Orders</p>", File.ReadAllText(files(0)))
                Assert.True(preview.NavigationPending)
            End Using
        Finally
            SessionState.Remove("AppDirectory")
        End Try
    End Sub

    <Fact>
    Public Sub ThePreviewDropsServerBlocksThatSitSideBySide()
        Dim markup As String = "<p>Orders</p><%= Title %><%= Total %><p>End</p>"
        ' The markup string is checked afterwards, so it is changed in place. Both side-by-side
        ' blocks go, leaving "<p>Orders</p><p>End</p>".
        PreviewHelpers.RemoveTagSection(markup, "<%", "%>")
        Assert.Equal("<p>Orders</p><p>End</p>", markup)
    End Sub

    <Fact>
    Public Sub ThePageEditorWritesChangedCodeBehindToItsFileUnlessThePageIsReadOnly()
        Dim filePath As String = Path.Combine(Path.GetTempPath(), "pagebuilder-" & Guid.NewGuid().ToString("N") & ".aspx.vb")
        File.WriteAllText(filePath, "old")
        Using editor As New PageEditorControl(True, False)
            editor.CodeBehindFile = filePath
            editor.CodeBehindSyntaxEditor.Text = "Partial Class Orders"
            ' The first synchronize writes the editor text to the file. Once the page is
            ' read-only, the second leaves the earlier text in place.
            editor.SynchronizeView(False)
            Assert.Equal("Partial Class Orders", File.ReadAllText(filePath))
            editor.IsPageReadOnly = True
            editor.CodeBehindSyntaxEditor.Text = "changed"
            editor.SynchronizeView(True)
            Assert.Equal("Partial Class Orders", File.ReadAllText(filePath))
        End Using
    End Sub

    <Fact>
    Public Sub APanelsSortOrderIsKeptInItsComponentDefinitionAndABlankOneRemovesIt()
        Dim definition As New ComponentDefinition()
        definition.AddCompositor("OrdersTable", New ComponentAttributeGroup("OrdersTable", "Table"))
        Dim editor As New CBFEditor(definition, Nothing)
        ' The sort order is kept as the DataReaderSortBy passthrough. A blank value removes the
        ' property rather than storing an empty one.
        editor.UpdateSortOrder("OrdersTable", "OrderDate Desc", "")
        Assert.Equal("OrderDate Desc", definition.GetCompositorPassthroughAttribute("OrdersTable", "DataReaderSortBy"))
        editor.UpdateSortOrder("OrdersTable", "", "")
        Assert.False(definition.GetCompositor("OrdersTable").IsPropertyExists("DataReaderSortBy", False))
    End Sub

    <Fact>
    Public Sub APendingSaveWritesThePageDefinitionUnlessTheLocatorIsSuspended()
        Dim filePath As String = Path.Combine(Path.GetTempPath(), "pagebuilder-" & Guid.NewGuid().ToString("N") & ".xml")
        Using configurator As New PageConfiguratorControl()
            configurator.XmlFilePath = filePath
            configurator.CurrentPage = New PageDefinition()
            configurator.IsPageDirty = True
            configurator.IsSavePending = True
            ' Resume sits in Finally so the locator is resumed even if the save throws. While
            ' suspended, no file is written but the pending flag is cleared, so it is set again
            ' before the second save.
            SourceFileLocator.Suspend()
            Try
                configurator.ProcessPendingSave()
            Finally
                SourceFileLocator.[Resume]()
            End Try
            Assert.False(File.Exists(filePath))
            Assert.False(configurator.IsSavePending)
            configurator.IsSavePending = True
            configurator.ProcessPendingSave()
            ' The unsuspended save writes a loadable definition and clears the dirty flag.
            Assert.NotNull(PageDefinition.LoadFromFile(New FileInfo(filePath)))
            Assert.False(configurator.IsPageDirty)
        End Using
    End Sub

    <Fact>
    Public Sub QuickButtonsThatChangeRecordsNeedTheTablesPermission()
        Dim table As New Designer.Schema.TableDefinition2(OrdersDefinition)
        ' Delete is denied for the database source and Edit allowed for the user source. So
        ' RowDeleteButton is refused, EditButton allowed, and ExportButton allowed either way.
        table.CanDeleteRecords(DefinitionDocument.DataSources.Database) = False
        table.CanEditRecords(DefinitionDocument.DataSources.User) = True
        Assert.False(WizardHelpers.CanAddQuickButton(table, "RowDeleteButton", Nothing))
        Assert.True(WizardHelpers.CanAddQuickButton(table, "EditButton", Nothing))
        Assert.True(WizardHelpers.CanAddQuickButton(table, "ExportButton", Nothing))
    End Sub

    ' An item of the page preview's tree is found by its own full id, not by the bare id prefix.
    <Fact>
    Public Sub APreviewItemIsFoundByItsOwnId()
        ' The two ids share a long common start. The leaf must match only its own full id, and the
        ' bare IdPrefix alone finds nothing.
        Dim cell As New Editing.HtmlEditor.ContainerItem(Nothing, Nothing, "ISD1000000001", "TD", True, "")
        Dim leaf As New Editing.HtmlEditor.TagItem(Nothing, cell, "ISD1000000002", "B", True, "")
        Dim found As Editing.HtmlEditor.EditorItem = Nothing
        Dim index As Integer = -1
        Assert.True(leaf.TryGetItemById("ISD1000000002", found, index))
        Assert.Same(leaf, found)
        Assert.Equal(0, index)
        Assert.False(leaf.TryGetItemById(Editing.HtmlEditor.EditorItem.IdPrefix, found, index))
    End Sub

    ' When the item selected last is deselected, the editor falls back to a selected tag below the
    ' page's top: a table or a GEN tag as well as a cell.
    <Fact>
    Public Sub ASelectedTagIsFoundOnceTheCellSelectedAfterItIsDeselected()
        Dim filePath As String = Path.Combine(Path.GetTempPath(), "pagebuilder-" & Guid.NewGuid().ToString("N") & ".html")
        File.WriteAllText(filePath, "<table><tr><td><GEN:TEXT Name=""Title""/></td></tr></table>")
        Try
            ' Casting Nothing selects the constructor that takes a browser control, and the items
            ' are built from the file.
            Dim editor As New HTMLEditor(filePath, CType(Nothing, AxSHDocVw.AxWebBrowser))
            Dim items As List(Of HTMLEditor.BaseItem) = editor.LookupTable.Values.Cast(Of HTMLEditor.BaseItem)().ToList()
            Dim table As HTMLEditor.BaseItem = items.First(Function(item) item.TagName = "TABLE")
            Dim cell As HTMLEditor.BaseItem = items.First(Function(item) item.TagName = "TD")
            ' Deselecting the cell, the item selected last, makes the selected table the most
            ' recent again. In the second round the GEN:TEXT tag, selected after the table, is the
            ' one chosen.
            table.Selected = True
            cell.Selected = True
            cell.Selected = False
            Assert.Same(table, editor.MostRecentlySelectedItem)
            Dim text As HTMLEditor.BaseItem = items.First(Function(item) item.TagName = "GEN:TEXT")
            text.Selected = True
            cell.Selected = True
            cell.Selected = False
            Assert.Same(text, editor.MostRecentlySelectedItem)
        Finally
            File.Delete(filePath)
        End Try
    End Sub

End Class
