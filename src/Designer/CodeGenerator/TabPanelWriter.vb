' Renders a tab panel as opening tag, content and closing tag. A search-filter row is added after
' the content only when the control is a container whose ControlType is "SEARCHFILTER".
Imports GalvaVik.Designer
Imports GalvaVik.Designer.CodeGenerator
Imports BaseClasses.Utils
Imports BaseClasses.Utils.StringUtils
Namespace Designer.CodeGenerator
Class TabPanelWriter
    Inherits ControlGenerator

    Friend Sub New()
        MyBase.New()
        m_Type = "TabPanel"
    End Sub

    Friend Overrides Sub Render(ByVal writer As BaseClasses.Web.AspxTextWriter)
        aspxWriter = writer
        WriteOpeningTag()
        If Not IsContainer() Then
            WriteContent()
        Else
            WriteContent()
            ' The comparison is exact and case-sensitive, so only "SEARCHFILTER" in upper case
            ' adds the row.
            If ControlType = "SEARCHFILTER" Then
                GenerateSearchFilterRow()
            End If
        End If
        WriteClosingTag()

    End Sub


End Class
End Namespace
