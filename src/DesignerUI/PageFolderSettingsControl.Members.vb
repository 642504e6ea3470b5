Namespace DesignerUI
Partial Class PageFolderSettingsControl

    ''' <summary>
    ''' Gives the page name the extension of the chosen page type: .aspx for a page, .ascx for a
    ''' user control. A name without either extension gets one appended; an empty name stays empty.
    ''' </summary>
    Private Sub AspxRadioField_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AspxRadioField.CheckedChanged
        Dim name As String = PageNameBoxField.Text.Trim()
        If name.EndsWith(".aspx", StringComparison.InvariantCultureIgnoreCase) OrElse name.EndsWith(".ascx", StringComparison.InvariantCultureIgnoreCase) Then
            name = name.Substring(0, name.Length - 5)
        End If
        If name = "" Then Return
        PageNameBoxField.Text = name & If(AspxRadioField.Checked, ".aspx", ".ascx")
    End Sub

End Class
End Namespace
