Imports GalvaVik.DesignerUI

Public Class TelescopeSettingsTests

    ' The code telescope sorts a file's classes by kind: a class inheriting a page (read from its
    ' header, never from a comment) is the page class, the others go by their names' endings.
    <Fact>
    Public Sub TelescopeTellsThePageClassAndTheGeneratedClassesApart()
        Dim vb As CodeParser = CodeManager.GetParsedString(
            "Partial Public Class ShowOrders" & vbCrLf &
            "    ' Inherits NotAPage" & vbCrLf &
            "    Inherits GalvaVik.Web.BaseApplicationPage" & vbCrLf &
            "End Class" & vbCrLf &
            "Public Class BaseOrdersTableControl" & vbCrLf & "End Class" & vbCrLf &
            "Public Class OrdersTableControl" & vbCrLf & "    Inherits BaseOrdersTableControl" & vbCrLf & "End Class" & vbCrLf &
            "Public Class OrdersSqlTable" & vbCrLf & "End Class" & vbCrLf &
            "Public Class OrdersRecord" & vbCrLf & "End Class" & vbCrLf &
            "Public Class Helper" & vbCrLf & "    ' Inherits BasePage" & vbCrLf & "End Class" & vbCrLf)
        Assert.Equal(DesignerCatalog.NodeTypes.PageClass, vb.FindClass("ShowOrders").Type)
        Assert.Equal(DesignerCatalog.NodeTypes.BaseTableControl, vb.FindClass("BaseOrdersTableControl").Type)
        Assert.Equal(DesignerCatalog.NodeTypes.TableControl, vb.FindClass("OrdersTableControl").Type)
        Assert.Equal(DesignerCatalog.NodeTypes.SqlTable, vb.FindClass("OrdersSqlTable").Type)
        Assert.Equal(DesignerCatalog.NodeTypes.Record, vb.FindClass("OrdersRecord").Type)
        Assert.Equal(DesignerCatalog.NodeTypes.Invalid, vb.FindClass("Helper").Type)

        Dim cs As CodeParser = CodeManager.GetParsedString(
            "public partial class ShowOrders : BaseApplicationPage" & vbLf & "{" & vbLf & "    public void Load() { }" & vbLf & "}" & vbLf)
        Assert.Equal(DesignerCatalog.NodeTypes.PageClass, cs.FindClass("ShowOrders").Type)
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
