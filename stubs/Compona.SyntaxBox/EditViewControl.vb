' Stand-in for Compona SyntaxBox's Compona.Windows.Forms.SyntaxBox.EditViewControl: the text view
' inside a SyntaxBoxControl, the control that has the keyboard focus while code is edited. Written
' from the program's callers (the Edit menu asks it whether Undo and Redo can run); a WinForms
' RichTextBox whose CanUndo and CanRedo answer from the editor's undo buffer.
Namespace Compona.Windows.Forms.SyntaxBox

    Public Class EditViewControl
        Inherits RichTextBox

        ' Undo and Redo are the code editor's own, kept by the SyntaxBoxControl around this view.
        Public Shadows ReadOnly Property CanUndo() As Boolean
            Get
                Dim owner As SyntaxBoxControl = TryCast(Parent, SyntaxBoxControl)
                Return owner IsNot Nothing AndAlso owner.CanUndo
            End Get
        End Property

        Public Shadows ReadOnly Property CanRedo() As Boolean
            Get
                Dim owner As SyntaxBoxControl = TryCast(Parent, SyntaxBoxControl)
                Return owner IsNot Nothing AndAlso owner.CanRedo
            End Get
        End Property
    End Class

End Namespace
