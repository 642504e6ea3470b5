Imports GalvaVik.DesignerUI

Public Class TelescopeSettingsTests

    ' The code telescope sorts a file's classes by what they inherit (a page class inherits a page):
    ' the parser reads the inherited type from the header, never from a comment or a later line.
    <Fact>
    Public Sub ParserReadsTheInheritedTypeOfEachClassInBothLanguages()
        Dim vb As CodeParser = CodeManager.GetParsedString(
            "Partial Public Class ShowOrders" & vbCrLf &
            "    ' Inherits NotThisPage" & vbCrLf &
            "    Inherits GalvaVik.Web.BaseApplicationPage" & vbCrLf &
            "End Class" & vbCrLf &
            "Public Class OrdersRecord" & vbCrLf &
            "    Public Sub Save()" & vbCrLf &
            "    End Sub" & vbCrLf &
            "End Class" & vbCrLf)
        Assert.Equal("GalvaVik.Web.BaseApplicationPage", vb.FindClass("ShowOrders").BaseTypeName)
        Assert.Equal("", vb.FindClass("OrdersRecord").BaseTypeName)

        Dim cs As CodeParser = CodeManager.GetParsedString(
            "public class OrdersTable : BaseOrdersTable" & vbLf & "{" & vbLf & "    public void Load() { }" & vbLf & "}" & vbLf)
        Assert.Equal("BaseOrdersTable", cs.FindClass("OrdersTable").BaseTypeName)
    End Sub

    ' The source view counts its edits as unsaved changes, even before anything marks it dirty.
    <Fact>
    Public Sub SourceViewReportsEditsInItsEditorAsModified()
        Using panel As New SourceViewPanel()
            panel.HtmlSyntaxEditor = New ActiproSoftware.SyntaxEditor.SyntaxEditor()
            Assert.False(panel.IsModified)
            panel.HtmlSyntaxEditor.Modified = True
            Assert.True(panel.IsModified)
            panel.HtmlSyntaxEditor.Modified = False
            Assert.True(panel.IsModified)
        End Using
    End Sub

End Class
