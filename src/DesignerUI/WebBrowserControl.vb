Namespace DesignerUI

    ''' <summary>
    ''' The preview pane of the page and menu editors: a header panel over a web browser that shows
    ''' HTML handed to it by UpdateContent. Each content is written to a temporary file that
    ''' CleanupTempFiles removes; the scroll position can be saved before new content comes in and
    ''' is put back once it has loaded.
    ''' </summary>
    Public Class WebBrowserControl
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' Which preview the designer's own context menu belongs to.
        ''' </summary>
        Friend Enum ContextMenuType
            MenuPreview
            StartPagePreview
        End Enum

        Private Shared ReadOnly TempFiles As New List(Of String)
        Private Shared TempFileCount As Integer

        Friend ReadOnly pnlHeader As New Panel()
        Friend WithEvents Browser As New WebBrowser()
        Private _editor As Object
        Private _contextMenuType As ContextMenuType
        Private _savedScroll As Point = Point.Empty
        Private _restoreScroll As Boolean

        Friend Sub New()
            pnlHeader.Dock = DockStyle.Top
            pnlHeader.Height = 24
            Browser.Dock = DockStyle.Fill
            Browser.AllowWebBrowserDrop = False
            Me.Controls.Add(Browser)
            Me.Controls.Add(pnlHeader)
        End Sub

        ''' <summary>
        ''' True where the browser engine library (mshtml.dll) is installed, so the editors can work
        ''' on the live document; elsewhere they render whole pages.
        ''' </summary>
        Friend Shared ReadOnly Property IsMSHTMLDllPresent() As Boolean
            Get
                Try
                    Dim systemDir As String = Environment.SystemDirectory
                    Return Not String.IsNullOrEmpty(systemDir) AndAlso IO.File.Exists(IO.Path.Combine(systemDir, "mshtml.dll"))
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

        ''' <summary>
        ''' The page editor whose page this control previews.
        ''' </summary>
        Friend Property Editor() As Object
            Get
                Return _editor
            End Get
            Set(ByVal value As Object)
                _editor = value
            End Set
        End Property

        ''' <summary>The editor as the page editor (HTMLEditor); Nothing when another editor or none.</summary>
        Friend ReadOnly Property PageEditor() As PageBuilder.HTMLEditor
            Get
                Return TryCast(_editor, PageBuilder.HTMLEditor)
            End Get
        End Property

        Friend Sub Navigate(ByVal url As String)
            Browser.Navigate(url)
        End Sub

        ''' <summary>
        ''' Shows the HTML. With resetScroll the page opens at its top; otherwise at the position
        ''' saved by SaveScrollPosition.
        ''' </summary>
        Friend Sub UpdateContent(ByVal html As String, ByVal resetScroll As Boolean)
            If resetScroll Then ResetScrollPosition()
            _restoreScroll = Not resetScroll
            Dim path As String
            SyncLock TempFiles
                TempFileCount += 1
                path = IO.Path.Combine(IO.Path.GetTempPath(), "GalvaVikPreview_" & Process.GetCurrentProcess().Id.ToString() & "_" & TempFileCount.ToString() & ".htm")
                TempFiles.Add(path)
            End SyncLock
            IO.File.WriteAllText(path, If(html, ""), System.Text.Encoding.UTF8)
            Browser.Navigate(New Uri(path))
        End Sub

        Friend Sub UpdateContent(ByVal html As System.Text.StringBuilder, ByVal resetScroll As Boolean)
            UpdateContent(If(html Is Nothing, "", html.ToString()), resetScroll)
        End Sub

        ''' <summary>
        ''' Deletes the temporary files written by UpdateContent; files still in use stay.
        ''' </summary>
        Friend Shared Sub CleanupTempFiles()
            SyncLock TempFiles
                For Each path As String In TempFiles.ToArray()
                    Try
                        If IO.File.Exists(path) Then IO.File.Delete(path)
                        TempFiles.Remove(path)
                    Catch ex As Exception
                    End Try
                Next
            End SyncLock
        End Sub

        Friend ReadOnly Property ScrollLeft() As Integer
            Get
                Dim body As HtmlElement = DocumentBody()
                Return If(body Is Nothing, 0, body.ScrollLeft)
            End Get
        End Property

        Friend ReadOnly Property ScrollTop() As Integer
            Get
                Dim body As HtmlElement = DocumentBody()
                Return If(body Is Nothing, 0, body.ScrollTop)
            End Get
        End Property

        Friend Sub SaveScrollPosition()
            _savedScroll = New Point(ScrollLeft, ScrollTop)
        End Sub

        Friend Sub ResetScrollPosition()
            _savedScroll = Point.Empty
        End Sub

        ''' <summary>
        ''' The designer shows its own context menu (this control's ContextMenuStrip) over the
        ''' preview instead of the browser's.
        ''' </summary>
        Friend Sub SetContextMenu(ByVal menuType As ContextMenuType)
            _contextMenuType = menuType
            Browser.IsWebBrowserContextMenuEnabled = False
        End Sub

        Friend Sub ShowContextMenu()
            If Me.ContextMenuStrip IsNot Nothing Then
                Me.ContextMenuStrip.Show(Me, Me.PointToClient(Control.MousePosition))
            End If
        End Sub

        Private Function DocumentBody() As HtmlElement
            Try
                If Browser.Document Is Nothing Then Return Nothing
                Return Browser.Document.Body
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Sub Browser_DocumentCompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs) Handles Browser.DocumentCompleted
            If Not _restoreScroll Then Return
            Try
                If Browser.Document IsNot Nothing AndAlso Browser.Document.Window IsNot Nothing Then
                    Browser.Document.Window.ScrollTo(_savedScroll)
                End If
            Catch ex As Exception
            End Try
        End Sub

    End Class

End Namespace

Namespace DesignerUI.Main

    ''' <summary>
    ''' The main window's page preview, whose Editor is the open page's editor.
    ''' </summary>
    Friend Class WebBrowserHostControl
        Inherits DesignerUI.WebBrowserControl
    End Class

End Namespace
