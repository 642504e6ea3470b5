Namespace DesignerUI
Partial Class InitialValueDialog

    ' Each initial value option enables only the text box it needs: the URL parameter name, the
    ' constant, or the custom function; the other options need none.
    Private Sub rbtnNoSpecialValue_Click(ByVal sender As Object, ByVal e As EventArgs)
        EnableValueBox(Nothing)
    End Sub

    Private Sub rbtnTodaysDate_Click(ByVal sender As Object, ByVal e As EventArgs)
        EnableValueBox(Nothing)
    End Sub

    Private Sub rbtnTodaysDateOnly_Click(ByVal sender As Object, ByVal e As EventArgs)
        EnableValueBox(Nothing)
    End Sub

    Private Sub rbtnLoggedInUserID_Click(ByVal sender As Object, ByVal e As EventArgs)
        EnableValueBox(Nothing)
    End Sub

    Private Sub rbtnURLParam_Click(ByVal sender As Object, ByVal e As EventArgs)
        EnableValueBox(txtURLParam)
    End Sub

    Private Sub rbtnConstant_Click(ByVal sender As Object, ByVal e As EventArgs)
        EnableValueBox(txtConstant)
    End Sub

    Private Sub rbtnCustomFunction_Click(ByVal sender As Object, ByVal e As EventArgs)
        EnableValueBox(txtSVDB)
    End Sub

    Private Sub EnableValueBox(ByVal box As TextBox)
        txtURLParam.Enabled = box Is txtURLParam
        txtConstant.Enabled = box Is txtConstant
        txtSVDB.Enabled = box Is txtSVDB
        If box IsNot Nothing Then box.Focus()
    End Sub

End Class
End Namespace
