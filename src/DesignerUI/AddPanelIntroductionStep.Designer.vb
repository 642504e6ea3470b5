Namespace DesignerUI

Partial Class AddPanelIntroductionStep
    Inherits GalvaVik.DesignerUI.AddPanelBaseStep

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents PictureBoxPanelControl As System.Windows.Forms.Panel
    Friend WithEvents PictureControl As System.Windows.Forms.PictureBox

#End Region

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PictureBoxPanelControl = New System.Windows.Forms.Panel()
        Me.PictureControl = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'PictureBoxPanelControl
        '
        Me.PictureBoxPanelControl.Name = "PictureBoxPanelControl"
        Me.PictureBoxPanelControl.Location = New System.Drawing.Point(8, 8)
        Me.PictureBoxPanelControl.Size = New System.Drawing.Size(320, 96)
        Me.PictureBoxPanelControl.TabIndex = 0
        Me.Controls.Add(Me.PictureBoxPanelControl)
        '
        'PictureControl
        '
        Me.PictureControl.Name = "PictureControl"
        Me.PictureControl.Location = New System.Drawing.Point(8, 110)
        Me.PictureControl.Size = New System.Drawing.Size(320, 96)
        Me.PictureControl.TabIndex = 1
        Me.Controls.Add(Me.PictureControl)
        '
        'AddPanelIntroductionStep
        '
        Me.Name = "AddPanelIntroductionStep"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
