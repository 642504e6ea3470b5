' Renders a plain asp:TextBox by adding the id and runat, then the passthrough attributes minus
' the inherited Exclusions, then the tag.
Namespace Designer.CodeGenerator

Public Class ImlSearchFilter
    Inherits ImlComponent

    Public Sub New()
        MyBase.New()
        BaseClassType = "TextBox"
    End Sub

    Protected Overrides Sub RenderPrimaryTag()
        AddIdAndRunat(controlId)
        ProcessPrimaryTagPassthroughAttributes(Exclusions, Nothing)
        uiWriter.RenderBeginAndEndTags("asp:" & BaseClassType, True)
    End Sub

End Class

End Namespace
