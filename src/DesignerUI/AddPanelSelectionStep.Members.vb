Namespace DesignerUI
Partial Friend Class AddPanelSelectionStep

    ''' <summary>
    ''' Shows or hides the tree panel of page definitions, and its splitter with it.
    ''' </summary>
    Friend Sub ToggleTreePanel()
        TreePanelControl.Visible = Not TreePanelControl.Visible
        SplitterControl.Visible = TreePanelControl.Visible
    End Sub

    ''' <summary>The kinds of panel the designer ships (PageDefinitions.xml), under their groups.</summary>
    Private Sub LoadPanelDefinitions()
        Dim dom As New System.Xml.XmlDocument()
        dom.Load(GalvaVik.Designer.SharedUtils.GetDesignerPath("", "PageDefinitions.xml"))
        Dim root As New TreeNode(PageDefinitionsCaption)
        PanelCreationTreeControl.Nodes.Add(root)
        AddPanelDefinitionsToTree(dom.DocumentElement, root)
        PanelCreationTreeControl.ExpandAll()
    End Sub

    ''' <summary>The chosen node is remembered; a definition (not a group) names the panel.</summary>
    Private Sub PanelCreationTreeControl_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        SelectedPageNode = e.Node
        If TypeOf e.Node.Tag Is System.IO.FileInfo Then SelectedPageName = e.Node.Text
    End Sub

    ''' <summary>The wizard goes on only with a kind of panel chosen.</summary>
    Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidateStep(e)
        If IsNothing(SelectedPageNode) OrElse Not TypeOf SelectedPageNode.Tag Is System.IO.FileInfo Then
            GalvaVik.Designer.DesignerUtilities2.ShowMessage(Me, "Add Panel", "Please select the kind of panel to add.")
            e.Cancel = True
        End If
    End Sub

End Class
End Namespace
