' Renders an asp:Label with its id, its runat and every passthrough attribute not in the inherited
' Exclusions.
Namespace Designer.CodeGenerator

Public Class ImlTableStatistic
    Inherits ImlComponent

    Public Sub New()
        MyBase.New()
        BaseClassType = "Label"
    End Sub

    Protected Overrides Sub RenderPrimaryTag()
        AddIdAndRunat(controlId)
        ProcessPrimaryTagPassthroughAttributes(Exclusions, Nothing)
        uiWriter.RenderBeginAndEndTags("asp:" & BaseClassType, True)
    End Sub


End Class

End Namespace
