' Hosts an embedded browser control and raises its own Navigating event with the sender and
' arguments of the control's Navigating event, while the control's Navigated event is wired in the
' constructor to AxWebBrowser2_Navigated.
Namespace DesignerUI
Partial Friend Class BrowserPanel

    Friend Delegate Sub NavigatedHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs)
    Friend Delegate Sub NavigatingHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)

    Friend Event Navigated As NavigatedHandler
    Friend Event Navigating As NavigatingHandler

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
        AddHandler AxWebBrowser2.Navigated, AddressOf AxWebBrowser2_Navigated
    End Sub

    ''' <summary>
    ''' Gives True on every call and reads no state.
    ''' </summary>
    Friend Function AllowNavigation() As Boolean
        Return True
    End Function

    Private Sub AxWebBrowser2_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles AxWebBrowser2.Navigating
        RaiseEvent Navigating(sender, e)
    End Sub

End Class
End Namespace
