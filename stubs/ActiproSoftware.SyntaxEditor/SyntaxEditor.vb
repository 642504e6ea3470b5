' Stand-in for ActiproSoftware.SyntaxEditor.SyntaxEditor: the code editor control, over a WinForms
' RichTextBox (text, selection, undo and redo, find and read-only are the RichTextBox's own). The
' program's callers use it as a control only (Dispose, LostFocus, MouseMove). No syntax colouring.
Namespace ActiproSoftware.SyntaxEditor

    Public Class SyntaxEditor
        Inherits RichTextBox

        Public Sub New()
            MyBase.New()
            WordWrap = False
            AcceptsTab = True
            HideSelection = False
            DetectUrls = False
            Font = New Font("Courier New", 10.0!)
        End Sub

    End Class

End Namespace
