Partial Class OverwriteForm

  ''' <summary>
  ''' The overwrite prompt: what to do and the warning, the files concerned one per line, and a
  ''' button for each choice the options set (the others are hidden); each button closes the
  ''' dialog with its choice's result.
  ''' </summary>
  Friend Sub New(ByVal toDo As String, ByVal warning As String, ByVal files As IEnumerable, ByVal title As String, ByVal choices As ActivationOptions)
    Me.New()
    ToDoLabel.Text = toDo
    WarningLabel.Text = warning
    Dim lines As New List(Of String)
    For Each file As Object In files
      lines.Add(CStr(file))
    Next
    FilesTextBox.Text = String.Join(Environment.NewLine, lines.ToArray())
    Me.Text = title
    SetChoice(OverwriteYesButton, choices.ProductKey, choices.TrialResult)
    SetChoice(NoButton, choices.CompanyId, choices.ActivateResult)
    SetChoice(CancelButton, choices.UserName, choices.DeactivateResult)
  End Sub

  Private Shared Sub SetChoice(ByVal button As Button, ByVal label As String, ByVal result As DialogResult)
    button.Visible = label IsNot Nothing
    If label IsNot Nothing Then button.Text = label
    button.DialogResult = result
  End Sub

End Class
