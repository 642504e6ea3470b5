' Stand-in for Compona SyntaxBox's Compona.Windows.Forms.SyntaxBox.EditViewControl: the text view
' inside a SyntaxBoxControl, the control that has the keyboard focus while code is edited. Written
' from the program's callers (the Edit menu asks it whether Undo and Redo can run); on the WinForms
' RichTextBox, whose undo buffer answers CanUndo and CanRedo.
Namespace Compona.Windows.Forms.SyntaxBox

    Public Class EditViewControl
        Inherits RichTextBox
    End Class

End Namespace
