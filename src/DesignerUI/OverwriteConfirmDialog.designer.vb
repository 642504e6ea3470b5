Namespace DesignerUI
Partial Friend Class OverwriteConfirmDialog
    Inherits System.Windows.Forms.Form
    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer
    Friend WithEvents AlwaysOverwriteCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ErrorMessageLabel As System.Windows.Forms.Label
    Friend WithEvents YesButton As System.Windows.Forms.Button
    Friend WithEvents NoButton As System.Windows.Forms.Button

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.AlwaysOverwriteCheckBox = New System.Windows.Forms.CheckBox()
        Me.ErrorMessageLabel = New System.Windows.Forms.Label()
        Me.YesButton = New System.Windows.Forms.Button()
        Me.NoButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'AlwaysOverwriteCheckBox
        '
        Me.AlwaysOverwriteCheckBox.Name = "AlwaysOverwriteCheckBox"
        Me.AlwaysOverwriteCheckBox.Location = New System.Drawing.Point(8, 8)
        Me.AlwaysOverwriteCheckBox.Size = New System.Drawing.Size(320, 20)
        Me.AlwaysOverwriteCheckBox.TabIndex = 0
        Me.AlwaysOverwriteCheckBox.Text = "Always Overwrite"
        Me.Controls.Add(Me.AlwaysOverwriteCheckBox)
        '
        'ErrorMessageLabel
        '
        Me.ErrorMessageLabel.Name = "ErrorMessageLabel"
        Me.ErrorMessageLabel.Location = New System.Drawing.Point(8, 34)
        Me.ErrorMessageLabel.Size = New System.Drawing.Size(320, 20)
        Me.ErrorMessageLabel.TabIndex = 1
        Me.ErrorMessageLabel.Text = "Error Message"
        Me.Controls.Add(Me.ErrorMessageLabel)
        '
        'YesButton
        '
        Me.YesButton.Name = "YesButton"
        Me.YesButton.Location = New System.Drawing.Point(8, 60)
        Me.YesButton.Size = New System.Drawing.Size(90, 24)
        Me.YesButton.TabIndex = 2
        Me.YesButton.Text = "Yes"
        Me.Controls.Add(Me.YesButton)
        '
        'NoButton
        '
        Me.NoButton.Name = "NoButton"
        Me.NoButton.Location = New System.Drawing.Point(8, 90)
        Me.NoButton.Size = New System.Drawing.Size(90, 24)
        Me.NoButton.TabIndex = 3
        Me.NoButton.Text = "No"
        Me.Controls.Add(Me.NoButton)
        '
        'OverwriteConfirmDialog
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 128)
        Me.Name = "OverwriteConfirmDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
