Namespace DesignerUI
Partial Class InfoIconControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents InfoIconBoxField As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTipComponentField As System.Windows.Forms.ToolTip
    Friend Components As System.ComponentModel.IContainer

#Region "Destructor and Disposer"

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

        ' count the disposals
        InfoIconControl.CountDisposal()
    End Sub

#End Region


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.InfoIconBoxField = New System.Windows.Forms.PictureBox()
        Me.ToolTipComponentField = New System.Windows.Forms.ToolTip(Me.Components)
        Me.SuspendLayout()
        '
        'InfoIconBoxField
        '
        Me.InfoIconBoxField.Name = "InfoIconBoxField"
        Me.InfoIconBoxField.Location = New System.Drawing.Point(8, 8)
        Me.InfoIconBoxField.Size = New System.Drawing.Size(16, 16)
        Me.InfoIconBoxField.TabIndex = 0
        Me.Controls.Add(Me.InfoIconBoxField)
        '
        'InfoIconControl
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 120)
        Me.Name = "InfoIconControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
