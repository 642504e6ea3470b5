Namespace DesignerUI
Partial Class OrderedFieldSelectorDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents FieldSelectorField As FieldPickerControl
    Friend Components As System.ComponentModel.IContainer
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button

#Region "Disposer"

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Me.Components Is Nothing Then
                Me.Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'OkButton
        '
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Location = New System.Drawing.Point(8, 8)
        Me.OkButton.Size = New System.Drawing.Size(90, 24)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "Ok"
        Me.Controls.Add(Me.OkButton)
        '
        'OrderedFieldSelectorDialog
        '
        Me.FieldSelectorField = New FieldPickerControl()
        Me.FieldSelectorField.Name = "FieldSelectorField"
        Me.FieldSelectorField.Location = New System.Drawing.Point(8, 38)
        Me.FieldSelectorField.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.FieldSelectorField)
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Location = New System.Drawing.Point(8, 140)
        Me.CancelButton.Size = New System.Drawing.Size(90, 24)
        Me.CancelButton.Text = "Cancel"
        Me.Controls.Add(Me.CancelButton)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 120)
        Me.Name = "OrderedFieldSelectorDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
