Partial Class OverwriteForm
  Inherits System.Windows.Forms.Form

  'Required by the Windows Form Designer
  Friend WithEvents ToDoLabel As System.Windows.Forms.Label
  Friend WithEvents FilesTextBox As System.Windows.Forms.TextBox
  Friend WithEvents ButtonPanel As System.Windows.Forms.Panel


  'Required by the Windows Form Designer
  Friend _components As System.ComponentModel.IContainer
  Friend WithEvents TextPanel As System.Windows.Forms.Panel
  Friend WithEvents WarningLabel As System.Windows.Forms.Label
  Friend WithEvents OverwriteYesButton As System.Windows.Forms.Button
  Friend WithEvents NoButton As System.Windows.Forms.Button
  Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button

  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso _components IsNot Nothing Then
        _components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

End Class
