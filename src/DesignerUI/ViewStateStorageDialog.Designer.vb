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
    Friend WithEvents EnterpriseOnlyNoticeField As EditionNoticeLabel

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
        Me.EnterpriseOnlyNoticeField = New EditionNoticeLabel()
        Me.SuspendLayout()
        '
        'TuningPanelField
        '
        Me.TuningPanelField.Name = "TuningPanelField"
        Me.TuningPanelField.Location = New System.Drawing.Point(12, 60)
        Me.TuningPanelField.Size = New System.Drawing.Size(436, 290)
        Me.TuningPanelField.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TuningPanelField.TabIndex = 0
        Me.Controls.Add(Me.TuningPanelField)
        '
        'DatabaseLabelField
        '
        Me.DatabaseLabelField.Name = "DatabaseLabelField"
        Me.DatabaseLabelField.Location = New System.Drawing.Point(28, 250)
        Me.DatabaseLabelField.Size = New System.Drawing.Size(400, 30)
        Me.DatabaseLabelField.TabIndex = 1
        Me.DatabaseLabelField.Text = "In a database, through SQL Server session state; its connection string is added to Web.config by hand."
        Me.TuningPanelField.Controls.Add(Me.DatabaseLabelField)
        '
        'DatabaseButtonField
        '
        Me.DatabaseButtonField.Name = "DatabaseButtonField"
        Me.DatabaseButtonField.Location = New System.Drawing.Point(10, 230)
        Me.DatabaseButtonField.Size = New System.Drawing.Size(400, 20)
        Me.DatabaseButtonField.TabIndex = 2
        Me.DatabaseButtonField.Text = "Database"
        Me.TuningPanelField.Controls.Add(Me.DatabaseButtonField)
        '
        'FileLabelField
        '
        Me.FileLabelField.Name = "FileLabelField"
        Me.FileLabelField.Location = New System.Drawing.Point(28, 194)
        Me.FileLabelField.Size = New System.Drawing.Size(400, 30)
        Me.FileLabelField.TabIndex = 3
        Me.FileLabelField.Text = "In files on the web server's disk."
        Me.TuningPanelField.Controls.Add(Me.FileLabelField)
        '
        'FileButtonField
        '
        Me.FileButtonField.Name = "FileButtonField"
        Me.FileButtonField.Location = New System.Drawing.Point(10, 174)
        Me.FileButtonField.Size = New System.Drawing.Size(400, 20)
        Me.FileButtonField.TabIndex = 4
        Me.FileButtonField.Text = "File"
        Me.TuningPanelField.Controls.Add(Me.FileButtonField)
        '
        'SessionLabelField
        '
        Me.SessionLabelField.Name = "SessionLabelField"
        Me.SessionLabelField.Location = New System.Drawing.Point(28, 82)
        Me.SessionLabelField.Size = New System.Drawing.Size(400, 30)
        Me.SessionLabelField.TabIndex = 5
        Me.SessionLabelField.Text = "In the user's session on the web server."
        Me.TuningPanelField.Controls.Add(Me.SessionLabelField)
        '
        'SessionButtonField
        '
        Me.SessionButtonField.Name = "SessionButtonField"
        Me.SessionButtonField.Location = New System.Drawing.Point(10, 62)
        Me.SessionButtonField.Size = New System.Drawing.Size(400, 20)
        Me.SessionButtonField.TabIndex = 6
        Me.SessionButtonField.Text = "Session"
        Me.TuningPanelField.Controls.Add(Me.SessionButtonField)
        '
        'PageLabelField
        '
        Me.PageLabelField.Name = "PageLabelField"
        Me.PageLabelField.Location = New System.Drawing.Point(28, 26)
        Me.PageLabelField.Size = New System.Drawing.Size(400, 30)
        Me.PageLabelField.TabIndex = 7
        Me.PageLabelField.Text = "In a hidden field of each page, sent to the browser and back with every request, as ASP.NET does by default."
        Me.TuningPanelField.Controls.Add(Me.PageLabelField)
        '
        'PageButton
        '
        Me.PageButton.Name = "PageButton"
        Me.PageButton.Location = New System.Drawing.Point(10, 6)
        Me.PageButton.Size = New System.Drawing.Size(400, 20)
        Me.PageButton.TabIndex = 8
        Me.PageButton.Text = "Page (default)"
        Me.TuningPanelField.Controls.Add(Me.PageButton)
        '
        'ViewLabelField
        '
        Me.ViewLabelField.Name = "ViewLabelField"
        Me.ViewLabelField.Location = New System.Drawing.Point(12, 10)
        Me.ViewLabelField.Size = New System.Drawing.Size(436, 44)
        Me.ViewLabelField.TabIndex = 9
        Me.ViewLabelField.Text = "Choose where the application keeps the view state of its pages. Kept on the web server, it no longer travels to the browser and back, so pages are smaller and post back faster."
        Me.Controls.Add(Me.ViewLabelField)
        '
        'OkButtonField
        '
        Me.OkButtonField.Name = "OkButtonField"
        Me.OkButtonField.Location = New System.Drawing.Point(211, 360)
        Me.OkButtonField.Size = New System.Drawing.Size(75, 24)
        Me.OkButtonField.TabIndex = 10
        Me.OkButtonField.Text = "OK"
        Me.Controls.Add(Me.OkButtonField)
        '
        'CancelButtonField
        '
        Me.CancelButtonField.Name = "CancelButtonField"
        Me.CancelButtonField.Location = New System.Drawing.Point(292, 360)
        Me.CancelButtonField.Size = New System.Drawing.Size(75, 24)
        Me.CancelButtonField.TabIndex = 11
        Me.CancelButtonField.Text = "Cancel"
        Me.Controls.Add(Me.CancelButtonField)
        '
        'HelpButtonField
        '
        Me.HelpButtonField.Name = "HelpButtonField"
        Me.HelpButtonField.Location = New System.Drawing.Point(373, 360)
        Me.HelpButtonField.Size = New System.Drawing.Size(75, 24)
        Me.HelpButtonField.TabIndex = 12
        Me.HelpButtonField.Text = "Help"
        Me.Controls.Add(Me.HelpButtonField)
        '
        'CacheButtonField
        '
        Me.CacheButtonField.Name = "CacheButtonField"
        Me.CacheButtonField.Location = New System.Drawing.Point(10, 118)
        Me.CacheButtonField.Size = New System.Drawing.Size(400, 20)
        Me.CacheButtonField.TabIndex = 13
        Me.CacheButtonField.Text = "Cache"
        Me.TuningPanelField.Controls.Add(Me.CacheButtonField)
        '
        'CacheLabel
        '
        Me.CacheLabel.Name = "CacheLabel"
        Me.CacheLabel.Location = New System.Drawing.Point(28, 138)
        Me.CacheLabel.Size = New System.Drawing.Size(400, 30)
        Me.CacheLabel.TabIndex = 14
        Me.CacheLabel.Text = "In the ASP.NET cache of the web server."
        Me.TuningPanelField.Controls.Add(Me.CacheLabel)
        '
        'EnterpriseOnlyNoticeField
        '
        Me.EnterpriseOnlyNoticeField.Name = "EnterpriseOnlyNoticeField"
        Me.EnterpriseOnlyNoticeField.Location = New System.Drawing.Point(12, 356)
        Me.EnterpriseOnlyNoticeField.Size = New System.Drawing.Size(190, 24)
        Me.EnterpriseOnlyNoticeField.Visible = False
        Me.EnterpriseOnlyNoticeField.TabIndex = 15
        Me.Controls.Add(Me.EnterpriseOnlyNoticeField)
        '
        'ViewStateStorageDialog
        '
        Me.AcceptButton = Me.OkButtonField
        Me.CancelButton = Me.CancelButtonField
        Me.ClientSize = New System.Drawing.Size(460, 396)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "ViewStateStorageDialog"
        Me.Text = "Performance Tuning"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
