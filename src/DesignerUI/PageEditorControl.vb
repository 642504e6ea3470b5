' Hosts a page's code-behind syntax editor and keeps its text in step with the code-behind file on
' disk. The flagged constructor hides the editor when code-behind is not shown and subscribes to
' VisibleChanged, so SynchronizeView runs whenever the control becomes hidden. The toolbar's run
' handler also calls SynchronizeView before a page is launched. SynchronizeView compares the
' editor text with LastSourceText, tracks unwritten edits in IsSourceDirty, and writes only when a
' file path is set and the page is not read-only. A shared list of syntax editors can be disposed
' together.
Namespace DesignerUI
Partial Friend Class PageEditorControl
    Inherits System.Windows.Forms.UserControl

    Friend Shared IsSyntaxLoaded As Boolean
    ''' <summary>
    ''' Text seen at the last SynchronizeView; it is Nothing until then, and String.CompareOrdinal
    ''' treats Nothing as unequal to any string, so the first call marks the source dirty unless the
    ''' editor text is also Nothing.
    ''' </summary>
    Friend LastSourceText As String
    ''' <summary>
    ''' Stays True across calls until a write succeeds, so edits made while the page is read-only or
    ''' no file is set are written by a later call once both allow it.
    ''' </summary>
    Friend IsSourceDirty As Boolean
    Friend MarkerList As ArrayList
    Friend IsLoadedFromDisk As Boolean
    Friend CodeBehindFile As String
    Friend IsCodeBehindShown As Boolean
    Friend ViewDocument As TypedTreeNode
    Friend CodeBehindDocumentStore As TypedTreeNode
    Friend IsPreviewShown As Boolean
    Friend IsPageReadOnlyStore As Boolean
    Friend SourceFileNameStore As String
    Friend FileAttributeKind As FileAttribute
    Friend SelectionIndex As Integer
    Friend IsSyntaxChecked As Boolean
    ''' <summary>
    ''' Read back from the file right after writing, so it holds the file system's timestamp rather
    ''' than the clock at the time of the call.
    ''' </summary>
    Friend LastModified As DateTime
    ''' <summary>
    ''' Shared by all instances; DisposeOpenEditors casts each entry to a SyntaxEditor, so any other
    ''' kind of object in this list makes that loop throw.
    ''' </summary>
    Friend Shared OpenEditors As ArrayList = New ArrayList()

#Region "Properties"
    Friend Property ShowCodeBehind() As Boolean
        Get
            Return IsCodeBehindShown
        End Get
        Set(ByVal value As Boolean)
            IsCodeBehindShown = value
        End Set
    End Property

    Friend Property CodeBehindDocument() As TypedTreeNode
        Get
            Return CodeBehindDocumentStore
        End Get
        Set(ByVal value As TypedTreeNode)
            CodeBehindDocumentStore = value
        End Set
    End Property

    Friend Property ShowPreview() As Boolean
        Get
            Return IsPreviewShown
        End Get
        Set(ByVal value As Boolean)
            IsPreviewShown = value
        End Set
    End Property

    Friend Property IsPageReadOnly() As Boolean
        Get
            Return IsPageReadOnlyStore
        End Get
        Set(ByVal value As Boolean)
            IsPageReadOnlyStore = value
        End Set
    End Property

    Friend Property SourceFileName() As String
        Get
            Return SourceFileNameStore
        End Get
        Set(ByVal value As String)
            SourceFileNameStore = value
        End Set
    End Property

    ''' <summary>
    ''' The cast passes the value through by its underlying number, so FileAttribute members map to
    ''' System.IO.FileAttributes flags by value, not by name.
    ''' </summary>
    Friend ReadOnly Property SourceFileAttributes() As System.IO.FileAttributes
        Get
            Return CType(FileAttributeKind, System.IO.FileAttributes)
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Disposes each editor but leaves it in the list, so later users of OpenEditors still see the
    ''' disposed entries.
    ''' </summary>
    Friend Shared Sub DisposeOpenEditors()
        Dim editor As ActiproSoftware.SyntaxEditor.SyntaxEditor
        For Each editor In OpenEditors
            editor.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' An editor that shows the code-behind editor only when showCodeBehind is set, and
    ''' synchronizes its view each time it is hidden.
    ''' </summary>
    Friend Sub New(ByVal showCodeBehind As Boolean, ByVal showPreview As Boolean)
        Me.New()
        IsCodeBehindShown = showCodeBehind
        IsPreviewShown = showPreview
        CodeBehindSyntaxEditor.Visible = showCodeBehind
        AddHandler Me.VisibleChanged, AddressOf HandleVisibilityChange
    End Sub

    ''' <summary>
    ''' Writes the code-behind editor's text to CodeBehindFile when it changed since the last
    ''' synchronization and the page is not read-only; unsaved text stays marked dirty. hiding
    ''' tells that the control is being hidden (True) or that the page is about to run (False).
    ''' </summary>
    Friend Sub SynchronizeView(ByVal hiding As Boolean)
        Dim text As String = CodeBehindSyntaxEditor.Text
        ' Example: with LastSourceText "a" and editor text "ab", the ordinal compare is nonzero
        ' and the source becomes dirty; equal text leaves the flag unchanged, so an earlier
        ' unwritten change still counts.
        If String.CompareOrdinal(text, LastSourceText) <> 0 Then
            IsSourceDirty = True
        End If
        ' The Trim check rejects paths made only of spaces; if WriteAllText throws, the exception
        ' leaves the method before IsSourceDirty is cleared and before LastSourceText is updated.
        If IsSourceDirty AndAlso Not IsPageReadOnly AndAlso Not IsNothing(CodeBehindFile) AndAlso CodeBehindFile.Trim() <> "" Then
            System.IO.File.WriteAllText(CodeBehindFile, text)
            LastModified = System.IO.File.GetLastWriteTime(CodeBehindFile)
            IsSourceDirty = False
        End If
        ' Recorded even when nothing was written, so the next call detects only newer edits while
        ' IsSourceDirty carries the unwritten ones.
        LastSourceText = text
    End Sub

    Private Sub IgnoreEvent(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub HandleVisibilityChange(ByVal sender As Object, ByVal e As EventArgs)
        If Not Me.Visible Then
            Me.SynchronizeView(True)
        End If
    End Sub

    ''' <summary>
    ''' An inclusive span of line numbers; both ends default to -1 when set only through the
    ''' properties.
    ''' </summary>
    Friend Class LineRange
        Friend BeginNumber As Integer = -1
        Friend EndNumber As Integer = -1

        Friend Sub New(ByVal beginNum As Integer, ByVal endNum As Integer)
            BeginNumber = beginNum
            EndNumber = endNum
        End Sub

        Friend Property FirstLine() As Integer
            Get
                Return BeginNumber
            End Get
            Set(ByVal value As Integer)
                BeginNumber = value
            End Set
        End Property

        Friend Property LastLine() As Integer
            Get
                Return EndNumber
            End Get
            Set(ByVal value As Integer)
                EndNumber = value
            End Set
        End Property

        ''' <summary>
        ''' Both ends count: the range 3 to 5 contains 3, 4 and 5 but not 6, and a range whose first
        ''' line is after its last contains nothing.
        ''' </summary>
        Friend Function Contains(ByVal lineNumber As Integer) As Boolean
            If lineNumber >= Me.FirstLine AndAlso lineNumber <= Me.LastLine Then
                Return True
            End If
            Return False
        End Function
    End Class

End Class
End Namespace
