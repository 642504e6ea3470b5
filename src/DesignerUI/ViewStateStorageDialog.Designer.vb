Option Strict Off
Option Explicit On

Namespace DesignerUI
Partial Friend Class ViewStateStorageDialog
#Region "Mandatory Windows Fields - Do not Delete"
    Friend _components As System.ComponentModel.IContainer

#End Region

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents TuningPanelField As Panel
    Friend WithEvents DatabaseLabelField As System.Windows.Forms.Label
    Friend WithEvents DatabaseButtonField As RadioButton
    Friend WithEvents FileLabelField As System.Windows.Forms.Label
    Friend WithEvents FileButtonField As RadioButton
    Friend WithEvents SessionLabelField As System.Windows.Forms.Label
    Friend WithEvents SessionButtonField As RadioButton
    Friend WithEvents PageLabelField As System.Windows.Forms.Label
    Friend WithEvents PageButton As RadioButton
    Friend WithEvents ViewLabelField As System.Windows.Forms.Label
    Friend WithEvents OkButtonField As System.Windows.Forms.Button
    Friend WithEvents CancelButtonField As System.Windows.Forms.Button
    Friend WithEvents HelpButtonField As System.Windows.Forms.Button
    Friend WithEvents CacheButtonField As RadioButton
    Friend WithEvents CacheLabel As System.Windows.Forms.Label
    Friend WithEvents EnterpriseOnlyNoticeField As AAAAAU

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.TuningPanelField = New Panel()
        Me.DatabaseLabelField = New System.Windows.Forms.Label()
        Me.DatabaseButtonField = New RadioButton()
        Me.FileLabelField = New System.Windows.Forms.Label()
        Me.FileButtonField = New RadioButton()
        Me.SessionLabelField = New System.Windows.Forms.Label()
        Me.SessionButtonField = New RadioButton()
        Me.PageLabelField = New System.Windows.Forms.Label()
        Me.PageButton = New RadioButton()
        Me.ViewLabelField = New System.Windows.Forms.Label()
        Me.OkButtonField = New System.Windows.Forms.Button()
        Me.CancelButtonField = New System.Windows.Forms.Button()
        Me.HelpButtonField = New System.Windows.Forms.Button()
        Me.CacheButtonField = New RadioButton()
        Me.CacheLabel = New System.Windows.Forms.Label()
        Me.EnterpriseOnlyNoticeField = New AAAAAU()
        Me.SuspendLayout()
        '
        'TuningPanelField
        '
        Me.TuningPanelField.Name = "TuningPanelField"
        Me.TuningPanelField.Location = New System.Drawing.Point(8, 8)
        Me.TuningPanelField.Size = New System.Drawing.Size(320, 96)
        Me.TuningPanelField.TabIndex = 0
        Me.Controls.Add(Me.TuningPanelField)
        '
        'DatabaseLabelField
        '
        Me.DatabaseLabelField.Name = "DatabaseLabelField"
        Me.DatabaseLabelField.Location = New System.Drawing.Point(8, 110)
        Me.DatabaseLabelField.Size = New System.Drawing.Size(320, 20)
        Me.DatabaseLabelField.TabIndex = 1
        Me.DatabaseLabelField.Text = "Database"
        Me.Controls.Add(Me.DatabaseLabelField)
        '
        'DatabaseButtonField
        '
        Me.DatabaseButtonField.Name = "DatabaseButtonField"
        Me.DatabaseButtonField.Location = New System.Drawing.Point(8, 136)
        Me.DatabaseButtonField.Size = New System.Drawing.Size(320, 20)
        Me.DatabaseButtonField.TabIndex = 2
        Me.DatabaseButtonField.Text = "Database"
        Me.Controls.Add(Me.DatabaseButtonField)
        '
        'FileLabelField
        '
        Me.FileLabelField.Name = "FileLabelField"
        Me.FileLabelField.Location = New System.Drawing.Point(8, 162)
        Me.FileLabelField.Size = New System.Drawing.Size(320, 20)
        Me.FileLabelField.TabIndex = 3
        Me.FileLabelField.Text = "File"
        Me.Controls.Add(Me.FileLabelField)
        '
        'FileButtonField
        '
        Me.FileButtonField.Name = "FileButtonField"
        Me.FileButtonField.Location = New System.Drawing.Point(8, 188)
        Me.FileButtonField.Size = New System.Drawing.Size(320, 20)
        Me.FileButtonField.TabIndex = 4
        Me.FileButtonField.Text = "File"
        Me.Controls.Add(Me.FileButtonField)
        '
        'SessionLabelField
        '
        Me.SessionLabelField.Name = "SessionLabelField"
        Me.SessionLabelField.Location = New System.Drawing.Point(8, 214)
        Me.SessionLabelField.Size = New System.Drawing.Size(320, 20)
        Me.SessionLabelField.TabIndex = 5
        Me.SessionLabelField.Text = "Session"
        Me.Controls.Add(Me.SessionLabelField)
        '
        'SessionButtonField
        '
        Me.SessionButtonField.Name = "SessionButtonField"
        Me.SessionButtonField.Location = New System.Drawing.Point(8, 240)
        Me.SessionButtonField.Size = New System.Drawing.Size(320, 20)
        Me.SessionButtonField.TabIndex = 6
        Me.SessionButtonField.Text = "Session"
        Me.Controls.Add(Me.SessionButtonField)
        '
        'PageLabelField
        '
        Me.PageLabelField.Name = "PageLabelField"
        Me.PageLabelField.Location = New System.Drawing.Point(8, 266)
        Me.PageLabelField.Size = New System.Drawing.Size(320, 20)
        Me.PageLabelField.TabIndex = 7
        Me.PageLabelField.Text = "Page"
        Me.Controls.Add(Me.PageLabelField)
        '
        'PageButton
        '
        Me.PageButton.Name = "PageButton"
        Me.PageButton.Location = New System.Drawing.Point(8, 292)
        Me.PageButton.Size = New System.Drawing.Size(320, 20)
        Me.PageButton.TabIndex = 8
        Me.PageButton.Text = "Page"
        Me.Controls.Add(Me.PageButton)
        '
        'ViewLabelField
        '
        Me.ViewLabelField.Name = "ViewLabelField"
        Me.ViewLabelField.Location = New System.Drawing.Point(8, 318)
        Me.ViewLabelField.Size = New System.Drawing.Size(320, 20)
        Me.ViewLabelField.TabIndex = 9
        Me.ViewLabelField.Text = "View"
        Me.Controls.Add(Me.ViewLabelField)
        '
        'OkButtonField
        '
        Me.OkButtonField.Name = "OkButtonField"
        Me.OkButtonField.Location = New System.Drawing.Point(8, 344)
        Me.OkButtonField.Size = New System.Drawing.Size(90, 24)
        Me.OkButtonField.TabIndex = 10
        Me.OkButtonField.Text = "Ok"
        Me.Controls.Add(Me.OkButtonField)
        '
        'CancelButtonField
        '
        Me.CancelButtonField.Name = "CancelButtonField"
        Me.CancelButtonField.Location = New System.Drawing.Point(8, 374)
        Me.CancelButtonField.Size = New System.Drawing.Size(90, 24)
        Me.CancelButtonField.TabIndex = 11
        Me.CancelButtonField.Text = "Cancel"
        Me.Controls.Add(Me.CancelButtonField)
        '
        'HelpButtonField
        '
        Me.HelpButtonField.Name = "HelpButtonField"
        Me.HelpButtonField.Location = New System.Drawing.Point(8, 404)
        Me.HelpButtonField.Size = New System.Drawing.Size(90, 24)
        Me.HelpButtonField.TabIndex = 12
        Me.HelpButtonField.Text = "Help"
        Me.Controls.Add(Me.HelpButtonField)
        '
        'CacheButtonField
        '
        Me.CacheButtonField.Name = "CacheButtonField"
        Me.CacheButtonField.Location = New System.Drawing.Point(8, 434)
        Me.CacheButtonField.Size = New System.Drawing.Size(320, 20)
        Me.CacheButtonField.TabIndex = 13
        Me.CacheButtonField.Text = "Cache"
        Me.Controls.Add(Me.CacheButtonField)
        '
        'CacheLabel
        '
        Me.CacheLabel.Name = "CacheLabel"
        Me.CacheLabel.Location = New System.Drawing.Point(8, 460)
        Me.CacheLabel.Size = New System.Drawing.Size(320, 20)
        Me.CacheLabel.TabIndex = 14
        Me.CacheLabel.Text = "Cache"
        Me.Controls.Add(Me.CacheLabel)
        '
        'EnterpriseOnlyNoticeField
        '
        Me.EnterpriseOnlyNoticeField.Name = "EnterpriseOnlyNoticeField"
        Me.EnterpriseOnlyNoticeField.Location = New System.Drawing.Point(8, 486)
        Me.EnterpriseOnlyNoticeField.Size = New System.Drawing.Size(320, 20)
        Me.EnterpriseOnlyNoticeField.TabIndex = 15
        Me.Controls.Add(Me.EnterpriseOnlyNoticeField)
        '
        'ViewStateStorageDialog
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 520)
        Me.Name = "ViewStateStorageDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
