Namespace DesignerUI.Dialogs
Partial Class TableAliasDialog
    Inherits System.Windows.Forms.Form

    Friend ComponentsField As System.ComponentModel.IContainer

    '--------------------------------------------------------------------------
    ' Dispose of the form
    '--------------------------------------------------------------------------
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (ComponentsField Is Nothing) Then
                ComponentsField.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents tbxName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents pnlTop As System.Windows.Forms.Panel


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ComponentsField = New System.ComponentModel.Container()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.tbxName = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Location = New System.Drawing.Point(8, 8)
        Me.ButtonPanel.Size = New System.Drawing.Size(320, 96)
        Me.ButtonPanel.TabIndex = 0
        Me.Controls.Add(Me.ButtonPanel)
        '
        'btnHelp
        '
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Location = New System.Drawing.Point(8, 110)
        Me.btnHelp.Size = New System.Drawing.Size(90, 24)
        Me.btnHelp.TabIndex = 1
        Me.btnHelp.Text = "Help"
        Me.Controls.Add(Me.btnHelp)
        '
        'OkButton
        '
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Location = New System.Drawing.Point(8, 140)
        Me.OkButton.Size = New System.Drawing.Size(90, 24)
        Me.OkButton.TabIndex = 2
        Me.OkButton.Text = "Ok"
        Me.Controls.Add(Me.OkButton)
        '
        'tbxName
        '
        Me.tbxName.Name = "tbxName"
        Me.tbxName.Location = New System.Drawing.Point(8, 170)
        Me.tbxName.Size = New System.Drawing.Size(320, 20)
        Me.tbxName.TabIndex = 3
        Me.Controls.Add(Me.tbxName)
        '
        'lblName
        '
        Me.lblName.Name = "lblName"
        Me.lblName.Location = New System.Drawing.Point(8, 196)
        Me.lblName.Size = New System.Drawing.Size(320, 20)
        Me.lblName.TabIndex = 4
        Me.lblName.Text = "Name"
        Me.Controls.Add(Me.lblName)
        '
        'pnlTop
        '
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Location = New System.Drawing.Point(8, 222)
        Me.pnlTop.Size = New System.Drawing.Size(320, 96)
        Me.pnlTop.TabIndex = 5
        Me.Controls.Add(Me.pnlTop)
        '
        'TableAliasDialog
        '
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Location = New System.Drawing.Point(8, 324)
        Me.CancelButton.Size = New System.Drawing.Size(90, 24)
        Me.CancelButton.Text = "Cancel"
        Me.Controls.Add(Me.CancelButton)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 332)
        Me.Name = "TableAliasDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
