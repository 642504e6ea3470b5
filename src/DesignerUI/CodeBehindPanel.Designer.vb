Namespace DesignerUI
Partial Class CodeBehindPanel

    Friend WithEvents ComponentBindingPanelField As System.Windows.Forms.Panel
    Friend WithEvents CodeBehindLabelField As System.Windows.Forms.Label
    Friend WithEvents PageLabel As System.Windows.Forms.Label
    Friend WithEvents SafeCodeBehindTextBoxField As System.Windows.Forms.TextBox
    Friend WithEvents PageTextBoxField As System.Windows.Forms.TextBox
    Friend WithEvents SafeCodeBehindLabelField As System.Windows.Forms.Label
    Friend WithEvents GeneratedCodeBehindTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NotYetGeneratedLabel As System.Windows.Forms.Label

#Region " Component Designer generated code "

    'CodeBehindPanel overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (ComponentContainerField Is Nothing) Then
                ComponentContainerField.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend ComponentContainerField As System.ComponentModel.IContainer


#End Region


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ComponentContainerField = New System.ComponentModel.Container()
        Me.ComponentBindingPanelField = New System.Windows.Forms.Panel()
        Me.CodeBehindLabelField = New System.Windows.Forms.Label()
        Me.PageLabel = New System.Windows.Forms.Label()
        Me.SafeCodeBehindTextBoxField = New System.Windows.Forms.TextBox()
        Me.PageTextBoxField = New System.Windows.Forms.TextBox()
        Me.SafeCodeBehindLabelField = New System.Windows.Forms.Label()
        Me.GeneratedCodeBehindTextBox = New System.Windows.Forms.TextBox()
        Me.NotYetGeneratedLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ComponentBindingPanelField
        '
        Me.ComponentBindingPanelField.Name = "ComponentBindingPanelField"
        Me.ComponentBindingPanelField.Location = New System.Drawing.Point(8, 8)
        Me.ComponentBindingPanelField.Size = New System.Drawing.Size(320, 96)
        Me.ComponentBindingPanelField.TabIndex = 0
        Me.Controls.Add(Me.ComponentBindingPanelField)
        '
        'CodeBehindLabelField
        '
        Me.CodeBehindLabelField.Name = "CodeBehindLabelField"
        Me.CodeBehindLabelField.Location = New System.Drawing.Point(8, 110)
        Me.CodeBehindLabelField.Size = New System.Drawing.Size(320, 20)
        Me.CodeBehindLabelField.TabIndex = 1
        Me.CodeBehindLabelField.Text = "Code Behind"
        Me.Controls.Add(Me.CodeBehindLabelField)
        '
        'PageLabel
        '
        Me.PageLabel.Name = "PageLabel"
        Me.PageLabel.Location = New System.Drawing.Point(8, 136)
        Me.PageLabel.Size = New System.Drawing.Size(320, 20)
        Me.PageLabel.TabIndex = 2
        Me.PageLabel.Text = "Page"
        Me.Controls.Add(Me.PageLabel)
        '
        'SafeCodeBehindTextBoxField
        '
        Me.SafeCodeBehindTextBoxField.Name = "SafeCodeBehindTextBoxField"
        Me.SafeCodeBehindTextBoxField.Location = New System.Drawing.Point(8, 162)
        Me.SafeCodeBehindTextBoxField.Size = New System.Drawing.Size(320, 20)
        Me.SafeCodeBehindTextBoxField.TabIndex = 3
        Me.Controls.Add(Me.SafeCodeBehindTextBoxField)
        '
        'PageTextBoxField
        '
        Me.PageTextBoxField.Name = "PageTextBoxField"
        Me.PageTextBoxField.Location = New System.Drawing.Point(8, 188)
        Me.PageTextBoxField.Size = New System.Drawing.Size(320, 20)
        Me.PageTextBoxField.TabIndex = 4
        Me.Controls.Add(Me.PageTextBoxField)
        '
        'SafeCodeBehindLabelField
        '
        Me.SafeCodeBehindLabelField.Name = "SafeCodeBehindLabelField"
        Me.SafeCodeBehindLabelField.Location = New System.Drawing.Point(8, 214)
        Me.SafeCodeBehindLabelField.Size = New System.Drawing.Size(320, 20)
        Me.SafeCodeBehindLabelField.TabIndex = 5
        Me.SafeCodeBehindLabelField.Text = "Safe Code Behind"
        Me.Controls.Add(Me.SafeCodeBehindLabelField)
        '
        'GeneratedCodeBehindTextBox
        '
        Me.GeneratedCodeBehindTextBox.Name = "GeneratedCodeBehindTextBox"
        Me.GeneratedCodeBehindTextBox.Location = New System.Drawing.Point(8, 240)
        Me.GeneratedCodeBehindTextBox.Size = New System.Drawing.Size(320, 20)
        Me.GeneratedCodeBehindTextBox.TabIndex = 6
        Me.Controls.Add(Me.GeneratedCodeBehindTextBox)
        '
        'NotYetGeneratedLabel
        '
        Me.NotYetGeneratedLabel.Name = "NotYetGeneratedLabel"
        Me.NotYetGeneratedLabel.Location = New System.Drawing.Point(8, 266)
        Me.NotYetGeneratedLabel.Size = New System.Drawing.Size(320, 20)
        Me.NotYetGeneratedLabel.TabIndex = 7
        Me.NotYetGeneratedLabel.Text = "Not Yet Generated"
        Me.Controls.Add(Me.NotYetGeneratedLabel)
        '
        'CodeBehindPanel
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 300)
        Me.Name = "CodeBehindPanel"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
