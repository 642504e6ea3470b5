Partial Class DatabaseConnectionWizardStep
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents UserDatabaseServerSelectionField As GalvaVik.DesignerUI.DatabaseServerSelection
    Friend WithEvents ConnectionPanelField As System.Windows.Forms.Panel
    Friend WithEvents ButtonsPanelField As System.Windows.Forms.Panel
    Friend WithEvents CancelButtonField As System.Windows.Forms.Button
    Friend WithEvents OkButtonField As System.Windows.Forms.Button
    Friend WithEvents HelpButtonField As System.Windows.Forms.Button
    Friend WithEvents ButtonsGroupField As System.Windows.Forms.GroupBox
    Friend WithEvents ConnectionsGroupField As System.Windows.Forms.GroupBox

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.ConnectionPanelField = New System.Windows.Forms.Panel()
        Me.ButtonsPanelField = New System.Windows.Forms.Panel()
        Me.CancelButtonField = New System.Windows.Forms.Button()
        Me.OkButtonField = New System.Windows.Forms.Button()
        Me.HelpButtonField = New System.Windows.Forms.Button()
        Me.ButtonsGroupField = New System.Windows.Forms.GroupBox()
        Me.ConnectionsGroupField = New System.Windows.Forms.GroupBox()
        Me.SuspendLayout()
        '
        'ConnectionPanelField
        '
        Me.ConnectionPanelField.Name = "ConnectionPanelField"
        Me.ConnectionPanelField.Location = New System.Drawing.Point(8, 8)
        Me.ConnectionPanelField.Size = New System.Drawing.Size(320, 96)
        Me.ConnectionPanelField.TabIndex = 0
        Me.Controls.Add(Me.ConnectionPanelField)
        '
        'ButtonsPanelField
        '
        Me.ButtonsPanelField.Name = "ButtonsPanelField"
        Me.ButtonsPanelField.Location = New System.Drawing.Point(8, 110)
        Me.ButtonsPanelField.Size = New System.Drawing.Size(320, 96)
        Me.ButtonsPanelField.TabIndex = 1
        Me.Controls.Add(Me.ButtonsPanelField)
        '
        'CancelButtonField
        '
        Me.CancelButtonField.Name = "CancelButtonField"
        Me.CancelButtonField.Location = New System.Drawing.Point(8, 212)
        Me.CancelButtonField.Size = New System.Drawing.Size(90, 24)
        Me.CancelButtonField.TabIndex = 2
        Me.CancelButtonField.Text = "Cancel"
        Me.Controls.Add(Me.CancelButtonField)
        '
        'OkButtonField
        '
        Me.OkButtonField.Name = "OkButtonField"
        Me.OkButtonField.Location = New System.Drawing.Point(8, 242)
        Me.OkButtonField.Size = New System.Drawing.Size(90, 24)
        Me.OkButtonField.TabIndex = 3
        Me.OkButtonField.Text = "Ok"
        Me.Controls.Add(Me.OkButtonField)
        '
        'HelpButtonField
        '
        Me.HelpButtonField.Name = "HelpButtonField"
        Me.HelpButtonField.Location = New System.Drawing.Point(8, 272)
        Me.HelpButtonField.Size = New System.Drawing.Size(90, 24)
        Me.HelpButtonField.TabIndex = 4
        Me.HelpButtonField.Text = "Help"
        Me.Controls.Add(Me.HelpButtonField)
        '
        'ButtonsGroupField
        '
        Me.ButtonsGroupField.Name = "ButtonsGroupField"
        Me.ButtonsGroupField.Location = New System.Drawing.Point(8, 302)
        Me.ButtonsGroupField.Size = New System.Drawing.Size(320, 96)
        Me.ButtonsGroupField.TabIndex = 5
        Me.ButtonsGroupField.Text = "Buttons Group"
        Me.Controls.Add(Me.ButtonsGroupField)
        '
        'ConnectionsGroupField
        '
        Me.ConnectionsGroupField.Name = "ConnectionsGroupField"
        Me.ConnectionsGroupField.Location = New System.Drawing.Point(8, 404)
        Me.ConnectionsGroupField.Size = New System.Drawing.Size(320, 96)
        Me.ConnectionsGroupField.TabIndex = 6
        Me.ConnectionsGroupField.Text = "Connections Group"
        Me.Controls.Add(Me.ConnectionsGroupField)
        '
        'DatabaseConnectionWizardStep
        '
        Me.UserDatabaseServerSelectionField = New GalvaVik.DesignerUI.DatabaseServerSelection()
        Me.UserDatabaseServerSelectionField.Name = "UserDatabaseServerSelectionField"
        Me.UserDatabaseServerSelectionField.Location = New System.Drawing.Point(8, 506)
        Me.UserDatabaseServerSelectionField.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.UserDatabaseServerSelectionField)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 514)
        Me.Name = "DatabaseConnectionWizardStep"
        Me.ResumeLayout(False)
    End Sub
End Class
