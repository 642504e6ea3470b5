Namespace DesignerUI
Partial Class ResourceListControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents ResourceListField As System.Windows.Forms.ComboBox
    Friend WithEvents InfoTipField As InfoIconControl
    Friend WithEvents ShowAsLabelField As System.Windows.Forms.Label
    Friend Components As System.ComponentModel.IContainer

#Region "Disposer"

    '  The Components object will get everything that is required to be
    ' disposed/finalized and clean them up.  I.e. it contains a list of
    ' things to dispose.  It is only instantiated if we actually add
    ' anything to it.

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Me.Components Is Nothing Then
                Me.Components.Dispose()
            End If
        End If
        'This call is required by the Windows Form Designer.
        MyBase.Dispose(disposing)
    End Sub

#End Region


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.ResourceListField = New System.Windows.Forms.ComboBox()
        Me.InfoTipField = New InfoIconControl()
        Me.ShowAsLabelField = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ResourceListField
        '
        Me.ResourceListField.Name = "ResourceListField"
        Me.ResourceListField.Location = New System.Drawing.Point(8, 8)
        Me.ResourceListField.Size = New System.Drawing.Size(320, 21)
        Me.ResourceListField.TabIndex = 0
        Me.Controls.Add(Me.ResourceListField)
        '
        'InfoTipField
        '
        Me.InfoTipField.Name = "InfoTipField"
        Me.InfoTipField.Location = New System.Drawing.Point(8, 35)
        Me.InfoTipField.Size = New System.Drawing.Size(16, 16)
        Me.InfoTipField.TabIndex = 1
        Me.Controls.Add(Me.InfoTipField)
        '
        'ShowAsLabelField
        '
        Me.ShowAsLabelField.Name = "ShowAsLabelField"
        Me.ShowAsLabelField.Location = New System.Drawing.Point(8, 57)
        Me.ShowAsLabelField.Size = New System.Drawing.Size(320, 20)
        Me.ShowAsLabelField.TabIndex = 2
        Me.ShowAsLabelField.Text = "Show As"
        Me.Controls.Add(Me.ShowAsLabelField)
        '
        'ResourceListControl
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 120)
        Me.Name = "ResourceListControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
