' Stand-in for Khendys.Controls.ExRichTextBox: the program's output area and expression editor.
' Its callers use only RichTextBox members (Clear), so it is a WinForms RichTextBox.
Namespace Khendys.Controls

    Public Class ExRichTextBox
        Inherits RichTextBox
    End Class

End Namespace
