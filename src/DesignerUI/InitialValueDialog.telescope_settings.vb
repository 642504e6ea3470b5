Option Strict On
Option Explicit On

Namespace DesignerUI
Partial Friend Class InitialValueDialog

    ''' <summary>
    ''' Shows the node's field and the kind of initial value its compositor's Text holds: none,
    ''' now, today's date, the signed-in user's id, a URL parameter (its name) or a constant.
    ''' </summary>
    Private Sub LoadNode(ByVal node As MarkupTreeNode)
        ' A node whose field name is empty counts the same as no node: the "no table field" label
        ' shows instead of the field.
        Dim hasField As Boolean = node IsNot Nothing AndAlso node.FieldName <> ""
        lblTableField.Visible = hasField
        lblTableFieldLabel.Visible = hasField
        lblNoTableField.Visible = Not hasField
        If hasField Then lblTableField.Text = node.FieldName

        ' The value is trimmed before it is compared, so surrounding spaces don't stop it matching
        ' a known expression.
        Dim value As String = GetValueString(TextKeyword).Trim()
        Dim box As TextBox = Nothing
        If value = "" Then
            rbtnNoSpecialValue.Checked = True
        ElseIf value = NowStringExpression Then
            rbtnTodaysDate.Checked = True
        ElseIf value = TodaysDateShortExpression Then
            rbtnTodaysDateOnly.Checked = True
        ElseIf value = VbUserIdExpression OrElse value = CsUserIdExpression Then
            rbtnLoggedInUserID.Checked = True
        ElseIf value.StartsWith(VbQueryStringPrefix) AndAlso value.EndsWith(VbQueryStringSuffix) Then
            rbtnURLParam.Checked = True
            ' The parameter name is what lies between the prefix and the suffix. With a
            ' 5-character prefix and a 2-character suffix, a 12-character value yields the 5
            ' characters from index 5.
            txtURLParam.Text = value.Substring(VbQueryStringPrefix.Length, value.Length - VbQueryStringPrefix.Length - VbQueryStringSuffix.Length)
            box = txtURLParam
        ElseIf value.StartsWith(CsQueryStringPrefix) AndAlso value.EndsWith(CsQueryStringSuffix) Then
            rbtnURLParam.Checked = True
            txtURLParam.Text = value.Substring(CsQueryStringPrefix.Length, value.Length - CsQueryStringPrefix.Length - CsQueryStringSuffix.Length)
            box = txtURLParam
        Else
            ' Any other text, including text the dialog did not write, is shown as a constant.
            rbtnConstant.Checked = True
            txtConstant.Text = value
            box = txtConstant
        End If
        ' Only the URL-parameter or constant box ends up enabled and focused. The other options
        ' leave every value box disabled.
        EnableValueBox(box)
    End Sub

End Class
End Namespace
