Namespace DesignerUI
Partial Class LineEditorControl : Inherits System.Windows.Forms.UserControl

    Friend WithEvents LineContainerField As System.Windows.Forms.Panel
    Friend WithEvents LineTextField As System.Windows.Forms.Label
    Friend WithEvents LinePanelField As System.Windows.Forms.Panel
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
        LineEditorControl.CountDisposal()
    End Sub
#End Region


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.LineContainerField = New System.Windows.Forms.Panel()
        Me.LineTextField = New System.Windows.Forms.Label()
        Me.LinePanelField = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'LineContainerField
        '
        Me.LineContainerField.Name = "LineContainerField"
        Me.LineContainerField.Location = New System.Drawing.Point(8, 8)
        Me.LineContainerField.Size = New System.Drawing.Size(320, 96)
        Me.LineContainerField.TabIndex = 0
        Me.Controls.Add(Me.LineContainerField)
        '
        'LineTextField
        '
        Me.LineTextField.Name = "LineTextField"
        Me.LineTextField.Location = New System.Drawing.Point(8, 110)
        Me.LineTextField.Size = New System.Drawing.Size(320, 20)
        Me.LineTextField.TabIndex = 1
        Me.LineTextField.Text = "Line Text"
        Me.Controls.Add(Me.LineTextField)
        '
        'LinePanelField
        '
        Me.LinePanelField.Name = "LinePanelField"
        Me.LinePanelField.Location = New System.Drawing.Point(8, 136)
        Me.LinePanelField.Size = New System.Drawing.Size(320, 96)
        Me.LinePanelField.TabIndex = 2
        Me.Controls.Add(Me.LinePanelField)
        '
        'LineEditorControl
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 246)
        Me.Name = "LineEditorControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
