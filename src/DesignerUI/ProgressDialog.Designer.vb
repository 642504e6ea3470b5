Imports System.Windows.Forms
Imports System.ComponentModel
Namespace DesignerUI
Partial Class ProgressDialog
  Inherits Form

  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (_components Is Nothing) Then
        _components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  Friend _components As IContainer


  Friend WithEvents MessageLabelField As Label
  Friend WithEvents ProgressBarField As ProgressBar
End Class
End Namespace
