Partial Class ActivationOptions

  ''' <summary>
  ''' The three choices of an overwrite prompt, first to last: the labels of its Yes, No and Cancel
  ''' buttons. A blank label leaves that choice out (see ConfiguredCount).
  ''' </summary>
  Friend Sub New(ByVal labels As String())
    ProductKey = labels(0)
    CompanyId = labels(1)
    UserName = labels(2)
    TrialDialogResult = DialogResult.Yes
    ActivateDialogResult = DialogResult.No
    DeactivateDialogResult = DialogResult.Cancel
  End Sub

End Class
