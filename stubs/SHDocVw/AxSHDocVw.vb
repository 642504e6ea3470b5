' Stand-in for the AxSHDocVw ActiveX wrapper of the Internet Explorer browser (AxWebBrowser and its
' DocumentComplete event), over the WinForms WebBrowser (Mono hosts no ActiveX): Navigate, ExecWB
' and the control members are the WebBrowser's; DocumentComplete is raised when a document has loaded.
Namespace AxSHDocVw

    Public Class DWebBrowserEvents2_DocumentCompleteEvent
        Public pDisp As Object
        Public uRL As Object

        Public Sub New(ByVal pDisp As Object, ByVal uRL As Object)
            Me.pDisp = pDisp
            Me.uRL = uRL
        End Sub
    End Class

    Public Delegate Sub DWebBrowserEvents2_DocumentCompleteEventHandler(ByVal sender As Object, ByVal e As DWebBrowserEvents2_DocumentCompleteEvent)

    Public Class AxWebBrowser
        Inherits SHDocVw.WebBrowser

        Public Event DocumentComplete As DWebBrowserEvents2_DocumentCompleteEventHandler

        Protected Overrides Sub OnDocumentCompleted(ByVal e As WebBrowserDocumentCompletedEventArgs)
            MyBase.OnDocumentCompleted(e)
            Dim url As String = If(e.Url Is Nothing, "", If(e.Url.IsFile, e.Url.LocalPath, e.Url.ToString()))
            RaiseEvent DocumentComplete(Me, New DWebBrowserEvents2_DocumentCompleteEvent(Me, url))
        End Sub

        ''' <summary>
        ''' The ActiveX control is enabled or disabled as any control (the WinForms WebBrowser
        ''' refuses its own Enabled).
        ''' </summary>
        Public Shadows Property Enabled() As Boolean
            Get
                Return CType(Me, Control).Enabled
            End Get
            Set(ByVal value As Boolean)
                CType(Me, Control).Enabled = value
            End Set
        End Property

    End Class

End Namespace
