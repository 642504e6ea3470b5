Namespace DesignerUI
Partial Friend Class AddPanelSelectionStep

    ''' <summary>
    ''' Shows or hides the tree panel of page definitions, and its splitter with it.
    ''' </summary>
    Friend Sub ToggleTreePanel()
        TreePanelControl.Visible = Not TreePanelControl.Visible
        SplitterControl.Visible = TreePanelControl.Visible
    End Sub

End Class
End Namespace
