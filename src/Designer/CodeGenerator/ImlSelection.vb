' A CheckBox component whose rendering is entirely the base ImlComponent rendering.
Namespace Designer.CodeGenerator

Public Class ImlSelection
    Inherits ImlComponent
    Public Sub New()
        MyBase.New()
        BaseClassType = "CheckBox"
    End Sub

    Protected Overrides Sub RenderPrimaryTag()
        MyBase.RenderPrimaryTag()
    End Sub

End Class

End Namespace
