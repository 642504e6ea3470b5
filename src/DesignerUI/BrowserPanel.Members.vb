Namespace DesignerUI
Partial Friend Class BrowserPanel

    ''' <summary>
    ''' Re-raises a browser navigation as the panel's own Navigated event, passing the browser's
    ''' sender and arguments through unchanged.
    ''' </summary>
    Private Sub AxWebBrowser2_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs)
        RaiseEvent Navigated(sender, e)
    End Sub

End Class
End Namespace
