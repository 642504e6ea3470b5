Imports GalvaVik.Designer
Imports GalvaVik.Designer.CodeGenerator
Imports BaseClasses.Utils
Imports BaseClasses.Utils.StringUtils
Namespace Designer.CodeGenerator
''' <summary>
''' Uses the base generator output unchanged for the "TextBox" control type.
''' </summary>
Class TextBoxWriter
    Inherits ControlGenerator

    Friend Sub New()
        'hardcoded types need to be added here
        m_Type = "TextBox"
    End Sub

End Class
End Namespace
