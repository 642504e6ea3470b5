' Writes no tag of its own, only its child tags, and always reports its binding as existing.
Namespace Designer.CodeGenerator

Public Class ImlTemplateComponent
    Inherits ImlComponent

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Sub RenderPrimaryTag()
        RenderChildTags()
    End Sub

    Public Overrides Function IsBindingExisting() As Boolean
        Return True
    End Function

End Class

End Namespace
