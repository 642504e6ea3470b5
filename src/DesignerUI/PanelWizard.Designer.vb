Namespace DesignerUI
    Partial Friend Class PanelWizard
        Inherits DataWizardBase

        Private components As System.ComponentModel.IContainer

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

#Region " Windows Form Designer generated code "

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

            Me.panelStep.BackColor = System.Drawing.SystemColors.Control
            Me.panelStep.Dock = System.Windows.Forms.DockStyle.Fill
            Me.panelStep.DockPadding.All = 8
            Me.panelStep.Location = New System.Drawing.Point(0, 68)
            Me.panelStep.Name = "panelStep"
            Me.panelStep.Size = New System.Drawing.Size(488, 252)

            Me.breadCrumbPanel.Name = "breadCrumbPanel"
            Me.cancel.Name = "cancel"
            Me.back.Name = "back"
            Me.finish.Name = "finish"
            Me.help.Name = "help"

            Me.bottomPanel.Name = "bottomPanel"
            Me.bottomPanel.Controls.SetChildIndex(back, 0)
            Me.bottomPanel.Controls.SetChildIndex(cancel, 0)
            Me.bottomPanel.Controls.SetChildIndex(finish, 0)
            Me.bottomPanel.Controls.SetChildIndex(help, 0)
            Me.FirstStepName = "DatabaseServerStep"
            Me.Name = "PanelWizard"

        End Sub

#End Region

    End Class
End Namespace
