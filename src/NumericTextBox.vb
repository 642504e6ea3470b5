Namespace Global

    ''' <summary>A text box that takes digits only (typed or pasted).</summary>
    Friend Class NumericTextBox
        Inherits System.Windows.Forms.TextBox

        Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            Dim digits As New System.Text.StringBuilder()
            For Each ch As Char In Me.Text
                If Char.IsDigit(ch) Then digits.Append(ch)
            Next
            If digits.Length <> Me.Text.Length Then
                Me.Text = digits.ToString()
                Me.SelectionStart = Me.Text.Length
                Return
            End If
            MyBase.OnTextChanged(e)
        End Sub

    End Class

End Namespace
