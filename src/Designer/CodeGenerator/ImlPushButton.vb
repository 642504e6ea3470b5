' Renders an asp:Button and sets its CommandName to "Redirect" unless the layout gives one,
' leaving the rest of the rendering to the base class.
Namespace Designer.CodeGenerator

Public Class ImlPushButton
    Inherits ImlComponent

    Public Sub New()
        MyBase.New()
        BaseClassType = "Button"
    End Sub

    Protected Overrides Sub RenderPrimaryTag()
        If Not cdfAttributes.IsPassthroughAttributePresent("CommandName", True) Then
            uiWriter.AddAttribute("CommandName", "Redirect", False)
        End If
        MyBase.RenderPrimaryTag()
    End Sub

End Class


End Namespace
