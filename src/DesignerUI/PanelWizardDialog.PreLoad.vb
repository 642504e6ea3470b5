Imports GalvaVik.Designer

Namespace DesignerUI

  Partial Friend Class PanelWizardDialog

    ''' <summary>
    ''' Goes once through what the dialog does when it first opens on the layout of the node (its
    ''' NodeDesc): reading the layout's component definition (bindings), as the binder does, so the
    ''' code and types that read it are loaded before the user opens the wizard. A definition given
    ''' is not read again. The dialog has one set of steps and no tabs, so startTab chooses nothing more.
    ''' </summary>
    Friend Sub PreLoad(ByVal node As TypedTreeNode, ByVal definition As ComponentDefinitions.ComponentDefinition, ByVal startTab As DesignerStartup.StartingTab)
      If IsNothing(definition) Then
        definition = PagePropertiesPageUtils.GetComponentDefinition(node.NodeDesc)
      End If
    End Sub

  End Class

End Namespace
