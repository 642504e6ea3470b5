' Overrides validation and rendering with empty bodies, so this generator writes no markup and
' adds no validation messages.
Namespace Designer.CodeGenerator
Friend Class EmptyControlWriter
    Inherits ComponentCodeGenerator

    Protected Overrides Sub ValidateMessages(ByVal messages As IList, ByVal messageDelegate As MessageHandler, ByVal incrementDelegate As GenerationUtilities.ProgressIncrementHandler)
    End Sub

    Friend Overrides Sub Render(ByVal writer As BaseClasses.Web.AspxTextWriter)
    End Sub

End Class
End Namespace
