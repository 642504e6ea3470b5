Namespace DesignerUI

Partial Class AddPanelWizard
    Inherits TSWizards.BaseWizard

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents HelpButtonControl As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.bottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelStep
        '
        Me.panelStep.BackColor = System.Drawing.SystemColors.Control
        Me.panelStep.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelStep.Location = New System.Drawing.Point(0, 68)
        Me.panelStep.Size = New System.Drawing.Size(584, 377)
        '
        'finish
        '
        Me.finish.Enabled = False
        '
        'bottomPanel
        '
        Me.bottomPanel.Location = New System.Drawing.Point(0, 445)
        '
        'AddPanelWizard
        '
        Me.bottomPanel.Controls.SetChildIndex(Me.video, 0)
        Me.bottomPanel.Controls.SetChildIndex(Me.back, 0)
        Me.bottomPanel.Controls.SetChildIndex(Me.cancel, 0)
        Me.bottomPanel.Controls.SetChildIndex(Me.finish, 0)
        Me.bottomPanel.Controls.SetChildIndex(Me.help, 0)
        Me.FirstStepName = "AddPanelIntroductionStep"
        Me.Name = "AddPanelWizard"
        Me.Size = New System.Drawing.Size(781, 581)
        Me.bottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class

End Namespace
