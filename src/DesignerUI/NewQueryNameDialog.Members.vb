Namespace DesignerUI
Partial Friend Class NewQueryNameDialog

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Setting DialogResult first makes ShowDialog report OK when Close runs.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
