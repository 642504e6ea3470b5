Namespace DesignerUI
Partial Friend Class TableAliasStep
    Inherits PanelWizardStep

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents InfoTip1 As InfoIconControl
    Friend WithEvents btnDeleteAlias As System.Windows.Forms.Button
    Friend WithEvents lblEditQry As System.Windows.Forms.Label
    Friend WithEvents DatabaseTableSelection1 As TableSelectionPanel
    Friend WithEvents btnNewAlias As System.Windows.Forms.Button
    Friend WithEvents EnableStep As System.Windows.Forms.CheckBox
    Friend WithEvents pnlEnblSteps As System.Windows.Forms.Panel


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.InfoTip1 = New InfoIconControl()
        Me.btnDeleteAlias = New System.Windows.Forms.Button()
        Me.lblEditQry = New System.Windows.Forms.Label()
        Me.btnNewAlias = New System.Windows.Forms.Button()
        Me.EnableStep = New System.Windows.Forms.CheckBox()
        Me.pnlEnblSteps = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'InfoTip1
        '
        Me.InfoTip1.Name = "InfoTip1"
        Me.InfoTip1.Location = New System.Drawing.Point(8, 8)
        Me.InfoTip1.Size = New System.Drawing.Size(16, 16)
        Me.InfoTip1.TabIndex = 0
        Me.Controls.Add(Me.InfoTip1)
        '
        'btnDeleteAlias
        '
        Me.btnDeleteAlias.Name = "btnDeleteAlias"
        Me.btnDeleteAlias.Location = New System.Drawing.Point(8, 30)
        Me.btnDeleteAlias.Size = New System.Drawing.Size(90, 24)
        Me.btnDeleteAlias.TabIndex = 1
        Me.btnDeleteAlias.Text = "Delete Alias"
        Me.Controls.Add(Me.btnDeleteAlias)
        '
        'lblEditQry
        '
        Me.lblEditQry.Name = "lblEditQry"
        Me.lblEditQry.Location = New System.Drawing.Point(8, 60)
        Me.lblEditQry.Size = New System.Drawing.Size(320, 20)
        Me.lblEditQry.TabIndex = 2
        Me.lblEditQry.Text = "Edit Qry"
        Me.Controls.Add(Me.lblEditQry)
        '
        'btnNewAlias
        '
        Me.btnNewAlias.Name = "btnNewAlias"
        Me.btnNewAlias.Location = New System.Drawing.Point(8, 86)
        Me.btnNewAlias.Size = New System.Drawing.Size(90, 24)
        Me.btnNewAlias.TabIndex = 3
        Me.btnNewAlias.Text = "New Alias"
        Me.Controls.Add(Me.btnNewAlias)
        '
        'EnableStep
        '
        Me.EnableStep.Name = "EnableStep"
        Me.EnableStep.Location = New System.Drawing.Point(8, 116)
        Me.EnableStep.Size = New System.Drawing.Size(320, 20)
        Me.EnableStep.TabIndex = 4
        Me.EnableStep.Text = "Enable Step"
        Me.Controls.Add(Me.EnableStep)
        '
        'pnlEnblSteps
        '
        Me.pnlEnblSteps.Name = "pnlEnblSteps"
        Me.pnlEnblSteps.Location = New System.Drawing.Point(8, 142)
        Me.pnlEnblSteps.Size = New System.Drawing.Size(320, 96)
        Me.pnlEnblSteps.TabIndex = 5
        Me.Controls.Add(Me.pnlEnblSteps)
        '
        'TableAliasStep
        '
        Me.DatabaseTableSelection1 = New TableSelectionPanel()
        Me.DatabaseTableSelection1.Name = "DatabaseTableSelection1"
        Me.DatabaseTableSelection1.Location = New System.Drawing.Point(8, 244)
        Me.DatabaseTableSelection1.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.DatabaseTableSelection1)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 252)
        Me.Name = "TableAliasStep"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
