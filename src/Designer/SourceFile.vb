' Holds the name, full path, text and kind of one file, and derives the bare file name from a
' backslash-separated path.
Namespace Designer
    Friend Class SourceFile
        ''' <summary>
        ''' These fields are Friend, so code in the assembly can set them directly; the properties
        ''' below add no checks.
        ''' </summary>
        Friend _name As String
        Friend _filePath As String
        Friend _contents As String
        ''' <summary>
        ''' Left unset, _kind is 0, so a new SourceFile reports Kind = Page.
        ''' </summary>
        Friend _kind As FileType

        Public Sub New()
            MyBase.New()
            ' Contents starts empty rather than Nothing, so it can be appended to or measured
            ' without a null check until something assigns Nothing.
            _contents = ""
        End Sub

        Friend Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Friend Property FilePath() As String
            Get
                Return _filePath
            End Get
            Set(ByVal value As String)
                _filePath = value
            End Set
        End Property

        Friend Property Contents() As String
            Get
                Return _contents
            End Get
            Set(ByVal value As String)
                _contents = value
            End Set
        End Property

        Friend Property Kind() As FileType
            Get
                Return _kind
            End Get
            Set(ByVal Value As FileType)
                _kind = Value
            End Set
        End Property

        Friend ReadOnly Property FileName() As String
            Get
                Dim fName As String = ""
                ' Takes the text after the last backslash, so "C:\site\Default.aspx" gives
                ' "Default.aspx"; a blank path, a path with no backslash, or one whose only
                ' backslash is at index 0 yields "", and forward slashes are not treated as
                ' separators.
                If (Not Me.FilePath Is Nothing AndAlso Me.FilePath.Trim <> "") Then
                    Dim spos As Integer = Me.FilePath.LastIndexOf("\")
                    If (spos > 0) Then
                        fName = Me.FilePath.Substring(spos + 1)
                    End If
                End If
                Return fName
            End Get
        End Property

        Friend Enum FileType
            Page = 0
            Other = 1
        End Enum

    End Class
End Namespace
