' Stand-in for Compona SyntaxBox's Compona.Windows.Forms.SyntaxBoxControl (with its ActiveView and
' BorderStyle enums): a code view over a WinForms RichTextBox showing a SyntaxDocument, written
' from the program's callers: document binding, read-only, font, go to line (GotoLine, ScrollIntoView),
' clipboard editing, undo and redo,
' find, find next, replace and go to line dialogs, keyboard actions and a line-number gutter. No syntax colouring.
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
        Private _lastFind As String
        ' The undo buffer: the text before each edit, and the edits taken back.
        Private ReadOnly _undo As New Stack(Of String)()
        ''' <summary>
        ''' The undo and redo stacks grow without limit, and each entry is a full copy of the text.
        ''' The document's MaxUndoBufferSize is never read here, unlike SyntaxBox, where that
        ''' property caps the undo buffer.
        ''' </summary>
        Private ReadOnly _redo As New Stack(Of String)()
        Private _lastText As String = ""
        Private _restoring As Boolean
        Private _lastMatchCase As Boolean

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
                Return _undo.Count > 0
            End Get
        End Property

        Public ReadOnly Property CanRedo() As Boolean
            Get
                Return _redo.Count > 0
            End Get
        End Property

        ''' <summary>Takes the last edit back: the text as it was before it.</summary>
        Public Sub Undo()
            If _undo.Count = 0 Then Return
            _redo.Push(Editor.Text)
            RestoreText(_undo.Pop())
        End Sub

        ''' <summary>Does the last edit taken back by Undo again.</summary>
        Public Sub Redo()
            If _redo.Count = 0 Then Return
            _undo.Push(Editor.Text)
            RestoreText(_redo.Pop())
        End Sub

        Private Sub RestoreText(ByVal text As String)
            Dim caret As Integer = Editor.SelectionStart
            _restoring = True
            Try
                Editor.Text = text
                Editor.SelectionStart = Math.Min(caret, Editor.TextLength)
            Finally
                _restoring = False
            End Try
            _lastText = text
            If _document IsNot Nothing Then _document.SetTextFromEditor(text)
        End Sub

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
            Dim dialog As New FindDialog(Me, False)
            dialog.Show(FindForm())
        End Sub

        ''' <summary>Opens the find dialog with its replace box over this control.</summary>
        Public Sub ShowReplace()
            Dim dialog As New FindDialog(Me, True)
            dialog.Show(FindForm())
        End Sub

        ''' <summary>Finds the text last searched for again, after the selection.</summary>
        Public Overloads Sub FindNext()
            If Not FindNext(_lastFind, _lastMatchCase) AndAlso Not String.IsNullOrEmpty(_lastFind) Then
                MessageBox.Show(FindForm(), "'" & _lastFind & "' was not found.", "Find")
            End If
        End Sub

        ''' <summary>Asks for a line number and puts the caret on that line.</summary>
        Public Sub ShowGotoLine()
            Dim lineCount As Integer = Math.Max(1, Editor.Lines.Length)
            Dim answer As String = Microsoft.VisualBasic.Interaction.InputBox("Line number (1 - " & lineCount & "):", "Go To Line", CStr(Editor.GetLineFromCharIndex(Editor.SelectionStart) + 1))
            Dim line As Integer
            If Integer.TryParse(answer, line) AndAlso line >= 1 Then
                GotoLine(line - 1)
                Editor.ScrollToCaret()
                Editor.Focus()
            End If
        End Sub

        ''' <summary>Selects the next match of text after the selection, wrapping to the top once.
        ''' Returns False when the text does not occur.</summary>
        Friend Overloads Function FindNext(ByVal text As String, ByVal matchCase As Boolean) As Boolean
            _lastFind = text
            _lastMatchCase = matchCase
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
                _lastText = Editor.Text
                _undo.Clear()
                _redo.Clear()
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
            If Not _showingDocument AndAlso Not _restoring AndAlso Editor.Text <> _lastText Then
                _undo.Push(_lastText)
                _redo.Clear()
                _lastText = Editor.Text
            End If
            _gutter.Invalidate()
        End Sub

        Private Sub Editor_VScroll(ByVal sender As Object, ByVal e As EventArgs) Handles Editor.VScroll
            _gutter.Invalidate()
        End Sub

        ' Draws the number of each visible line beside it.
        Private Sub Gutter_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _gutter.Paint
            ' Only line numbers are painted. ShowGutterMargin only keeps the panel visible as an
            ' empty strip, whereas SyntaxBox draws bookmark marks in its gutter margin.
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

    ' The small modeless find box that ShowFind opens; ShowReplace opens it with a replace box.
    Friend Class FindDialog
        Inherits Form

        Private ReadOnly _owner As SyntaxBoxControl
        Friend ReadOnly SearchText As New TextBox()
        Friend ReadOnly ReplaceText As New TextBox()
        Friend ReadOnly MatchCase As New CheckBox()
        Private WithEvents _findNext As New Button()
        Private WithEvents _replace As New Button()
        Private WithEvents _replaceAll As New Button()

        Friend Sub New(ByVal owner As SyntaxBoxControl, ByVal withReplace As Boolean)
            _owner = owner
            Text = If(withReplace, "Replace", "Find")
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            ClientSize = New Size(320, If(withReplace, 92, 64))
            StartPosition = FormStartPosition.CenterParent
            SearchText.SetBounds(8, 8, 220, 20)
            MatchCase.Text = "Match case"
            MatchCase.SetBounds(8, If(withReplace, 64, 36), 120, 20)
            _findNext.Text = "Find Next"
            _findNext.SetBounds(236, 6, 76, 24)
            Controls.AddRange(New Control() {SearchText, MatchCase, _findNext})
            If withReplace Then
                ReplaceText.SetBounds(8, 36, 220, 20)
                _replace.Text = "Replace"
                _replace.SetBounds(236, 34, 76, 24)
                _replaceAll.Text = "Replace All"
                _replaceAll.SetBounds(236, 62, 76, 24)
                Controls.AddRange(New Control() {ReplaceText, _replace, _replaceAll})
            End If
            AcceptButton = _findNext
            SearchText.Text = owner.Editor.SelectedText
        End Sub

        ' Closed, the box hands the keyboard back to the code it searched.
        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            MyBase.OnFormClosed(e)
            _owner.Editor.Focus()
        End Sub

        Private Sub FindNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _findNext.Click
            If Not _owner.FindNext(SearchText.Text, MatchCase.Checked) Then
                MessageBox.Show(Me, "'" & SearchText.Text & "' was not found.", Text)
            End If
        End Sub

        ' Replaces the selection when it is the text searched for, then finds the next one.
        Private Sub Replace_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _replace.Click
            Dim comparison As StringComparison = If(MatchCase.Checked, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            If String.Equals(_owner.Editor.SelectedText, SearchText.Text, comparison) AndAlso SearchText.Text <> "" Then
                _owner.Editor.SelectedText = ReplaceText.Text
            End If
            FindNext_Click(sender, e)
        End Sub

        ' Replaces every occurrence from the top down, each once.
        Private Sub ReplaceAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _replaceAll.Click
            Dim options As RichTextBoxFinds = If(MatchCase.Checked, RichTextBoxFinds.MatchCase, RichTextBoxFinds.None)
            Dim count As Integer = 0
            Dim start As Integer = 0
            Dim found As Integer = -1
            Do While SearchText.Text <> "" AndAlso start < _owner.Editor.TextLength
                found = _owner.Editor.Find(SearchText.Text, start, options)
                If found < 0 Then Exit Do
                _owner.Editor.Select(found, SearchText.Text.Length)
                _owner.Editor.SelectedText = ReplaceText.Text
                start = found + ReplaceText.Text.Length
                count += 1
            Loop
            MessageBox.Show(Me, count & " occurrence(s) replaced.", Text)
        End Sub
    End Class

End Namespace
