' A text box that takes digits only: typed keys other than digits are swallowed, and pasted or
' assigned text keeps only its digits. Callers write it as Global.NumericTextBox.
Namespace Global

    Friend Class NumericTextBox
        Inherits System.Windows.Forms.TextBox

        Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
            Dim digits As New System.Text.StringBuilder
            For Each c As Char In MyBase.Text
                If Char.IsDigit(c) Then digits.Append(c)
            Next
            If digits.Length <> MyBase.Text.Length Then
                Dim caret As Integer = Math.Max(0, Me.SelectionStart - (MyBase.Text.Length - digits.Length))
                MyBase.Text = digits.ToString()
                Me.SelectionStart = Math.Min(caret, MyBase.Text.Length)
                Return
            End If
            MyBase.OnTextChanged(e)
        End Sub

    End Class

End Namespace
