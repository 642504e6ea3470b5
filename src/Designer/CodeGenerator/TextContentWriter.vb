' Writes only the control's Text property, after DesignerUtilities.ChooseArticle, with empty
' opening and closing tags so no markup surrounds it. Without a Text property nothing is written.
Imports GalvaVik.Designer
Imports GalvaVik.Designer.CodeGenerator
Imports BaseClasses.Utils
Imports BaseClasses.Utils.StringUtils
Namespace Designer.CodeGenerator
Class TextContentWriter
    Inherits ControlGenerator

    Friend Sub New()
        m_Type = Nothing
    End Sub

    Protected Overrides Sub WriteContent()
        If (m_PropertyTable.IsPropertyExists("Text", True)) Then
            Dim strValue As String = DesignerUtilities.ChooseArticle(m_PropertyTable.GetProperty("Text", True), False)
            aspxWriter.Write(strValue)
        End If

    End Sub

    Protected Overrides Sub WriteOpeningTag()
    End Sub

    Protected Overrides Sub WriteClosingTag()
    End Sub

End Class
End Namespace
