' Emits an asp Label, relying entirely on the base generator's rendering.
Namespace Designer.CodeGenerator

    Friend Class LabelRenderer
        Inherits ControlGenerator

        Friend Sub New()
            Me.mHtmlControl = "Label"
        End Sub

        Protected Overrides Sub Render()
            MyBase.Render()
        End Sub

    End Class


End Namespace
