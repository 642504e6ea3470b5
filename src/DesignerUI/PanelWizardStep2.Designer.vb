Option Strict On
Option Explicit On

Namespace DesignerUI
Friend Partial Class PanelWizardStep2
    Inherits PageCreationBaseStep

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'Control overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlPictureBox As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlPictureBox = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'pnlPictureBox
        '
        Me.pnlPictureBox.Name = "pnlPictureBox"
        Me.pnlPictureBox.Location = New System.Drawing.Point(8, 8)
        Me.pnlPictureBox.Size = New System.Drawing.Size(320, 96)
        Me.pnlPictureBox.TabIndex = 0
        Me.Controls.Add(Me.pnlPictureBox)
        '
        'PictureBox1
        '
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Location = New System.Drawing.Point(8, 110)
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.TabIndex = 1
        Me.Controls.Add(Me.PictureBox1)
        '
        'PanelWizardStep2
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 140)
        Me.Name = "PanelWizardStep2"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
