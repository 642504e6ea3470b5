' Stand-in for Compona SyntaxBox's Compona.Windows.Forms.SyntaxBoxControl (with its ActiveView and
' BorderStyle enums): a code view over a WinForms RichTextBox showing a SyntaxDocument, written
' from the program's callers: document binding, read-only, font, go to line (GotoLine, ScrollIntoView),
' clipboard editing and undo state,
' a find dialog (ShowFind), keyboard actions and a line-number gutter. No syntax colouring.
Imports Compona.SourceCode
Imports Compona.Windows.Forms.SyntaxBox

Namespace Compona.Windows.Forms

    Public Enum ActiveView
        TopLeft
        TopRight
        BottomLeft
        BottomRight
    End Enum

    Public Enum BorderStyle
        None
        FixedSingle
    End Enum

    Public Class SyntaxBoxControl
        Inherits UserControl

        Friend WithEvents Editor As New EditViewControl()
        Private WithEvents _gutter As New Panel()
        Private WithEvents _document As SyntaxDocument
        Private ReadOnly _keyboardActions As New KeyboardActionList()
        Private _borderStyle As BorderStyle = BorderStyle.FixedSingle
        Private _showLineNumbers As Boolean = True
        Private _showGutterMargin As Boolean = True
        Private _showingDocument As Boolean

        ' Designer-set view settings this stand-in keeps without drawing them.
        Public Property ActiveView As ActiveView = ActiveView.BottomRight
        Public Property AutoListPosition As Point
        Public Property AutoListSelectedText As String
        Public Property AutoListVisible As Boolean
        Public Property CopyAsRTF As Boolean
        Public Property InfoTipCount As Integer
        Public Property InfoTipPosition As Point
        Public Property InfoTipSelectedIndex As Integer
        Public Property InfoTipVisible As Boolean
        Public Property LockCursorUpdate As Boolean
        Public Property ShowScopeIndicator As Boolean
        Public Property SmoothScroll As Boolean
        Public Property SplitView As Boolean
        Public Property SplitviewH As Integer
        Public Property SplitviewV As Integer
        Public Property TabGuideColor As Color
        Public Property WhitespaceColor As Color

        Public Sub New()
            MyBase.New()
            Editor.Dock = DockStyle.Fill
            Editor.WordWrap = False
            Editor.AcceptsTab = True
            Editor.HideSelection = False
            Editor.DetectUrls = False
            Editor.Font = New Font("Courier New", 10.0!)
            _gutter.Dock = DockStyle.Left
            _gutter.Width = 40
            _gutter.BackColor = SystemColors.Control
            Controls.Add(Editor)
            Controls.Add(_gutter)
        End Sub

        Public Property Document() As SyntaxDocument
            Get
                Return _document
            End Get
            Set(ByVal value As SyntaxDocument)
                _document = value
                ShowDocument()
            End Set
        End Property

        Public Property [ReadOnly]() As Boolean
            Get
                Return Editor.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                Editor.ReadOnly = value
            End Set
        End Property

        Public Property FontName() As String
            Get
                Return Editor.Font.Name
            End Get
            Set(ByVal value As String)
                Editor.Font = New Font(value, Editor.Font.Size)
                _gutter.Invalidate()
            End Set
        End Property

        Public Shadows Property BorderStyle() As BorderStyle
            Get
                Return _borderStyle
            End Get
            Set(ByVal value As BorderStyle)
                _borderStyle = value
                Editor.BorderStyle = If(value = BorderStyle.None, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        Public Property ShowLineNumbers() As Boolean
            Get
                Return _showLineNumbers
            End Get
            Set(ByVal value As Boolean)
                _showLineNumbers = value
                _gutter.Visible = _showLineNumbers OrElse _showGutterMargin
                _gutter.Invalidate()
            End Set
        End Property

        Public Property ShowGutterMargin() As Boolean
            Get
                Return _showGutterMargin
            End Get
            Set(ByVal value As Boolean)
                _showGutterMargin = value
                _gutter.Visible = _showLineNumbers OrElse _showGutterMargin
            End Set
        End Property

        Public ReadOnly Property KeyboardActions() As KeyboardActionList
            Get
                Return _keyboardActions
            End Get
        End Property

        ''' <summary>Puts the caret at the start of the given zero-based line and scrolls to it.</summary>
        Public Sub ScrollIntoView(ByVal rowIndex As Integer)
            If Editor.Lines.Length = 0 Then Return
            Dim line As Integer = Math.Max(0, Math.Min(rowIndex, Editor.Lines.Length - 1))
            Editor.SelectionStart = Editor.GetFirstCharIndexFromLine(line)
            Editor.SelectionLength = 0
            Editor.ScrollToCaret()
            _gutter.Invalidate()
        End Sub

        ''' <summary>Puts the caret at the start of the given zero-based line.</summary>
        Public Sub GotoLine(ByVal rowIndex As Integer)
            If Editor.Lines.Length = 0 Then Return
            Dim line As Integer = Math.Max(0, Math.Min(rowIndex, Editor.Lines.Length - 1))
            Editor.SelectionStart = Editor.GetFirstCharIndexFromLine(line)
            Editor.SelectionLength = 0
            _gutter.Invalidate()
        End Sub

        ' Clipboard editing of the text view: copying needs a selection, cutting and pasting
        ' also an editable view, pasting text on the clipboard.
        Public ReadOnly Property CanCopy() As Boolean
            Get
                Return Editor.SelectionLength > 0
            End Get
        End Property

        Public ReadOnly Property CanPaste() As Boolean
            Get
                Return Not Editor.ReadOnly AndAlso Clipboard.ContainsText()
            End Get
        End Property

        Public ReadOnly Property CanUndo() As Boolean
            Get
                Return Editor.CanUndo
            End Get
        End Property

        Public ReadOnly Property CanRedo() As Boolean
            Get
                Return Editor.CanRedo
            End Get
        End Property

        Public Sub Copy()
            If Editor.SelectionLength = 0 Then Return
            If CopyAsRTF Then
                Clipboard.SetText(Editor.SelectedRtf, TextDataFormat.Rtf)
            Else
                Clipboard.SetText(Editor.SelectedText)
            End If
        End Sub

        Public Sub Cut()
            If Editor.SelectionLength = 0 OrElse Editor.ReadOnly Then Return
            Copy()
            Editor.SelectedText = ""
        End Sub

        Public Sub Paste()
            If Not CanPaste Then Return
            Editor.SelectedText = Clipboard.GetText()
        End Sub

        ''' <summary>Opens the find dialog over this control.</summary>
        Public Sub ShowFind()
            Dim dialog As New FindDialog(Me)
            dialog.Show(FindForm())
        End Sub

        ''' <summary>Selects the next match of text after the selection, wrapping to the top once.
        ''' Returns False when the text does not occur.</summary>
        Friend Function FindNext(ByVal text As String, ByVal matchCase As Boolean) As Boolean
            If String.IsNullOrEmpty(text) Then Return False
            Dim options As RichTextBoxFinds = If(matchCase, RichTextBoxFinds.MatchCase, RichTextBoxFinds.None)
            Dim start As Integer = Editor.SelectionStart + Editor.SelectionLength
            Dim found As Integer = -1
            If start < Editor.TextLength Then found = Editor.Find(text, start, options)
            If found < 0 Then found = Editor.Find(text, 0, options)
            If found < 0 Then Return False
            Editor.Select(found, text.Length)
            Editor.ScrollToCaret()
            Return True
        End Function

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            Dim action As KeyboardAction = _keyboardActions.Find(keyData)
            If action IsNot Nothing AndAlso (action.AllowReadOnly OrElse Not Me.ReadOnly) Then
                action.Action.Invoke()
                Return True
            End If
            If keyData = (Keys.Control Or Keys.C) AndAlso Editor.SelectionLength > 0 Then
                If CopyAsRTF Then
                    Clipboard.SetText(Editor.SelectedRtf, TextDataFormat.Rtf)
                Else
                    Clipboard.SetText(Editor.SelectedText)
                End If
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Private Sub ShowDocument()
            _showingDocument = True
            Try
                Editor.Text = If(_document Is Nothing, "", _document.Text)
            Finally
                _showingDocument = False
            End Try
            _gutter.Invalidate()
        End Sub

        Private Sub Document_Change(ByVal sender As Object, ByVal e As EventArgs) Handles _document.Change
            ShowDocument()
        End Sub

        Private Sub Editor_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Editor.TextChanged
            If Not _showingDocument AndAlso _document IsNot Nothing Then
                _document.SetTextFromEditor(Editor.Text)
            End If
            _gutter.Invalidate()
        End Sub

        Private Sub Editor_VScroll(ByVal sender As Object, ByVal e As EventArgs) Handles Editor.VScroll
            _gutter.Invalidate()
        End Sub

        ' Draws the number of each visible line beside it.
        Private Sub Gutter_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _gutter.Paint
            If Not _showLineNumbers OrElse Editor.TextLength = 0 Then Return
            Dim first As Integer = Editor.GetLineFromCharIndex(Editor.GetCharIndexFromPosition(New Point(1, 1)))
            Dim last As Integer = Editor.GetLineFromCharIndex(Editor.GetCharIndexFromPosition(New Point(1, Editor.ClientSize.Height - 1)))
            Using brush As New SolidBrush(SystemColors.GrayText)
                For line As Integer = first To last
                    Dim y As Integer = Editor.GetPositionFromCharIndex(Editor.GetFirstCharIndexFromLine(line)).Y
                    e.Graphics.DrawString((line + 1).ToString(), Editor.Font, brush, 2, y)
                Next
            End Using
        End Sub

    End Class

    ' The small modeless find box that ShowFind opens.
    Friend Class FindDialog
        Inherits Form

        Private ReadOnly _owner As SyntaxBoxControl
        Friend ReadOnly SearchText As New TextBox()
        Friend ReadOnly MatchCase As New CheckBox()
        Private WithEvents _findNext As New Button()

        Friend Sub New(ByVal owner As SyntaxBoxControl)
            _owner = owner
            Text = "Find"
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            ClientSize = New Size(320, 64)
            StartPosition = FormStartPosition.CenterParent
            SearchText.SetBounds(8, 8, 220, 20)
            MatchCase.Text = "Match case"
            MatchCase.SetBounds(8, 36, 120, 20)
            _findNext.Text = "Find Next"
            _findNext.SetBounds(236, 6, 76, 24)
            Controls.AddRange(New Control() {SearchText, MatchCase, _findNext})
            AcceptButton = _findNext
            SearchText.Text = owner.Editor.SelectedText
        End Sub

        Private Sub FindNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _findNext.Click
            If Not _owner.FindNext(SearchText.Text, MatchCase.Checked) Then
                MessageBox.Show(Me, "'" & SearchText.Text & "' was not found.", Text)
            End If
        End Sub
    End Class

End Namespace
