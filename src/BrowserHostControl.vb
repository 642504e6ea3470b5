Partial Friend Class BrowserHostControl

    ''' <summary>
    ''' WithEvents lets the SizeChanged and LocationChanged handlers below follow whichever browser
    ''' is assigned through WebBrowserControl.
    ''' </summary>
    Private WithEvents _webBrowserControl As AxSHDocVw.AxWebBrowser

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
        ' Needed for DragEnter and DragDrop to fire.
        Me.AllowDrop = True
    End Sub

    Friend Sub New(ByVal browser As AxSHDocVw.AxWebBrowser)
        Me.New()
        Me.WebBrowserControl = browser
        ' Copies the browser's bounds so this control covers it exactly.
        If Me.WebBrowserControl IsNot Nothing Then
            Me.Size = New Size(Me.WebBrowserControl.Size.Width, Me.WebBrowserControl.Size.Height)
            Me.Location = New Point(Me.WebBrowserControl.Location.X, Me.WebBrowserControl.Location.Y)
        End If
    End Sub

    Friend Property WebBrowserControl() As AxSHDocVw.AxWebBrowser
        Get
            Return _webBrowserControl
        End Get
        Set(ByVal value As AxSHDocVw.AxWebBrowser)
            _webBrowserControl = value
        End Set
    End Property

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            ' The base parameters are read first so existing styles survive, and one extended
            ' style bit is added.
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or &H20
            Return cp
        End Get
    End Property

    Protected Sub InvalidateParent()
        ' Location is in parent coordinates, so the rectangle is the area this control covers;
        ' True also invalidates the parent's child controls there.
        If Me.Parent Is Nothing Then
            Return
        End If
        Dim rc As New Rectangle(Me.Location, Me.Size)
        Me.Parent.Invalidate(rc, True)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pea As System.Windows.Forms.PaintEventArgs)
    End Sub

    Friend Event ContentDropped(ByVal sender As Object, ByVal nda As LocatedTextEventArgs)

    Private Sub BrowserHostControl_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Offers Copy for every drag, whatever format the data has.
        e.Effect = System.Windows.Forms.DragDropEffects.Copy
    End Sub

    Private Sub BrowserHostControl_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        ' e.X and e.Y are screen coordinates, so they are converted and listeners get a point
        ' relative to this control.
        Dim pt As Point = Me.PointToClient(New Point(e.X, e.Y))
        Dim droppedText As String = CStr(e.Data.GetData(System.Windows.Forms.DataFormats.Text))
        ' The control is sent behind its siblings before listeners run, so the hosted browser is
        ' on top again.
        Me.SendToBack()
        Me.OnContentDropped(pt.X, pt.Y, droppedText)
    End Sub

    Private Sub BrowserHostControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Moving without the left button held also sends the control back, while a left-button
        ' drag keeps it in front.
        If e.Button <> System.Windows.Forms.MouseButtons.Left Then
            Me.SendToBack()
        End If
    End Sub

    ''' <summary>
    ''' Overridable so a subclass can change how a drop is reported; Me is passed as sender.
    ''' </summary>
    Friend Overridable Sub OnContentDropped(ByVal xPos As Integer, ByVal yPos As Integer, ByVal droppedText As String)
        Dim args As New LocatedTextEventArgs(xPos, yPos, droppedText)
        RaiseEvent ContentDropped(Me, args)
    End Sub

    Private Sub BrowserHostControl_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DragLeave
    End Sub

    ''' <summary>
    ''' Both handlers keep this control aligned with the browser as it is resized or moved.
    ''' </summary>
    Private Sub WebBrowserControl_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _webBrowserControl.SizeChanged
        Me.Size = New Size(Me.WebBrowserControl.Size.Width, Me.WebBrowserControl.Size.Height)
    End Sub

    Private Sub WebBrowserControl_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _webBrowserControl.LocationChanged
        Me.Location = New Point(Me.WebBrowserControl.Location.X, Me.WebBrowserControl.Location.Y)
    End Sub

End Class
