Namespace DesignerUI
Partial Friend Class FieldFilterPanel
    Inherits GalvaVik.DesignerUI.PanelWizardStep

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents EnableStep As System.Windows.Forms.CheckBox
    Friend WithEvents pnlEnblSteps As System.Windows.Forms.Panel
    Friend WithEvents cmbOperator As System.Windows.Forms.ComboBox
    Friend WithEvents InfoTip1 As InfoIconControl
    Friend WithEvents PageBuilderOrderedFieldSelector1 As FieldPickerControl
    Friend WithEvents lblOperator As System.Windows.Forms.Label
    Friend WithEvents cbxCaseSensitive As System.Windows.Forms.CheckBox


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.EnableStep = New System.Windows.Forms.CheckBox()
        Me.pnlEnblSteps = New System.Windows.Forms.Panel()
        Me.cmbOperator = New System.Windows.Forms.ComboBox()
        Me.InfoTip1 = New InfoIconControl()
        Me.lblOperator = New System.Windows.Forms.Label()
        Me.cbxCaseSensitive = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'EnableStep
        '
        Me.EnableStep.Name = "EnableStep"
        Me.EnableStep.Location = New System.Drawing.Point(8, 8)
        Me.EnableStep.Size = New System.Drawing.Size(320, 20)
        Me.EnableStep.TabIndex = 0
        Me.EnableStep.Text = "Enable Step"
        Me.Controls.Add(Me.EnableStep)
        '
        'pnlEnblSteps
        '
        Me.pnlEnblSteps.Name = "pnlEnblSteps"
        Me.pnlEnblSteps.Location = New System.Drawing.Point(8, 34)
        Me.pnlEnblSteps.Size = New System.Drawing.Size(320, 96)
        Me.pnlEnblSteps.TabIndex = 1
        Me.Controls.Add(Me.pnlEnblSteps)
        '
        'cmbOperator
        '
        Me.cmbOperator.Name = "cmbOperator"
        Me.cmbOperator.Location = New System.Drawing.Point(8, 136)
        Me.cmbOperator.Size = New System.Drawing.Size(320, 21)
        Me.cmbOperator.TabIndex = 2
        Me.Controls.Add(Me.cmbOperator)
        '
        'InfoTip1
        '
        Me.InfoTip1.Name = "InfoTip1"
        Me.InfoTip1.Location = New System.Drawing.Point(8, 163)
        Me.InfoTip1.Size = New System.Drawing.Size(16, 16)
        Me.InfoTip1.TabIndex = 3
        Me.Controls.Add(Me.InfoTip1)
        '
        'lblOperator
        '
        Me.lblOperator.Name = "lblOperator"
        Me.lblOperator.Location = New System.Drawing.Point(8, 185)
        Me.lblOperator.Size = New System.Drawing.Size(320, 20)
        Me.lblOperator.TabIndex = 4
        Me.lblOperator.Text = "Operator"
        Me.Controls.Add(Me.lblOperator)
        '
        'cbxCaseSensitive
        '
        Me.cbxCaseSensitive.Name = "cbxCaseSensitive"
        Me.cbxCaseSensitive.Location = New System.Drawing.Point(8, 211)
        Me.cbxCaseSensitive.Size = New System.Drawing.Size(320, 20)
        Me.cbxCaseSensitive.TabIndex = 5
        Me.cbxCaseSensitive.Text = "Case Sensitive"
        Me.Controls.Add(Me.cbxCaseSensitive)
        '
        'FieldFilterPanel
        '
        Me.PageBuilderOrderedFieldSelector1 = New FieldPickerControl()
        Me.PageBuilderOrderedFieldSelector1.Name = "PageBuilderOrderedFieldSelector1"
        Me.PageBuilderOrderedFieldSelector1.Location = New System.Drawing.Point(8, 237)
        Me.PageBuilderOrderedFieldSelector1.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.PageBuilderOrderedFieldSelector1)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 245)
        Me.Name = "FieldFilterPanel"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
