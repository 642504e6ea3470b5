Imports System.IO
Imports System.Xml
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.ImlParser

Public Class ModelTests

    ''' <summary>
    ''' Line breaks and indentation are part of the text, so the round trip below must keep
    ''' whitespace exactly.
    ''' </summary>
    Private Const Page As String = "<html><body>" & vbLf & "<GEN:RECORD NAME=""Orders"">" & vbLf & "  <GEN:FIELDVALUE NAME=""OrderDate""/>" & vbLf & "</GEN:RECORD></body></html>"

    <Fact>
    Public Sub ImlPageIsReadChangedAndWrittenBack()
        ' ParseFile reads from a path, so the page goes through a temp file that is needed only
        ' for the parse.
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, Page)
        Dim root As IsdRootElement = New FastImlParser().ParseFile(file)
        IO.File.Delete(file)
        Dim serializer As New IsdXmlSerializer
        ' Visit turns the parsed tree into XML where NAME lives in the GEN namespace, hence the
        ' namespace manager and the prefixed @GEN:NAME in the query.
        Dim doc As XmlElement = serializer.Visit(root)
        Dim ns As New XmlNamespaceManager(doc.OwnerDocument.NameTable)
        ns.AddNamespace("GEN", IsdXmlSerializer.NameSpaceUri)
        Dim field As XmlElement = CType(doc.SelectSingleNode(".//GEN:FIELDVALUE[@GEN:NAME='OrderDate']", ns), XmlElement)
        ' Setting the attribute with the namespace URI replaces the existing NAME instead of
        ' adding a plain one. The expected text is the input with only OrderDate changed to
        ' ShipDate.
        field.SetAttribute("NAME", IsdXmlSerializer.NameSpaceUri, "ShipDate")
        Assert.Equal(Page.Replace("OrderDate", "ShipDate"), serializer.GetImlDocument(doc))
    End Sub

    <Fact>
    Public Sub UnclosedImlTagIsRejected()
        ' RECORD opens, TABLE opens inside it, then </GEN:RECORD> arrives while TABLE is still
        ' open, so the closing tag does not match.
        Dim ex As ImlParseException = Assert.Throws(Of ImlParseException)(Function() New FastImlParser().Parse("<GEN:RECORD NAME=""A""><GEN:TABLE NAME=""B""></GEN:RECORD>"))
        Assert.Contains("does not match", ex.Message)
    End Sub

    <Fact>
    Public Sub DefinitionSavesAndLoadsItsCompositors()
        Dim def As New ComponentDefinition
        def.CreateOrUpdateSelfAttribute("Type", "Page")
        def.AddCompositor("Orders", New ComponentAttributeGroup("Orders", "Record"))
        def.CreateOrUpdateCompositorPassthroughAttribute("Orders", "Text", "Txt:Orders", Generated.PassThroughValueType.ref)
        ' Renamed after the passthrough was added. The asserts show the old name is gone, and the
        ' group, its Name and its passthrough all follow the new name.
        def.RenameCompositor("Orders", "OrdersRecord")
        Dim file As String = Path.GetTempFileName()
        ' Saving and reloading through the file constructor makes the asserts cover what was
        ' written, not the object built in memory.
        def.PrintToFile(file)

        Dim loaded As New ComponentDefinition(file)
        IO.File.Delete(file)
        Assert.Equal("Page", loaded.GetSelfAttribute("Type"))
        Assert.False(loaded.IsCompositorExisting("Orders"))
        Dim group As ComponentAttributeGroup = loaded.GetCompositor("OrdersRecord")
        Assert.Equal("OrdersRecord", group.GetAttribute("Name"))
        ' The property is asked for as lower-case "text", though the passthrough was added as
        ' "Text".
        Assert.Equal("ref", group.GetProperty("text", True).Type)
        Assert.Equal("Txt:Orders", group.GetPassthroughAttribute("Text"))
    End Sub

    <Fact>
    Public Sub PageCodeIsGeneratedFromItsDefinition()
        Dim def As New ComponentDefinition
        def.CreateOrUpdateSelfAttribute("Name", "ShowOrders")
        def.AddCompositor("Orders Table", New ComponentAttributeGroup("Orders Table", "Table"))
        def.AddCompositor("Save", New ComponentAttributeGroup("Save", "PushButton"))
        ' The transform is loaded on the class, before any generator renders.
        GalvaVik.Designer.CodeGenerator.XslCodeGenerator.LoadPageTransform()
        Dim generator As New GalvaVik.Designer.CodeGenerator.XslCodeGenerator
        generator.LanguageValue = System.Management.CodeLanguage.CSharp
        generator.PageClassNameValue = "ShowOrders"
        Dim code As String = generator.CodeFunctions(def)
        Assert.Contains("public partial class ShowOrders : System.Web.UI.Page", code)
        ' The page's controls are declared by ASP.NET from its markup: declared again, the page would not compile.
        Assert.DoesNotContain("OrdersTable;", code)
        ' "Orders Table" becomes the field OrdersTable without the space. A Table compositor is
        ' rendered as a Repeater and a PushButton as a Button.
        Dim controls As String = generator.RenderPageControls(def)
        Assert.Contains("protected System.Web.UI.WebControls.Repeater OrdersTable;", controls)
        Assert.Contains("protected System.Web.UI.WebControls.Button Save;", controls)
    End Sub

    <Fact>
    Public Sub SubCategoryFilterTagBecomesACategoryFilter()
        Dim def As New ComponentDefinition
        def.AddCompositor("CF", New ComponentAttributeGroup("CF", "SubCategoryFilter"))
        Dim doc As New XmlDocument
        ' The tag reads CATEGORYFILTER, but the compositor's type, SubCategoryFilter, decides
        ' which component the factory returns.
        doc.LoadXml("<CATEGORYFILTER NAME=""CF""/>")
        Assert.IsType(Of GalvaVik.Designer.CodeGenerator.ImlCategoryFilter)(GalvaVik.Designer.CodeGenerator.ImlComponentFactory.GetImlComponent(doc.DocumentElement, def))
    End Sub

    <Fact>
    Public Sub FieldLabelIsALabelOrALinkAsItsDisplayTypeSays()
        Dim def As New ComponentDefinition
        def.AddCompositor("Plain", New ComponentAttributeGroup("Plain", "DisplayLabel"))
        def.AddCompositor("Link", New ComponentAttributeGroup("Link", "DisplayHyperlink"))
        Dim doc As New XmlDocument
        ' Both tags are FIELDLABEL. Only the compositor types, DisplayLabel and DisplayHyperlink,
        ' tell the two generators apart.
        doc.LoadXml("<p><FIELDLABEL NAME=""Plain""/><FIELDLABEL NAME=""Link""/></p>")
        Assert.IsType(Of GalvaVik.Designer.CodeGenerator.LabelGenerator)(GalvaVik.Designer.CodeGenerator.ComponentGenerator2.CreateComponent(CType(doc.DocumentElement.FirstChild, XmlElement), def))
        Assert.IsType(Of GalvaVik.Designer.CodeGenerator.LinkButtonRenderer)(GalvaVik.Designer.CodeGenerator.ComponentGenerator2.CreateComponent(CType(doc.DocumentElement.LastChild, XmlElement), def))
    End Sub

    <Fact>
    Public Sub AspxMarkupKeepsItsTextWhenATagIsReplaced()
        Dim parser As New Global.Parser.ASPXParser()
        ' The ">" inside the server expression must not end a tag, and the lookup uses
        ' "FieldFilter" in a different case from the markup. The expected output keeps the space
        ' and the expression as they were.
        parser.Parse("<td class=""x""><GEN:FIELDFILTER NAME=""F1""/> <%# Eval(""A>B"") %></td>")
        Dim filter As Global.Parser.Tag = CType(parser.GetTagByName("FieldFilter")(0), Global.Parser.Tag)
        parser.InsertAbove("F1", "<div>new</div>")
        parser.Remove(filter, True)
        Assert.Equal("<td class=""x""><div>new</div> <%# Eval(""A>B"") %></td>", parser.ConvertToString())
    End Sub

    <Fact>
    Public Sub DocumentationCommentsOfTheSourcesAreWrittenAsXml()
        Dim app As String = Path.Combine(Path.GetTempPath(), "DocApp" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(app)
        ' The extraction's output is read from bin\Shop.xml, so the bin folder must exist
        ' beforehand.
        Directory.CreateDirectory(app & "\bin")
        IO.File.WriteAllText(Path.Combine(app, "Orders.vb"), "Namespace UI" & vbLf & "''' <summary>Shows orders.</summary>" & vbLf & "Public Class OrdersPage" & vbLf & _
            "    ''' <summary>Loads one.</summary>" & vbLf & "    Public Sub Load(ByVal id As Integer, ByRef name As String)" & vbLf & "    End Sub" & vbLf & "End Class" & vbLf & "End Namespace")
        ' The working directory is process-wide, so it is put back in Finally whatever the
        ' extraction does to it.
        Dim current As String = Directory.GetCurrentDirectory()
        Try
            Call New GalvaVik.Designer.DocumentationGenerator().ExtractVBComments(app, "Shop", "Shop", Nothing)
        Finally
            Directory.SetCurrentDirectory(current)
        End Try
        Dim xml As String = IO.File.ReadAllText(app & "\bin\Shop.xml")
        IO.File.Delete(app & "\bin\Shop.xml")
        Directory.Delete(app & "\bin", True)
        If Directory.Exists(app) Then Directory.Delete(app, True)
        ' The source namespace UI appears under the name Shop. In the member ids, ByVal Integer
        ' becomes System.Int32 and ByRef String becomes System.String@.
        Assert.Contains("<member name=""T:Shop.UI.OrdersPage""> <summary>Shows orders.</summary>", xml)
        Assert.Contains("<member name=""M:Shop.UI.OrdersPage.Load(System.Int32,System.String@)"">", xml)
    End Sub

End Class
