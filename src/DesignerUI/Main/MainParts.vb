Namespace DesignerUI.Main

    ' The main window's events and the delegates its worker threads use to raise them on the UI
    ' thread.
    Public Delegate Sub AppExplorerEventHandler()
    Public Delegate Sub BuildStartEventHandler()
    Public Delegate Sub BuildStartCallback()
    Public Delegate Sub BuildCompleteEventHandler(ByVal sender As Object, ByVal args As BuildCompleteEventArg)
    Public Delegate Sub BuildCompleteCallback(ByVal sender As Object, ByVal args As BuildCompleteEventArg)
    Public Delegate Sub CloseStatusDialogEventHandler()
    Public Delegate Sub CloseStatusDialogCallback()
    Public Delegate Sub ProcessingDoneEventHandler(ByVal success As Boolean, ByVal errors As ArrayList)
    Public Delegate Sub AddStatusMessage(ByVal message As String)
    Public Delegate Sub StatusMessageShow()

    ''' <summary>
    ''' Tells the BuildComplete handlers that a build has ended, and whether it succeeded.
    ''' </summary>
    Public Class BuildCompleteEventArg
        Inherits EventArgs

        Private ReadOnly _success As Boolean

        Public Sub New(ByVal success As Boolean)
            _success = success
        End Sub

        Public ReadOnly Property Success() As Boolean
            Get
                Return _success
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The status bar's settings: AutoShowMessageWindow set means the output window is brought up
    ''' as soon as a message is written to it.
    ''' </summary>
    Friend Class StatusBarManager

        Private _autoShowMessageWindow As Boolean

        Friend Property AutoShowMessageWindow() As Boolean
            Get
                Return _autoShowMessageWindow
            End Get
            Set(ByVal value As Boolean)
                _autoShowMessageWindow = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The output pane: a read-only text area that build and status messages are appended to.
    ''' MessageUpdateDone is False while a writer is filling it.
    ''' </summary>
    Friend Class OutputPanel
        Inherits System.Windows.Forms.UserControl

        Private Shared _messageUpdateDone As Boolean = True
        Friend ReadOnly OutputText As New TextBox()

        Friend Sub New()
            OutputText.Multiline = True
            OutputText.ReadOnly = True
            OutputText.ScrollBars = ScrollBars.Both
            OutputText.WordWrap = False
            OutputText.Dock = DockStyle.Fill
            Me.Controls.Add(OutputText)
        End Sub

        Friend Shared Property MessageUpdateDone() As Boolean
            Get
                Return _messageUpdateDone
            End Get
            Set(ByVal value As Boolean)
                _messageUpdateDone = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The search pane: a search box and the list of what it found.
    ''' </summary>
    Friend Class SearchPanel
        Inherits System.Windows.Forms.UserControl

        Friend ReadOnly SearchText As New TextBox()
        Friend ReadOnly Results As New ListBox()

        Friend Sub New()
            SearchText.Dock = DockStyle.Top
            Results.Dock = DockStyle.Fill
            Results.IntegralHeight = False
            Me.Controls.Add(Results)
            Me.Controls.Add(SearchText)
        End Sub

    End Class

    ''' <summary>
    ''' The "see also" pane: links to related topics.
    ''' </summary>
    Friend Class SeeAlsoPanel
        Inherits System.Windows.Forms.UserControl

        Friend ReadOnly Links As New FlowLayoutPanel()

        Friend Sub New()
            Links.Dock = DockStyle.Fill
            Links.FlowDirection = FlowDirection.TopDown
            Links.AutoScroll = True
            Links.WrapContents = False
            Me.Controls.Add(Links)
        End Sub

    End Class

    ''' <summary>
    ''' The pane that holds the application explorer tree.
    ''' </summary>
    Friend Class TreeViewPanel
        Inherits System.Windows.Forms.Panel

    End Class

    ''' <summary>
    ''' The rich text editor of the output and description panes.
    ''' </summary>
    Friend Class RichTextEditor2
        Inherits System.Windows.Forms.RichTextBox

    End Class

    ''' <summary>
    ''' The window that shows a running build: what it is doing, its progress, and a Close button
    ''' that becomes usable once the build is over.
    ''' </summary>
    Friend Class BuildStatusDialog
        Inherits System.Windows.Forms.Form

        Friend ReadOnly StatusLabel As New Label()
        Friend ReadOnly Progress As New ProgressBar()
        Friend ReadOnly CloseButton As New Button()

        Friend Sub New()
            Me.Text = "Build Status"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(380, 100)
            StatusLabel.SetBounds(8, 8, 364, 20)
            Progress.SetBounds(8, 34, 364, 18)
            Progress.Style = ProgressBarStyle.Marquee
            CloseButton.Text = "Close"
            CloseButton.SetBounds(297, 66, 75, 24)
            CloseButton.DialogResult = DialogResult.OK
            CloseButton.Enabled = False
            Me.Controls.AddRange(New Control() {StatusLabel, Progress, CloseButton})
            Me.AcceptButton = CloseButton
        End Sub

    End Class

End Namespace
