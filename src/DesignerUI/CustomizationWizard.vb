Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Namespace DesignerUI
Partial Class CustomizationWizard
    Inherits TSWizards.BaseWizard

    Friend ComponentContainer As System.ComponentModel.IContainer

    Friend WithEvents helpButton As System.Windows.Forms.Button

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The component container is disposed only when disposing is True; MyBase.Dispose runs in
        ' every case so base cleanup is never skipped.
        If disposing Then
            If Not (ComponentContainer Is Nothing) Then
                ComponentContainer.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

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
        Me.panelStep.DockPadding.All = 8
        Me.panelStep.Location = New System.Drawing.Point(0, 68)
        Me.panelStep.Name = "panelStep"
        Me.panelStep.Size = New System.Drawing.Size(488, 252)
        '
        'breadCrumbPanel
        '
        Me.breadCrumbPanel.Name = "breadCrumbPanel"
        '
        'cancel
        '
        Me.cancel.Name = "cancel"
        '
        'back
        '
        Me.back.Name = "back"
        '
        'finish
        '
        Me.finish.Name = "finish"
        '
        'help
        '
        Me.help.Name = "help"
        '
        'bottomPanel
        '
        Me.bottomPanel.Name = "bottomPanel"
        Me.bottomPanel.Controls.SetChildIndex(Me.back, 0)
        Me.bottomPanel.Controls.SetChildIndex(Me.cancel, 0)
        Me.bottomPanel.Controls.SetChildIndex(Me.finish, 0)
        Me.bottomPanel.Controls.SetChildIndex(Me.help, 0)
        '
        'CustomizationWizard
        '
        Me.FirstStepName = "CustomizationIntroductionStep"
        Me.Name = "CustomizationWizard"
        Me.bottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
