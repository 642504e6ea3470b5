Namespace DesignerUI

Partial Friend Class ApplicationWorkAreaControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents WorkAreaPanel As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.WorkAreaPanel = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'pnlApplicationWorkArea
        '
        Me.WorkAreaPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WorkAreaPanel.Location = New System.Drawing.Point(0, 0)
        Me.WorkAreaPanel.Name = "pnlApplicationWorkArea"
        Me.WorkAreaPanel.Size = New System.Drawing.Size(150, 150)
        Me.WorkAreaPanel.TabIndex = 0
        '
        'ApplicationWorkArea
        '
        Me.Controls.Add(Me.WorkAreaPanel)
        Me.Name = "ApplicationWorkArea"
        Me.ResumeLayout(False)

    End Sub
End Class

End Namespace
