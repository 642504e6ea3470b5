Namespace DesignerUI
Partial Friend Class DatabaseTypeForm

    ''' <summary>
    ''' Checks the radio button of the database type the form was opened with.
    ''' </summary>
    Private Sub InitAccForm()
        ' Any ServerType other than Access, MySql or Oracle reaches Case Else and checks
        ' SqlServerRadioButton, including SqlServer itself.
        Select Case ServerType
            Case GalvaVik.Designer.DesignerSettings.WhichDatabaseTypeValue.Access
                MicrosoftAccessRadioButton.Checked = True
            Case GalvaVik.Designer.DesignerSettings.WhichDatabaseTypeValue.MySql
                MySqlRadioButton.Checked = True
            Case GalvaVik.Designer.DesignerSettings.WhichDatabaseTypeValue.Oracle
                OracleRadioButton.Checked = True
            Case Else
                SqlServerRadioButton.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Keeps the checked database type in ServerType and closes the form with OK.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The checks run in the order Access, MySql, Oracle, and the Else gives SqlServer whenever
        ' none of those three is checked. This matches InitAccForm's fallback, so opening the form
        ' with a value outside the four and confirming without changes stores SqlServer.
        If MicrosoftAccessRadioButton.Checked Then
            ServerType = GalvaVik.Designer.DesignerSettings.WhichDatabaseTypeValue.Access
        ElseIf MySqlRadioButton.Checked Then
            ServerType = GalvaVik.Designer.DesignerSettings.WhichDatabaseTypeValue.MySql
        ElseIf OracleRadioButton.Checked Then
            ServerType = GalvaVik.Designer.DesignerSettings.WhichDatabaseTypeValue.Oracle
        Else
            ServerType = GalvaVik.Designer.DesignerSettings.WhichDatabaseTypeValue.SqlServer
        End If
        ' DialogResult is set before Close, so a caller of ShowDialog gets OK and can then read
        ' the updated ServerType.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ' A double-click on a type picks it and confirms at once.
    Private Sub MicrosoftAccessRadioButton_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Checked is set first because OkButton_Click decides ServerType from the radio buttons,
        ' not from sender.
        MicrosoftAccessRadioButton.Checked = True
        OkButton_Click(sender, e)
    End Sub

    ''' <summary>
    ''' This follows the same pattern: check the button, then confirm through OkButton_Click.
    ''' </summary>
    Private Sub SqlServerRadioButton_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        SqlServerRadioButton.Checked = True
        OkButton_Click(sender, e)
    End Sub

    Private Sub MySqlRadioButton_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        MySqlRadioButton.Checked = True
        OkButton_Click(sender, e)
    End Sub

    Private Sub OracleRadioButton_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        OracleRadioButton.Checked = True
        OkButton_Click(sender, e)
    End Sub

End Class
End Namespace
