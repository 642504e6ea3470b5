' Sets the generator's control type to "Label"; everything else is inherited.
Imports GalvaVik.Designer
Imports BaseClasses.Utils

Namespace Designer.CodeGenerator

Class LabelControlWriter
    Inherits ControlGenerator

    Friend Sub New()
        MyBase.New()
        m_Type = "Label"
    End Sub

End Class
End Namespace
