' Stand-in for Compona SyntaxBox's Compona.SourceCode.SyntaxDocument: the text model behind a
' SyntaxBoxControl, written from the program's callers (Text, Lines, SyntaxFile and the
' designer-set MaxUndoBufferSize, Modified with ModifiedChanged, UndoStep). No syntax colouring.
Imports System.ComponentModel

Namespace Compona.SourceCode

    Public Class SyntaxDocument
        Inherits Component

        Private _lines As String() = New String() {""}
        Private _syntaxFile As String
        Private _maxUndoBufferSize As Integer = 1000
        Private _modified As Boolean
        Private _undoStep As Integer

        ''' <summary>Raised after Text or Lines changes; the control shows the new text.</summary>
        Public Event Change As EventHandler
        ''' <summary>Raised when Modified changes: the first edit in a control, or Modified set.</summary>
        Public Event ModifiedChanged As EventHandler

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property Lines() As String()
            Get
                Return _lines
            End Get
            Set(ByVal value As String())
                If value Is Nothing Then value = New String() {""}
                _lines = value
                RaiseEvent Change(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>The lines joined with CRLF. Setting it splits on CRLF, LF or CR.</summary>
        Public Property Text() As String
            Get
                Return String.Join(vbCrLf, _lines)
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = ""
                Lines = value.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ControlChars.Lf)
            End Set
        End Property

        ''' <summary>Path of the .syn language file. Kept only: this stand-in colours nothing.</summary>
        Public Property SyntaxFile() As String
            Get
                Return _syntaxFile
            End Get
            Set(ByVal value As String)
                _syntaxFile = value
            End Set
        End Property

        Public Property MaxUndoBufferSize() As Integer
            Get
                Return _maxUndoBufferSize
            End Get
            Set(ByVal value As Integer)
                _maxUndoBufferSize = value
            End Set
        End Property

        ''' <summary>True once the text was edited in a control.</summary>
        Public Property Modified() As Boolean
            Get
                Return _modified
            End Get
            Set(ByVal value As Boolean)
                If _modified = value Then Return
                _modified = value
                RaiseEvent ModifiedChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property UndoStep() As Integer
            Get
                Return _undoStep
            End Get
            Set(ByVal value As Integer)
                _undoStep = value
            End Set
        End Property

        ' Called by the control when the user edits the text: keeps the lines without raising Change.
        Friend Sub SetTextFromEditor(ByVal value As String)
            _lines = value.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ControlChars.Lf)
            Modified = True
        End Sub

    End Class

End Namespace
