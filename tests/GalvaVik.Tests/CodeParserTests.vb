Imports System.Linq
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.PageBuilder

Public Class CodeParserTests

    ''' <summary>
    ''' The class holds traps for the parser. "End Sub" appears in a comment and in a string, and
    ''' neither may end LoadData. The bodiless MustOverride Sub must not be counted as a method.
    ''' </summary>
    Private Const CodeBehind As String =
        "Namespace Shop" & vbCrLf &
        "Partial Public Class ShowOrders" & vbCrLf &
        "    Inherits BaseApplicationPage" & vbCrLf &
        "#Region ""Section 1: Place your customizations here.""" & vbCrLf &
        "    Public Sub LoadData()" & vbCrLf &
        "        ' End Sub in a comment is no end" & vbCrLf &
        "        Dim s As String = ""End Sub""" & vbCrLf &
        "    End Sub" & vbCrLf &
        "#End Region" & vbCrLf &
        "    Protected Overrides Function GetTitle() As String" & vbCrLf &
        "        Return ""Orders""" & vbCrLf &
        "    End Function" & vbCrLf &
        "    Public MustOverride Sub Nothing1()" & vbCrLf &
        "End Class" & vbCrLf &
        "End Namespace" & vbCrLf

    <Fact>
    Public Sub VisualBasicCodeBehindIsParsedIntoClassesMethodsAndRegions()
        ' GetParsedString parses text held in memory, so no file is needed.
        Dim parser As CodeParser = CodeManager.GetParsedString(CodeBehind)
        ' FindClass ignores case: "showorders" finds ShowOrders.
        Dim page As CodeParser.ClassInfo = parser.FindClass("showorders")
        Assert.Equal(New String() {"LoadData", "GetTitle"}, (From m As CodeParser.MethodInfo In page.Methods Select m.Name).ToArray())
        ' Classes is keyed by namespace name, and ShowOrders is the first class under "Shop".
        Assert.Equal("ShowOrders", CType(parser.Classes("Shop")(0), CodeParser.ClassInfo).Name)
        ' "Section 1" finds the region titled "Section 1: Place your customizations here.", which
        ' holds LoadData only.
        Assert.Equal(New String() {"LoadData"}, parser.GetSectionMethods("Section 1", False, True).Keys.Cast(Of String)().ToArray())
        ' The result is the body alone: the lines between the header and End Function, each
        ' keeping its indentation and trailing CRLF.
        Assert.Equal("        Return ""Orders""" & vbCrLf, parser.GetMethodCode("ShowOrders", "GetTitle", True))
        ' The class body starts after its Inherits line.
        Assert.StartsWith("#Region", parser.Contents.Substring(page.innerBlock.StartPosition))
    End Sub

    <Fact>
    Public Sub CodeIsInsertedAtMethodEndWithItsIndentationAndRegionIsRemoved()
        ' The source is parsed again because the inserts below change Contents.
        Dim parser As CodeParser = CodeManager.GetParsedString(CodeBehind)
        ' The inserted line takes the body's eight-space indent and lands just before End
        ' Function.
        Assert.True(parser.InsertCodeAtMethodEnd("ShowOrders", "GetTitle", "Dim x As Integer = 1", True, False, True, False))
        Assert.Contains("        Return ""Orders""" & vbCrLf & "        Dim x As Integer = 1" & vbCrLf & "    End Function", parser.Contents)
        ' An unknown method gives False instead of an exception.
        Assert.False(parser.InsertCodeAtMethodEnd("ShowOrders", "Missing", "x", True, False, True, False))
        ' The region name is matched without regard to case. Replacing the region with empty text
        ' removes it together with LoadData.
        Assert.True(parser.ReplaceRegion("section 1: place your customizations here.", "", "", True, False, True, False))
        Assert.DoesNotContain("LoadData", parser.Contents)
        ' IsMethodDefined reflects the edited Contents, so the removed method is no longer found.
        Assert.False(parser.IsMethodDefined("ShowOrders", "LoadData"))
        Assert.True(parser.IsMethodDefined("ShowOrders", "GetTitle"))
    End Sub

    <Fact>
    Public Sub CSharpFileAndSnippetAreParsedIntoTheirClassesAndMethods()
        ' The C# source holds braces that must not close LoadData early: the "{ Bind(); }" pair on
        ' one line and the "}" inside a string. A nested class also sits inside a region.
        Dim file As CodeParser = CodeManager.GetParsedString(
            "namespace Shop {" & vbCrLf &
            "public partial class ShowOrders : BaseApplicationPage {" & vbCrLf &
            "#region ""Section 1""" & vbCrLf &
            "    public class OrdersRecordControl : BaseOrdersRecordControl {" & vbCrLf &
            "        public OrdersRecordControl() : base() { }" & vbCrLf &
            "    }" & vbCrLf &
            "#endregion" & vbCrLf &
            "    protected void LoadData(int x) {" & vbCrLf &
            "        if (x > 0) { Bind(); }" & vbCrLf &
            "        string s = ""}"";" & vbCrLf &
            "    }" & vbCrLf &
            "}" & vbCrLf & "}" & vbCrLf)
        ' The nested class inside the region is reported by GetSectionClasses.
        Assert.Equal(New String() {"OrdersRecordControl"}, file.GetSectionClasses("Section 1", False, True).Keys.Cast(Of String)().ToArray())
        ' The nested class's constructor is not counted among ShowOrders' methods, so only
        ' LoadData is listed.
        Assert.Equal(New String() {"LoadData"}, (From m As CodeParser.MethodInfo In file.FindClass("ShowOrders").Methods Select m.Name).ToArray())
        ' The body ends at the method's own closing brace, so the line with the string "}" is
        ' included.
        Assert.Equal("        if (x > 0) { Bind(); }" & vbCrLf & "        string s = ""}"";" & vbCrLf, file.GetMethodCode("ShowOrders", "LoadData", True))
        ' A bare method, with no namespace or class around it, is reached through FindClass with
        ' an empty name.
        Dim snippet As CodeParser = CodeManager.GetParsedString("public override void OnLoad(EventArgs e)" & vbCrLf & "{" & vbCrLf & "    Init();" & vbCrLf & "}" & vbCrLf)
        Assert.Equal("OnLoad", CType(snippet.FindClass("").Methods(0), CodeParser.MethodInfo).Name)
    End Sub

    <Fact>
    Public Sub HtmlAttributeIsReadFromTagHtml()
        ' The attribute name is matched without regard to case. The value may be single-quoted,
        ' double-quoted or unquoted.
        Dim updator As New HTMLUpdator
        Assert.Equal("Orders Panel", updator.GetHtmlAttrib("template", "<GEN:RECORD NAME=""A"" Template='Orders Panel'>"))
        Assert.Equal("B", updator.GetHtmlAttrib("Group", "<GEN:GROUP Group=B>"))
        ' A name found only inside a longer attribute name ("SubGroup") does not count, so the
        ' result is "".
        Assert.Equal("", updator.GetHtmlAttrib("Group", "<GEN:GROUP SubGroup=""B"">"))
    End Sub

    <Fact>
    Public Sub PaginationTemplateIsCopiedWithItsDefinitionOverAReadOnlyCopy()
        ' A random theme folder keeps runs apart, and App\Shared inside it is the copy target.
        Dim theme As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        Dim app As String = IO.Path.Combine(theme, "App", "Shared")
        IO.Directory.CreateDirectory(app)
        IO.File.WriteAllText(IO.Path.Combine(theme, "Pagination.html"), "<GEN:PAGINATION/>")
        IO.File.WriteAllText(IO.Path.Combine(theme, "Pagination.xml"), "<ComponentDefinition/>")
        Dim target As String = IO.Path.Combine(app, "Pagination.html")
        IO.File.WriteAllText(target, "old")
        ' The target is made read-only, so the copy has to overwrite it anyway.
        IO.File.SetAttributes(target, IO.FileAttributes.ReadOnly)
        GalvaVik.Designer.ButtonLabelBuilder.CopyPaginationTemplate(IO.Path.Combine(theme, "Pagination.html"), target)
        Assert.Equal("<GEN:PAGINATION/>", IO.File.ReadAllText(target))
        ' The XML definition beside the source template is copied next to the target too.
        Assert.True(IO.File.Exists(IO.Path.Combine(app, "Pagination.xml")))
        IO.Directory.Delete(theme, True)
    End Sub

End Class
