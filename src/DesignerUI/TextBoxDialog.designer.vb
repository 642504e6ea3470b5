Option Strict On
Option Explicit On
Imports System.Windows.Forms


Namespace DesignerUI
Partial Class TextBoxDialog
    Inherits TagBinderBase

#Region "Windows Designer"
    'Required by the Windows Form Designer
    Friend ComponentContainer As System.ComponentModel.IContainer
    Friend WithEvents lblTextBoxLabel As System.Windows.Forms.Label
    Friend WithEvents txtTextBox As System.Windows.Forms.TextBox
    Friend WithEvents gbxUI As LineEditorControl

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (ComponentContainer Is Nothing) Then
                ComponentContainer.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblTextBoxLabel = New System.Windows.Forms.Label()
        Me.txtTextBox = New System.Windows.Forms.TextBox()
        Me.gbxUI = New LineEditorControl()
        Me.SuspendLayout()
        '
        'lblTextBoxLabel
        '
        Me.lblTextBoxLabel.Name = "lblTextBoxLabel"
        Me.lblTextBoxLabel.Location = New System.Drawing.Point(8, 8)
        Me.lblTextBoxLabel.Size = New System.Drawing.Size(320, 20)
        Me.lblTextBoxLabel.TabIndex = 0
        Me.Controls.Add(Me.lblTextBoxLabel)
        '
        'txtTextBox
        '
        Me.txtTextBox.Name = "txtTextBox"
        Me.txtTextBox.Location = New System.Drawing.Point(8, 34)
        Me.txtTextBox.Size = New System.Drawing.Size(320, 20)
        Me.txtTextBox.TabIndex = 1
        Me.Controls.Add(Me.txtTextBox)
        '
        'gbxUI
        '
        Me.gbxUI.Name = "gbxUI"
        Me.gbxUI.Location = New System.Drawing.Point(8, 60)
        Me.gbxUI.Size = New System.Drawing.Size(320, 14)
        Me.gbxUI.TabIndex = 2
        Me.Controls.Add(Me.gbxUI)
        '
        'TextBoxDialog
        '
        Me.Name = "TextBoxDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
