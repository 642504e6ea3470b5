' A panel component whose code-in-front creation and tag rendering are overridden with empty
' bodies, so it produces neither.
Namespace Designer.CodeGenerator

Public Class ImlUnboundPanelComponent
    Inherits ImlBasePanelComponent

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Sub CreateCodeInFront(ByVal messages As System.Collections.IList, ByVal messageDelegate As SectionHandler)
    End Sub


    Public Overrides Sub RenderTags(ByVal writer As BaseClasses.Web.AspxTextWriter)
    End Sub

End Class

End Namespace
