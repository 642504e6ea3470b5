Namespace DesignerUI.Dialogs
Partial Friend Class QueryNameDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend Components As System.ComponentModel.IContainer
    Friend WithEvents ButtonPanelField As System.Windows.Forms.Panel
    Friend WithEvents HelpButtonField As System.Windows.Forms.Button
    Friend WithEvents OkButtonField As System.Windows.Forms.Button
    Friend WithEvents NameTextBoxField As System.Windows.Forms.TextBox
    Friend WithEvents NameLabelField As System.Windows.Forms.Label
    Friend WithEvents TopPanelField As System.Windows.Forms.Panel
    Friend WithEvents CancelButtonField As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.ButtonPanelField = New System.Windows.Forms.Panel()
        Me.HelpButtonField = New System.Windows.Forms.Button()
        Me.OkButtonField = New System.Windows.Forms.Button()
        Me.NameTextBoxField = New System.Windows.Forms.TextBox()
        Me.NameLabelField = New System.Windows.Forms.Label()
        Me.TopPanelField = New System.Windows.Forms.Panel()
        Me.CancelButtonField = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ButtonPanelField
        '
        Me.ButtonPanelField.Name = "ButtonPanelField"
        Me.ButtonPanelField.Location = New System.Drawing.Point(8, 8)
        Me.ButtonPanelField.Size = New System.Drawing.Size(320, 96)
        Me.ButtonPanelField.TabIndex = 0
        Me.Controls.Add(Me.ButtonPanelField)
        '
        'HelpButtonField
        '
        Me.HelpButtonField.Name = "HelpButtonField"
        Me.HelpButtonField.Location = New System.Drawing.Point(8, 110)
        Me.HelpButtonField.Size = New System.Drawing.Size(90, 24)
        Me.HelpButtonField.TabIndex = 1
        Me.HelpButtonField.Text = "Help"
        Me.Controls.Add(Me.HelpButtonField)
        '
        'OkButtonField
        '
        Me.OkButtonField.Name = "OkButtonField"
        Me.OkButtonField.Location = New System.Drawing.Point(8, 140)
        Me.OkButtonField.Size = New System.Drawing.Size(90, 24)
        Me.OkButtonField.TabIndex = 2
        Me.OkButtonField.Text = "Ok"
        Me.Controls.Add(Me.OkButtonField)
        '
        'NameTextBoxField
        '
        Me.NameTextBoxField.Name = "NameTextBoxField"
        Me.NameTextBoxField.Location = New System.Drawing.Point(8, 170)
        Me.NameTextBoxField.Size = New System.Drawing.Size(320, 20)
        Me.NameTextBoxField.TabIndex = 3
        Me.Controls.Add(Me.NameTextBoxField)
        '
        'NameLabelField
        '
        Me.NameLabelField.Name = "NameLabelField"
        Me.NameLabelField.Location = New System.Drawing.Point(8, 196)
        Me.NameLabelField.Size = New System.Drawing.Size(320, 20)
        Me.NameLabelField.TabIndex = 4
        Me.NameLabelField.Text = "Name"
        Me.Controls.Add(Me.NameLabelField)
        '
        'TopPanelField
        '
        Me.TopPanelField.Name = "TopPanelField"
        Me.TopPanelField.Location = New System.Drawing.Point(8, 222)
        Me.TopPanelField.Size = New System.Drawing.Size(320, 96)
        Me.TopPanelField.TabIndex = 5
        Me.Controls.Add(Me.TopPanelField)
        '
        'CancelButtonField
        '
        Me.CancelButtonField.Name = "CancelButtonField"
        Me.CancelButtonField.Location = New System.Drawing.Point(8, 324)
        Me.CancelButtonField.Size = New System.Drawing.Size(90, 24)
        Me.CancelButtonField.TabIndex = 6
        Me.CancelButtonField.Text = "Cancel"
        Me.Controls.Add(Me.CancelButtonField)
        '
        'QueryNameDialog
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 362)
        Me.Name = "QueryNameDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
