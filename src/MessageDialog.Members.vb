Partial Friend Class MessageDialog

    ''' <summary>
    ''' Opens the link's target: its LinkData, or the link text when no LinkData is set.
    ''' </summary>
    Private Sub MessageLink_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
        Dim target As String = CStr(e.Link.LinkData)
        If target Is Nothing OrElse target = "" Then target = _messageLink.Text
        DesignerUI.WebBrowserUtils.Browse(target)
    End Sub

End Class
