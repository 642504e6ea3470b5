Imports System.IO
Imports System.Text.RegularExpressions
Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement

''' <summary>
''' Tests for predefined pages: planning them per table, finding existing ones, writing the menu and
''' the pages, and merging definitions. Each test works in a fresh temporary folder.
''' </summary>
Public Class PredefinedPagesTests

    Private Shared Function TempFolder() As String
        ' The GUID in the name gives each call its own empty folder. Nothing here deletes these
        ' folders.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "predef-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' A minimal generic table definition with an empty column list. Only the table name varies
    ''' between calls.
    ''' </summary>
    Private Shared Function Table(ByVal name As String) As XmlTableDefinition
        Return New XmlTableDefinition("<XMLDefinition Generator=""GalvaVik Designer"" Version=""1.3.9"" DocType=""TABLE"" Type=""GENERIC""><ColumnDefinition /><TableName>" & name & "</TableName></XMLDefinition>")
    End Function

    <Fact>
    Public Sub EachPageKindOfPageDefinitionsIsPlannedOnceForATableInItsOwnFolder()
        Dim app As String = TempFolder()
        Dim manager As New PredefinedPageManger(app, Nothing)
        ' "Order Details" contains a space. The asserts below show it becoming an underscore in
        ' both the page names and the folder name.
        Dim pages() As PreDefinedPageProperties = manager.GetTablePages(Table("Order Details"), Nothing)

        ' The five pages come in a fixed order: Show table, Show record, Edit table, Edit record,
        ' Add record. Each name is the kind, the table, and then Table or Record.
        Assert.Equal(New String() {"ShowOrder_DetailsTable", "ShowOrder_DetailsRecord", "EditOrder_DetailsTable", "EditOrder_DetailsRecord", "AddOrder_DetailsRecord"}, _
                     Array.ConvertAll(pages, Function(p) p.DestinationLayoutPageName))
        ' The layout goes into a folder named after the table, under the application folder, for
        ' example app\Order_Details\EditOrder_DetailsRecord.html.
        Assert.Equal(Path.Combine(app, "Order_Details", "EditOrder_DetailsRecord.html"), pages(3).DestinationLaoutPageFullPath)
        Assert.Equal("Edit One Record", pages(3).PanelProps.PanelTemplateObj.PanelType)
        Assert.Equal("Show Multiple Records", pages(0).PanelProps.PanelTemplateObj.PanelType)
        ' Only the list page is reached from the menu.
        Assert.Equal(1, Array.FindAll(pages, Function(p) p.MenuName <> "").Length)
        ' The menu URL is relative to a sibling folder: up one level, into the table's folder,
        ' then the list page with .aspx.
        Assert.Equal("../Order_Details/ShowOrder_DetailsTable.aspx", pages(0).RedirectURL)
        ' A second request for the same table returns the same page objects rather than planning
        ' new ones.
        Assert.Same(pages(0), manager.GetTablePages(Table("Order Details"), Nothing)(0))
        ' The repeated request added nothing, so the manager still holds five pages.
        Assert.Equal(5, manager.GetAllPages().Length)
    End Sub

    <Fact>
    Public Sub PagesAnApplicationHasAreFoundAndTakeThePlaceOfThePlannedOnes()
        Dim app As String = TempFolder()
        ' One existing layout under Orders, plus a Styles folder that holds no layout.
        Directory.CreateDirectory(Path.Combine(app, "Orders"))
        File.WriteAllText(Path.Combine(app, "Orders", "EditOrdersRecord.html"), "<div></div>")
        Directory.CreateDirectory(Path.Combine(app, "Styles"))

        ' The scanner reports only the html layout it finds. The Styles folder with no layout
        ' yields no page.
        Dim found() As PreDefinedPageProperties = New PreDefinedPageScanner(app).GetAllPages()
        Assert.Equal("EditOrdersRecord", Assert.Single(found).DestinationLayoutPageName)

        Dim manager As New PredefinedPageManger(app, found)
        ' Given the found pages, the manager returns only the existing EditOrdersRecord for
        ' Orders, as the same object, instead of planning five new pages.
        Assert.Same(found(0), Assert.Single(manager.GetTablePages(Table("Orders"), Nothing)))
        ' Deleting by table name removes that table's pages from the manager's list, leaving it
        ' empty.
        manager.DeleteSelectedTablePages("", "", "Orders")
        Assert.Empty(manager.GetAllPages())
    End Sub

    <Fact>
    Public Sub MenuIsWrittenReadBackAndLeftAloneOnceEditedOutsideTheWizard()
        ' The menu sits at app\Shared\Menu.html. The manager's application folder is therefore two
        ' directory levels above the menu file.
        Dim menuPath As String = Path.Combine(TempFolder(), "Shared", "Menu.html")
        Dim builder As New PredefinedMenuBuilder(menuPath, "", "")
        Dim manager As New PredefinedPageManger(Path.GetDirectoryName(Path.GetDirectoryName(menuPath)), Nothing)
        manager.GetTablePages(Table("Orders"), Nothing)
        ' A hand-added Home entry comes first. Process then writes the menu with Home plus the one
        ' menu page planned for Orders.
        builder.AddMenu(New MenuProperties("Home", "../Default.aspx"))
        builder.Process(manager.GetAllPages())

        Dim reread As New PredefinedMenuBuilder(menuPath, "", "")
        ' A fresh builder reads the written file back: Home, then Orders, where the table entry
        ' takes the table's name as its text.
        Assert.Equal(New String() {"Home", "Orders"}, Array.ConvertAll(reread.MenuPropertiesList.ToArray(), Function(m) CType(m, MenuProperties).MenuText))
        Assert.Equal("../Orders/ShowOrdersTable.aspx", CType(reread.MenuPropertiesList(1), MenuProperties).RedirectURL)
        Assert.False(reread.IsReadonly)

        ' IsReadonly turns True on the same instance once the file is changed outside the builder.
        ' This shows it is judged against the file as it is when read, not as it was when loaded.
        File.AppendAllText(menuPath, "<p>edited</p>")
        Assert.True(reread.IsReadonly)
        ' A delete followed by Process on a read-only menu leaves the edited file as it was.
        reread.Update(PredefinedMenuBuilder.Actions.Delete, 0)
        reread.Process(Nothing)
        Assert.EndsWith("<p>edited</p>", File.ReadAllText(menuPath))
        ' OverwriteReadonly lets Process replace the edited file. After that, a new builder no
        ' longer sees it as read-only.
        reread.OverwriteReadonly = True
        reread.Process(Nothing)
        Assert.DoesNotContain("edited", File.ReadAllText(menuPath))
        Assert.False(New PredefinedMenuBuilder(menuPath, "", "").IsReadonly)
    End Sub

    ' A column named like a control the page definitions hold (Title): the pages the wizard
    ' writes for its table give its field a name of its own, so no page holds two controls of one
    ' name and the panel's Title literal keeps the table's name.
    <Fact>
    Public Sub AColumnNamedLikeATemplateControlGetsANameOfItsOwnOnEachPage()
        Dim app As String = TempFolder()
        ' AppInfo.xml names the application and its theme.
        File.WriteAllText(Path.Combine(app, "AppInfo.xml"), "<AppInfo><Name>Shop</Name><Theme>Kilimanjaro</Theme></AppInfo>")
        ' GetApplicationSettings reads from the folder stored under AppDirectory in SessionState,
        ' so the key is set first and removed in Finally, whether or not the build succeeds.
        SessionState.Item("AppDirectory") = app
        Try
            AppInfoSettings.GetApplicationSettings()
            ' A table with one column, Title, which is also the name of a control in the page
            ' definitions.
            Dim products As New Schema.TableDefinition2("<XMLDefinition DocType=""TABLE"" Type=""GENERIC""><ColumnDefinition><Column InternalName=""0""><columnName>Title</columnName><columnType>String</columnType></Column></ColumnDefinition><TableName>Products</TableName></XMLDefinition>")
            Assert.True(WizardHelpers.GenerateTablePages(New Schema.TableDefinition2() {products}, Nothing, Nothing))
        Finally
            SessionState.Remove("AppDirectory")
        End Try

        For Each layout As String In Directory.GetFiles(Path.Combine(app, "Products"), "*.html")
            Dim names As New List(Of String)
            ' Collects each GEN control's NAME in upper case, so two names that differ only in
            ' case count as the same name.
            For Each control As Match In Regex.Matches(File.ReadAllText(layout), "<GEN:\w+ NAME=""([^""]+)""")
                names.Add(control.Groups(1).Value.ToUpperInvariant())
            Next
            Assert.Equal(names.Count, names.Distinct().Count())
        Next
        ' The edit page holds exactly one control named exactly Title (this match is
        ' case-sensitive). The column's field therefore took another name.
        Assert.Equal(1, Regex.Matches(File.ReadAllText(Path.Combine(app, "Products", "EditProductsRecord.html")), "NAME=""Title""").Count)
        Dim definition As New ComponentDefinitions.ComponentDefinition(Path.Combine(app, "Products", "ShowProductsTable.xml"))
        ' The panel's Title literal still passes the table name as its Text.
        Assert.Equal("Products", definition.GetCompositorPassthroughAttribute("Title", "Text"))
    End Sub

    ' A page with no inner panel (the page panel alone): the builder writes its layout and its
    ' definition.
    <Fact>
    Public Sub APageWithoutAnInnerPanelIsWritten()
        Dim app As String = TempFolder()
        File.WriteAllText(Path.Combine(app, "AppInfo.xml"), "<AppInfo><Name>Shop</Name><Theme>Kilimanjaro</Theme></AppInfo>")
        SessionState.Item("AppDirectory") = app
        Try
            AppInfoSettings.GetApplicationSettings()
            ' Plans a single page for Home directly, without a table. The page name is built from
            ' the kind and the name: ShowHomeTable.
            Dim page As PreDefinedPageProperties = PredefinedPageManger.CreatePage(app, "Home", "Home", "ShowTable")
            ' With no inner panel, only the page panel remains for the builder to write.
            page.PanelProps = Nothing
            Call New PreDefinedPageBuilder(page, False, Nothing).Process()
        Finally
            SessionState.Remove("AppDirectory")
        End Try
        Assert.True(File.Exists(Path.Combine(app, "Home", "ShowHomeTable.html")))
        ' The written definition carries the page name as its DisplayName.
        Assert.Equal("ShowHomeTable", New ComponentDefinitions.ComponentDefinition(Path.Combine(app, "Home", "ShowHomeTable.xml")).GetSelfAttribute("DisplayName"))
    End Sub

    ' A page's definition merged with the one generated anew (NewPageTransform.UpdateCdf), on a
    ' page change (no control named) and for a table control the new definition no longer has:
    ' the merge ends, the dropped control is gone and the new page definition is taken.
    <Fact>
    Public Sub DefinitionMergeTakesAPageChangeAndADroppedControl()
        Dim cdfPath As String = Path.Combine(TempFolder(), "ShowOrdersTable.xml")
        Dim onDisk As New ComponentDefinitions.ComponentDefinition()
        ' The definition on disk holds one table control, OrdersTable, with its Table attribute
        ' set to Orders.
        onDisk.AddCompositor("OrdersTable", New ComponentDefinitions.ComponentAttributeGroup("OrdersTable", "Table"))
        onDisk.GetCompositor("OrdersTable").CreateOrUpdateAttribute("Table", "Orders")
        onDisk.PrintToFile(cdfPath)
        Dim generated As New ComponentDefinitions.ComponentDefinition()
        ' The newly generated definition holds only a page definition and no OrdersTable control.
        generated.SetPageDefinition("ShowOrdersTable.pagedef", True)
        ' An empty name stands for a page change with no control named. "OrdersTable" names the
        ' control that the generated definition lacks.
        For Each controlName As String In New String() {"", "OrdersTable"}
            ' UpdateCdf reads the definition file at cdfPath together with the generated XML
            ' string. It returns merged XML, which GetCompDefFromXMLStr parses back into a
            ' definition.
            Dim merged As ComponentDefinitions.ComponentDefinition = generated.GetCompDefFromXMLStr(NewPageTransform.UpdateCdf(cdfPath, Nothing, generated.ToStrXml(), controlName))
            Assert.False(merged.IsCompositorExisting("OrdersTable"))
            Assert.Equal("ShowOrdersTable.pagedef", merged.GetPageDefinition())
        Next
    End Sub

End Class
