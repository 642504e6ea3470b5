Imports System.IO
Imports System.Text.RegularExpressions
Imports BaseClasses.Utils
Imports GalvaVik.Designer

Namespace DesignerUI.Editing
Partial Class MigrationHelpers

    ''' <summary>
    ''' The settings a panel file name gives its panel: the file (name plus ".xml"), the XSL
    ''' template (the name without spaces, as "Show Table" gives ShowTable) and the regular style.
    ''' A blank name changes nothing.
    ''' </summary>
    Friend Shared Sub SetPanelControlSettings(ByVal fileName As String, ByVal panel As PanelControl)
        If panel Is Nothing OrElse fileName Is Nothing OrElse fileName.Trim() = "" Then
            Return
        End If
        panel.PanelPath = fileName & ".xml"
        panel.XSLTemplateName = fileName.Replace(" ", "")
        panel.PanelStyle = "Regular"
    End Sub

    ''' <summary>
    ''' The names of the controls a layout places (the NAME of each GEN tag), as keys, upper-cased
    ''' when upperCase is set. Without a path, the layout of the component the designer last
    ''' generated (DesignerContext.GenerateDirectoryName and ComponentName) is read. Nothing when
    ''' the layout does not exist.
    ''' </summary>
    Friend Shared Function GetSkinImageGroupNames(ByVal layoutPath As String, ByVal upperCase As Boolean) As Hashtable
        If layoutPath Is Nothing Then
            If String.IsNullOrEmpty(DesignerContext.ComponentName) Then Return Nothing
            layoutPath = SharedUtils.GetApplicationPath(DesignerContext.GenerateDirectoryName, DesignerContext.ComponentName & ".html")
        End If
        If Not File.Exists(layoutPath) Then Return Nothing
        Dim names As New Hashtable()
        Dim nameMatch As Match = Regex.Match(File.ReadAllText(layoutPath), "<GEN:\w+[^>]*?\b(?:GEN:)?NAME\s*=\s*""([^""]*)""", RegexOptions.IgnoreCase)
        While nameMatch.Success
            Dim name As String = nameMatch.Groups(1).Value
            If upperCase Then name = StringUtils.InvariantUCase(name)
            names(name) = name
            nameMatch = nameMatch.NextMatch()
        End While
        Return names
    End Function

    ''' <summary>
    ''' A goto menu entry was clicked: the code item of its GotoItemInfo is looked up in the
    ''' code-behind of the page the menu's page configurator shows (the control the menu was
    ''' opened on, or one of its parents).
    ''' </summary>
    Private Shared Sub GotoMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As ToolStripItem = TryCast(sender, ToolStripItem)
        If item Is Nothing OrElse Not TypeOf item.Tag Is PageConfiguratorControl.GotoItemInfo Then
            Return
        End If
        Dim owner As Control = item.Owner
        Dim menu As ContextMenuStrip = TryCast(item.Owner, ContextMenuStrip)
        If menu IsNot Nothing Then owner = menu.SourceControl
        While owner IsNot Nothing AndAlso Not TypeOf owner Is PageConfiguratorControl
            owner = owner.Parent
        End While
        If owner IsNot Nothing Then
            PageConfiguratorControl.TryOpenGotoTarget(CType(owner, PageConfiguratorControl).PageFilePath, CType(item.Tag, PageConfiguratorControl.GotoItemInfo))
        End If
    End Sub

End Class
End Namespace
