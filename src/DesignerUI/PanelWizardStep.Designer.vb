Imports TSWizards

Namespace DesignerUI

    Partial Friend Class PanelWizardStep
        Inherits BaseStep

        Friend Components As System.ComponentModel.IContainer

        Friend WithEvents Bulb As System.Windows.Forms.PictureBox

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub


        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Components = New System.ComponentModel.Container()
            Me.Bulb = New System.Windows.Forms.PictureBox()
            Me.SuspendLayout()
            '
            'Bulb
            '
            Me.Bulb.Name = "Bulb"
            Me.Bulb.Location = New System.Drawing.Point(8, 8)
            Me.Bulb.Size = New System.Drawing.Size(16, 16)
            Me.Bulb.TabIndex = 0
            Me.Controls.Add(Me.Bulb)
            '
            'PanelWizardStep
            '
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 120)
            Me.Name = "PanelWizardStep"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
