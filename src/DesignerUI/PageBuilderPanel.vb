Namespace DesignerUI

    ''' <summary>
    ''' The page builder's source panel: the layout source of the item selected in the layout editor
    ''' (ItemID), in a syntax box. The panel is dirty while its text differs from the text it was
    ''' given (OriginalText).
    ''' </summary>
    Public Class PageBuilderPanel
        Inherits System.Windows.Forms.UserControl

        Friend WithEvents SyntaxBoxControl1 As New Compona.Windows.Forms.SyntaxBoxControl
        Private ReadOnly _document As New Compona.SourceCode.SyntaxDocument

        ''' <summary>The id of the layout item whose source is shown.</summary>
        Public ItemID As String
        ''' <summary>The source as it was given, before the user's edits.</summary>
        Public OriginalText As String = ""

        ''' <summary>The panels made and not yet disposed.</summary>
        Private Shared ReadOnly _openPanels As New ArrayList

        Public Sub New()
            MyBase.New()
            SyntaxBoxControl1.Dock = DockStyle.Fill
            SyntaxBoxControl1.Document = _document
            Me.Controls.Add(SyntaxBoxControl1)
            _openPanels.Add(Me)
            AddHandler _document.ModifiedChanged, AddressOf OnDocumentModifiedChanged
        End Sub

        ''' <summary>
        ''' An edit of the source is an unsaved change of the page being designed: File > Save
        ''' takes it into the page.
        ''' </summary>
        Private Sub OnDocumentModifiedChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Not _document.Modified OrElse Main.MainForm.Instance Is Nothing Then
                Return
            End If
            Dim editor As PageBuilder.HTMLEditor = Main.MainForm.Instance.objWebBrowserControl.PageEditor
            If editor IsNot Nothing Then
                editor.UnsavedSnippetChanges = True
                ContextManager.SaveContext = ContextManager.SaveState.FileEditInProgress
            End If
        End Sub

        ''' <summary>The static cleanup the main window runs when it is disposed: disposes every panel still open.</summary>
        Friend Shared Sub DisposeOpenPanels()
            For Each panel As PageBuilderPanel In _openPanels.ToArray()
                panel.Dispose()
            Next
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            _openPanels.Remove(Me)
            If disposing Then _document.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Public Property SourceText() As String
            Get
                Return _document.Text
            End Get
            Set(ByVal value As String)
                _document.Text = value
                ' The next edit of this source is a change again.
                _document.Modified = False
            End Set
        End Property

        Public ReadOnly Property ItemIsDirty() As Boolean
            Get
                Return SourceText <> OriginalText
            End Get
        End Property

        ''' <summary>
        ''' Takes the edited source as the item's source: the page editor puts it in the page in
        ''' place of the item, and the panel is no longer dirty.
        ''' </summary>
        Public Sub SaveSyntaxBoxContents()
            Dim edited As Boolean = ItemIsDirty
            ' Set first: the editor shows the item anew, which saves a dirty panel again.
            OriginalText = SourceText
            If Not edited OrElse Main.MainForm.Instance Is Nothing OrElse String.IsNullOrEmpty(ItemID) Then
                Return
            End If
            Dim editor As PageBuilder.HTMLEditor = Main.MainForm.Instance.objWebBrowserControl.PageEditor
            If editor IsNot Nothing Then
                editor.SaveHTMLForItemID(ItemID, SourceText)
            End If
        End Sub

        ''' <summary>Scrolls the source to the line that holds the character at selectionStart.</summary>
        Public Sub SetCursorPosition(ByVal selectionStart As Integer, ByVal selectionEnd As Integer)
            Dim text As String = SourceText
            If selectionStart < 0 OrElse selectionStart > text.Length Then Return
            Dim row As Integer = text.Substring(0, selectionStart).Split(ControlChars.Lf).Length - 1
            SyntaxBoxControl1.ScrollIntoView(row)
        End Sub

        ''' <summary>
        ''' Shows the source panel with the caret at the given place; when hideIfShown is set, a panel
        ''' already shown is hidden instead.
        ''' </summary>
        Public Sub ToggleLayoutSourcePanelVisibility(ByVal selectionStart As Integer, ByVal selectionEnd As Integer, ByVal hideIfShown As Boolean)
            If hideIfShown AndAlso Me.Visible Then
                Me.Visible = False
                Return
            End If
            Me.Visible = True
            SetCursorPosition(selectionStart, selectionEnd)
        End Sub

    End Class

End Namespace
