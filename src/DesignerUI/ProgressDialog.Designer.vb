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

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.MessageLabelField = New Label()
        Me.ProgressBarField = New ProgressBar()
        Me.SuspendLayout()
        '
        'MessageLabelField
        '
        Me.MessageLabelField.Name = "MessageLabelField"
        Me.MessageLabelField.Location = New System.Drawing.Point(8, 8)
        Me.MessageLabelField.Size = New System.Drawing.Size(320, 20)
        Me.MessageLabelField.TabIndex = 0
        Me.MessageLabelField.Text = "Message"
        Me.Controls.Add(Me.MessageLabelField)
        '
        'ProgressBarField
        '
        Me.ProgressBarField.Name = "ProgressBarField"
        Me.ProgressBarField.Location = New System.Drawing.Point(8, 34)
        Me.ProgressBarField.Size = New System.Drawing.Size(320, 16)
        Me.ProgressBarField.TabIndex = 1
        Me.Controls.Add(Me.ProgressBarField)
        '
        'ProgressDialog
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 120)
        Me.Name = "ProgressDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
