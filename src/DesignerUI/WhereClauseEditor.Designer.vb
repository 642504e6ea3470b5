Namespace DesignerUI

	Partial Friend Class WhereClauseEditor
		Inherits System.Windows.Forms.UserControl

		'UserControl overrides dispose to clean up the component list.
		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso Components IsNot Nothing Then
				Components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		Friend Components As System.ComponentModel.IContainer

		Friend WithEvents WhereClausesPanelControl As System.Windows.Forms.Panel
		Friend WithEvents SelectRecordsPanelControl As System.Windows.Forms.Panel
		Friend WithEvents WhereLabelControl As System.Windows.Forms.Label
		Friend WithEvents SelectRecordsTableNameControl As System.Windows.Forms.Label
		Friend WithEvents SelectRecordsFromTextControl As System.Windows.Forms.Label
		Friend WithEvents RecordOrRecordsLabel As System.Windows.Forms.Label
		Friend WithEvents SelectRecordsTextLabel As System.Windows.Forms.Label
		Friend WithEvents QueryInfoPanel As System.Windows.Forms.Panel
		Friend WithEvents RenameQueryButtonControl As System.Windows.Forms.Button
		Friend WithEvents QueryNameLabel As System.Windows.Forms.Label
		Friend WithEvents VpkPromptButtonControl As System.Windows.Forms.Button
		Friend WithEvents ToolTipControl As System.Windows.Forms.ToolTip
		Friend WithEvents VpkHelpPictureBoxControl As System.Windows.Forms.PictureBox


	    Public Sub New()
	        MyBase.New()
	        'This call is required by the Windows Form Designer.
	        InitializeComponent()
	    End Sub

	    'Required by the Windows Form Designer: creates the controls the class uses.
	    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
	        Me.Components = New System.ComponentModel.Container()
	        Me.WhereClausesPanelControl = New System.Windows.Forms.Panel()
	        Me.SelectRecordsPanelControl = New System.Windows.Forms.Panel()
	        Me.WhereLabelControl = New System.Windows.Forms.Label()
	        Me.SelectRecordsTableNameControl = New System.Windows.Forms.Label()
	        Me.SelectRecordsFromTextControl = New System.Windows.Forms.Label()
	        Me.RecordOrRecordsLabel = New System.Windows.Forms.Label()
	        Me.SelectRecordsTextLabel = New System.Windows.Forms.Label()
	        Me.QueryInfoPanel = New System.Windows.Forms.Panel()
	        Me.RenameQueryButtonControl = New System.Windows.Forms.Button()
	        Me.QueryNameLabel = New System.Windows.Forms.Label()
	        Me.VpkPromptButtonControl = New System.Windows.Forms.Button()
	        Me.ToolTipControl = New System.Windows.Forms.ToolTip(Me.Components)
	        Me.VpkHelpPictureBoxControl = New System.Windows.Forms.PictureBox()
	        Me.SuspendLayout()
	        '
	        'WhereClausesPanelControl
	        '
	        Me.WhereClausesPanelControl.Name = "WhereClausesPanelControl"
	        Me.WhereClausesPanelControl.Location = New System.Drawing.Point(8, 8)
	        Me.WhereClausesPanelControl.Size = New System.Drawing.Size(320, 96)
	        Me.WhereClausesPanelControl.TabIndex = 0
	        Me.Controls.Add(Me.WhereClausesPanelControl)
	        '
	        'SelectRecordsPanelControl
	        '
	        Me.SelectRecordsPanelControl.Name = "SelectRecordsPanelControl"
	        Me.SelectRecordsPanelControl.Location = New System.Drawing.Point(8, 110)
	        Me.SelectRecordsPanelControl.Size = New System.Drawing.Size(320, 96)
	        Me.SelectRecordsPanelControl.TabIndex = 1
	        Me.Controls.Add(Me.SelectRecordsPanelControl)
	        '
	        'WhereLabelControl
	        '
	        Me.WhereLabelControl.Name = "WhereLabelControl"
	        Me.WhereLabelControl.Location = New System.Drawing.Point(8, 212)
	        Me.WhereLabelControl.Size = New System.Drawing.Size(320, 20)
	        Me.WhereLabelControl.TabIndex = 2
	        Me.WhereLabelControl.Text = "Where Label"
	        Me.Controls.Add(Me.WhereLabelControl)
	        '
	        'SelectRecordsTableNameControl
	        '
	        Me.SelectRecordsTableNameControl.Name = "SelectRecordsTableNameControl"
	        Me.SelectRecordsTableNameControl.Location = New System.Drawing.Point(8, 238)
	        Me.SelectRecordsTableNameControl.Size = New System.Drawing.Size(320, 20)
	        Me.SelectRecordsTableNameControl.TabIndex = 3
	        Me.SelectRecordsTableNameControl.Text = "Select Records Table Name"
	        Me.Controls.Add(Me.SelectRecordsTableNameControl)
	        '
	        'SelectRecordsFromTextControl
	        '
	        Me.SelectRecordsFromTextControl.Name = "SelectRecordsFromTextControl"
	        Me.SelectRecordsFromTextControl.Location = New System.Drawing.Point(8, 264)
	        Me.SelectRecordsFromTextControl.Size = New System.Drawing.Size(320, 20)
	        Me.SelectRecordsFromTextControl.TabIndex = 4
	        Me.SelectRecordsFromTextControl.Text = "Select Records From Text"
	        Me.Controls.Add(Me.SelectRecordsFromTextControl)
	        '
	        'RecordOrRecordsLabel
	        '
	        Me.RecordOrRecordsLabel.Name = "RecordOrRecordsLabel"
	        Me.RecordOrRecordsLabel.Location = New System.Drawing.Point(8, 290)
	        Me.RecordOrRecordsLabel.Size = New System.Drawing.Size(320, 20)
	        Me.RecordOrRecordsLabel.TabIndex = 5
	        Me.RecordOrRecordsLabel.Text = "Record Or Records"
	        Me.Controls.Add(Me.RecordOrRecordsLabel)
	        '
	        'SelectRecordsTextLabel
	        '
	        Me.SelectRecordsTextLabel.Name = "SelectRecordsTextLabel"
	        Me.SelectRecordsTextLabel.Location = New System.Drawing.Point(8, 316)
	        Me.SelectRecordsTextLabel.Size = New System.Drawing.Size(320, 20)
	        Me.SelectRecordsTextLabel.TabIndex = 6
	        Me.SelectRecordsTextLabel.Text = "Select Records Text"
	        Me.Controls.Add(Me.SelectRecordsTextLabel)
	        '
	        'QueryInfoPanel
	        '
	        Me.QueryInfoPanel.Name = "QueryInfoPanel"
	        Me.QueryInfoPanel.Location = New System.Drawing.Point(8, 342)
	        Me.QueryInfoPanel.Size = New System.Drawing.Size(320, 96)
	        Me.QueryInfoPanel.TabIndex = 7
	        Me.Controls.Add(Me.QueryInfoPanel)
	        '
	        'RenameQueryButtonControl
	        '
	        Me.RenameQueryButtonControl.Name = "RenameQueryButtonControl"
	        Me.RenameQueryButtonControl.Location = New System.Drawing.Point(8, 444)
	        Me.RenameQueryButtonControl.Size = New System.Drawing.Size(90, 24)
	        Me.RenameQueryButtonControl.TabIndex = 8
	        Me.RenameQueryButtonControl.Text = "Rename Query Button"
	        Me.Controls.Add(Me.RenameQueryButtonControl)
	        '
	        'QueryNameLabel
	        '
	        Me.QueryNameLabel.Name = "QueryNameLabel"
	        Me.QueryNameLabel.Location = New System.Drawing.Point(8, 474)
	        Me.QueryNameLabel.Size = New System.Drawing.Size(320, 20)
	        Me.QueryNameLabel.TabIndex = 9
	        Me.QueryNameLabel.Text = "Query Name"
	        Me.Controls.Add(Me.QueryNameLabel)
	        '
	        'VpkPromptButtonControl
	        '
	        Me.VpkPromptButtonControl.Name = "VpkPromptButtonControl"
	        Me.VpkPromptButtonControl.Location = New System.Drawing.Point(8, 500)
	        Me.VpkPromptButtonControl.Size = New System.Drawing.Size(90, 24)
	        Me.VpkPromptButtonControl.TabIndex = 10
	        Me.VpkPromptButtonControl.Text = "Vpk Prompt Button"
	        Me.Controls.Add(Me.VpkPromptButtonControl)
	        '
	        'VpkHelpPictureBoxControl
	        '
	        Me.VpkHelpPictureBoxControl.Name = "VpkHelpPictureBoxControl"
	        Me.VpkHelpPictureBoxControl.Location = New System.Drawing.Point(8, 530)
	        Me.VpkHelpPictureBoxControl.Size = New System.Drawing.Size(16, 16)
	        Me.VpkHelpPictureBoxControl.TabIndex = 11
	        Me.Controls.Add(Me.VpkHelpPictureBoxControl)
	        '
	        'WhereClauseEditor
	        '
	        Me.AutoScroll = True
	        Me.Size = New System.Drawing.Size(480, 560)
	        Me.Name = "WhereClauseEditor"
	        Me.ResumeLayout(False)
	    End Sub
	End Class
End Namespace
