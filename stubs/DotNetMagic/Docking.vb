' Stand-in for Crownwood.DotNetMagic.Docking (DockingManager, Content) of the DotNetMagic library (outside
' library, not served by any registry), on WinForms panels and splitters: each Content is a pane docked to a
' side of the host control, with its title above it and a splitter beside it, that the manager shows or hides.
Namespace Crownwood.DotNetMagic.Docking

    ''' <summary>A control with a title, shown as one docked pane by a DockingManager.</summary>
    Public Class Content

        Private ReadOnly _control As Control
        Private ReadOnly _title As String
        Friend Pane As Panel
        Friend Splitter As Splitter

        Public Sub New(ByVal control As Control, ByVal title As String)
            _control = control
            _title = title
        End Sub

        Public ReadOnly Property Control() As Control
            Get
                Return _control
            End Get
        End Property

        Public ReadOnly Property Title() As String
            Get
                Return _title
            End Get
        End Property

    End Class

    ''' <summary>Docks Contents to the sides of its host control and shows or hides them.</summary>
    Public Class DockingManager

        Private ReadOnly _host As Control
        Private ReadOnly _contents As New List(Of Content)()

        Public Sub New(ByVal host As Control)
            _host = host
        End Sub

        ''' <summary>
        ''' Docks content to a side of the host (Left, Right, Top or Bottom) in a pane of the given width or
        ''' height, with a splitter to resize it, and shows it. Panes added later sit nearer the middle.
        ''' </summary>
        Public Function AddContent(ByVal content As Content, ByVal side As DockStyle, ByVal size As Integer) As Content
            Dim pane As New Panel()
            pane.Dock = side
            If side = DockStyle.Left OrElse side = DockStyle.Right Then pane.Width = size Else pane.Height = size
            Dim title As New Label()
            title.Text = content.Title
            title.Dock = DockStyle.Top
            title.Height = 20
            title.TextAlign = ContentAlignment.MiddleLeft
            title.BackColor = SystemColors.InactiveCaption
            title.ForeColor = SystemColors.InactiveCaptionText
            content.Control.Dock = DockStyle.Fill
            pane.Controls.Add(content.Control)
            pane.Controls.Add(title)
            Dim splitter As New Splitter()
            splitter.Dock = side
            ' A docked control at a lower index is laid out later, nearer the middle: the splitter goes inside
            ' the pane, and both inside the panes and edges that were there before.
            _host.Controls.Add(splitter)
            _host.Controls.Add(pane)
            _host.Controls.SetChildIndex(splitter, 0)
            _host.Controls.SetChildIndex(pane, 1)
            ' Any Fill control must stay at index 0, to be laid out last.
            For Each c As Control In _host.Controls
                If c.Dock = DockStyle.Fill Then
                    _host.Controls.SetChildIndex(c, 0)
                    Exit For
                End If
            Next
            content.Pane = pane
            content.Splitter = splitter
            _contents.Add(content)
            Return content
        End Function

        Public Sub ShowContent(ByVal content As Content)
            SetVisible(content, True)
        End Sub

        Public Sub HideContent(ByVal content As Content)
            SetVisible(content, False)
        End Sub

        Public Sub ShowAllContents()
            For Each c As Content In _contents
                SetVisible(c, True)
            Next
        End Sub

        Public Sub HideAllContents()
            For Each c As Content In _contents
                SetVisible(c, False)
            Next
        End Sub

        Private Shared Sub SetVisible(ByVal content As Content, ByVal visible As Boolean)
            If content Is Nothing OrElse content.Pane Is Nothing Then Return
            content.Pane.Visible = visible
            content.Splitter.Visible = visible
        End Sub

    End Class

End Namespace
