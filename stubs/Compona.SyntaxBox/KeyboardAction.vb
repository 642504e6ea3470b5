' Stand-in for Compona SyntaxBox's Compona.Windows.Forms.SyntaxBox.KeyboardAction, ActionDelegate and
' the SyntaxBoxControl.KeyboardActions list, written from the program's callers: a key with its
' Shift/Ctrl/Alt state bound to a method, run by the control when the key is pressed.
Namespace Compona.Windows.Forms.SyntaxBox

    Public Delegate Sub ActionDelegate()

    Public Class KeyboardAction
        Public ReadOnly Key As Keys
        Public ReadOnly Shift As Boolean
        Public ReadOnly Control As Boolean
        Public ReadOnly Alt As Boolean
        Public ReadOnly AllowReadOnly As Boolean
        Public ReadOnly Action As ActionDelegate

        Public Sub New(ByVal key As Keys, ByVal shift As Boolean, ByVal control As Boolean, ByVal alt As Boolean, ByVal allowReadOnly As Boolean, ByVal action As ActionDelegate)
            Me.Key = key
            Me.Shift = shift
            Me.Control = control
            Me.Alt = alt
            Me.AllowReadOnly = allowReadOnly
            Me.Action = action
        End Sub

        Friend ReadOnly Property KeyData() As Keys
            Get
                Return Key Or If(Shift, Keys.Shift, Keys.None) Or If(Control, Keys.Control, Keys.None) Or If(Alt, Keys.Alt, Keys.None)
            End Get
        End Property
    End Class

    Public Class KeyboardActionList
        Private ReadOnly _actions As New List(Of KeyboardAction)

        Public Sub Add(ByVal action As KeyboardAction)
            _actions.Add(action)
        End Sub

        ''' <summary>Removes every action bound to this key and modifier state.</summary>
        Public Sub Remove(ByVal key As Keys, ByVal shift As Boolean, ByVal control As Boolean, ByVal alt As Boolean)
            _actions.RemoveAll(Function(a) a.Key = key AndAlso a.Shift = shift AndAlso a.Control = control AndAlso a.Alt = alt)
        End Sub

        ' The last action added for the pressed key wins.
        Friend Function Find(ByVal keyData As Keys) As KeyboardAction
            For i As Integer = _actions.Count - 1 To 0 Step -1
                If _actions(i).KeyData = keyData Then Return _actions(i)
            Next
            Return Nothing
        End Function
    End Class

End Namespace
