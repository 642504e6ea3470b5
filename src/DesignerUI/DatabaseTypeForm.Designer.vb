Namespace DesignerUI
Partial Friend Class DatabaseTypeForm
    Inherits System.Windows.Forms.Form

    Friend Components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents MicrosoftAccessRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SqlServerRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ServerTypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents MySqlRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OracleRadioButton As System.Windows.Forms.RadioButton

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.MicrosoftAccessRadioButton = New System.Windows.Forms.RadioButton()
        Me.SqlServerRadioButton = New System.Windows.Forms.RadioButton()
        Me.ServerTypeGroupBox = New System.Windows.Forms.GroupBox()
        Me.MySqlRadioButton = New System.Windows.Forms.RadioButton()
        Me.OracleRadioButton = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'OkButton
        '
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Location = New System.Drawing.Point(8, 8)
        Me.OkButton.Size = New System.Drawing.Size(90, 24)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "Ok"
        Me.Controls.Add(Me.OkButton)
        '
        'MicrosoftAccessRadioButton
        '
        Me.MicrosoftAccessRadioButton.Name = "MicrosoftAccessRadioButton"
        Me.MicrosoftAccessRadioButton.Location = New System.Drawing.Point(8, 38)
        Me.MicrosoftAccessRadioButton.Size = New System.Drawing.Size(320, 20)
        Me.MicrosoftAccessRadioButton.TabIndex = 1
        Me.MicrosoftAccessRadioButton.Text = "Microsoft Access Radio"
        Me.Controls.Add(Me.MicrosoftAccessRadioButton)
        '
        'SqlServerRadioButton
        '
        Me.SqlServerRadioButton.Name = "SqlServerRadioButton"
        Me.SqlServerRadioButton.Location = New System.Drawing.Point(8, 64)
        Me.SqlServerRadioButton.Size = New System.Drawing.Size(320, 20)
        Me.SqlServerRadioButton.TabIndex = 2
        Me.SqlServerRadioButton.Text = "Sql Server Radio"
        Me.Controls.Add(Me.SqlServerRadioButton)
        '
        'ServerTypeGroupBox
        '
        Me.ServerTypeGroupBox.Name = "ServerTypeGroupBox"
        Me.ServerTypeGroupBox.Location = New System.Drawing.Point(8, 90)
        Me.ServerTypeGroupBox.Size = New System.Drawing.Size(320, 96)
        Me.ServerTypeGroupBox.TabIndex = 3
        Me.ServerTypeGroupBox.Text = "Server Type"
        Me.Controls.Add(Me.ServerTypeGroupBox)
        '
        'MySqlRadioButton
        '
        Me.MySqlRadioButton.Name = "MySqlRadioButton"
        Me.MySqlRadioButton.Location = New System.Drawing.Point(8, 192)
        Me.MySqlRadioButton.Size = New System.Drawing.Size(320, 20)
        Me.MySqlRadioButton.TabIndex = 4
        Me.MySqlRadioButton.Text = "My Sql Radio"
        Me.Controls.Add(Me.MySqlRadioButton)
        '
        'OracleRadioButton
        '
        Me.OracleRadioButton.Name = "OracleRadioButton"
        Me.OracleRadioButton.Location = New System.Drawing.Point(8, 218)
        Me.OracleRadioButton.Size = New System.Drawing.Size(320, 20)
        Me.OracleRadioButton.TabIndex = 5
        Me.OracleRadioButton.Text = "Oracle Radio"
        Me.Controls.Add(Me.OracleRadioButton)
        '
        'DatabaseTypeForm
        '
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Location = New System.Drawing.Point(8, 244)
        Me.CancelButton.Size = New System.Drawing.Size(90, 24)
        Me.CancelButton.Text = "Cancel"
        Me.Controls.Add(Me.CancelButton)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 252)
        Me.Name = "DatabaseTypeForm"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
