Imports GalvaVik.Designer

Namespace DesignerUI.Editing
Partial Class MigrationHelpers

    ''' <summary>
    ''' The settings a panel file name gives its panel: the file (name plus ".xml"), the XSL
    ''' template (the name without spaces, as "Show Table" gives ShowTable) and the regular style.
    ''' A blank name changes nothing.
    ''' </summary>
    Friend Shared Sub SetPanelControlSettings(ByVal fileName As String, ByVal panel As PanelControl)
        If panel Is Nothing OrElse fileName Is Nothing OrElse fileName.Trim() = "" Then
            Return
        End If
        panel.PanelPath = fileName & ".xml"
        panel.XSLTemplateName = fileName.Replace(" ", "")
        panel.PanelStyle = "Regular"
    End Sub

End Class
End Namespace
