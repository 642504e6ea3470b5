Namespace DesignerUI.Editing
    ''' <summary>A host of the template editor, which resolves a record panel against the page.</summary>
    Friend Interface IEditorHost
        Function ResolveRecord(ByVal record As QueryPanel) As QueryPanel
    End Interface

    ''' <summary>An editor of a page's panels (the HTML editor); the panel wizard works on one.</summary>
    Friend Interface EditorBase
        Function GetRecord(ByVal record As QueryPanel) As QueryPanel
    End Interface
End Namespace
