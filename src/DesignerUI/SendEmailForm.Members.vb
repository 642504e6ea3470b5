Namespace DesignerUI
    Partial Friend Class SendEmailForm

        ' Each address button edits the addresses of its box, as a double-click in the box does.

        Private Sub btnFrom_Click(ByVal sender As Object, ByVal e As EventArgs)
            txtFrom_DoubleClick(FromTextBoxControl, e)
        End Sub

        Private Sub btnTo_Click(ByVal sender As Object, ByVal e As EventArgs)
            txtTo_DoubleClick(ToTextBoxControl, e)
        End Sub

        Private Sub btnCC_Click(ByVal sender As Object, ByVal e As EventArgs)
            txtCc_DoubleClick(CcTextBoxControl, e)
        End Sub

        Private Sub btnBcc_Click(ByVal sender As Object, ByVal e As EventArgs)
            txtBcc_DoubleClick(BccTextBoxControl, e)
        End Sub

    End Class
End Namespace
