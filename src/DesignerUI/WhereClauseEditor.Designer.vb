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
		Friend WithEvents AddClauseButtonControl As System.Windows.Forms.Button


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
	        Me.AddClauseButtonControl = New System.Windows.Forms.Button()
	        Me.SuspendLayout()
	        '
	        'QueryInfoPanel: the query's name and the button that renames it
	        '
	        Me.QueryInfoPanel.Name = "QueryInfoPanel"
	        Me.QueryInfoPanel.Location = New System.Drawing.Point(8, 24)
	        Me.QueryInfoPanel.Size = New System.Drawing.Size(560, 28)
	        Me.QueryInfoPanel.TabIndex = 0
	        Me.QueryInfoPanel.Controls.Add(Me.QueryNameLabel)
	        Me.QueryInfoPanel.Controls.Add(Me.RenameQueryButtonControl)
	        Me.Controls.Add(Me.QueryInfoPanel)
	        '
	        'QueryNameLabel
	        '
	        Me.QueryNameLabel.Name = "QueryNameLabel"
	        Me.QueryNameLabel.Location = New System.Drawing.Point(0, 4)
	        Me.QueryNameLabel.Size = New System.Drawing.Size(440, 20)
	        Me.QueryNameLabel.TabIndex = 0
	        '
	        'RenameQueryButtonControl
	        '
	        Me.RenameQueryButtonControl.Name = "RenameQueryButtonControl"
	        Me.RenameQueryButtonControl.Location = New System.Drawing.Point(456, 0)
	        Me.RenameQueryButtonControl.Size = New System.Drawing.Size(100, 24)
	        Me.RenameQueryButtonControl.TabIndex = 1
	        Me.RenameQueryButtonControl.Text = "&Rename..."
	        '
	        'SelectRecordsPanelControl: "Select records from" and the query's tables
	        '
	        Me.SelectRecordsPanelControl.Name = "SelectRecordsPanelControl"
	        Me.SelectRecordsPanelControl.Location = New System.Drawing.Point(8, 56)
	        Me.SelectRecordsPanelControl.Size = New System.Drawing.Size(560, 24)
	        Me.SelectRecordsPanelControl.TabIndex = 1
	        Me.SelectRecordsPanelControl.Controls.Add(Me.SelectRecordsTextLabel)
	        Me.SelectRecordsPanelControl.Controls.Add(Me.RecordOrRecordsLabel)
	        Me.SelectRecordsPanelControl.Controls.Add(Me.SelectRecordsFromTextControl)
	        Me.SelectRecordsPanelControl.Controls.Add(Me.SelectRecordsTableNameControl)
	        Me.Controls.Add(Me.SelectRecordsPanelControl)
	        '
	        'SelectRecordsTextLabel
	        '
	        Me.SelectRecordsTextLabel.Name = "SelectRecordsTextLabel"
	        Me.SelectRecordsTextLabel.Location = New System.Drawing.Point(0, 4)
	        Me.SelectRecordsTextLabel.Size = New System.Drawing.Size(42, 20)
	        Me.SelectRecordsTextLabel.TabIndex = 0
	        Me.SelectRecordsTextLabel.Text = "Select"
	        '
	        'RecordOrRecordsLabel
	        '
	        Me.RecordOrRecordsLabel.Name = "RecordOrRecordsLabel"
	        Me.RecordOrRecordsLabel.Location = New System.Drawing.Point(42, 4)
	        Me.RecordOrRecordsLabel.Size = New System.Drawing.Size(52, 20)
	        Me.RecordOrRecordsLabel.TabIndex = 1
	        Me.RecordOrRecordsLabel.Text = "records"
	        '
	        'SelectRecordsFromTextControl
	        '
	        Me.SelectRecordsFromTextControl.Name = "SelectRecordsFromTextControl"
	        Me.SelectRecordsFromTextControl.Location = New System.Drawing.Point(94, 4)
	        Me.SelectRecordsFromTextControl.Size = New System.Drawing.Size(36, 20)
	        Me.SelectRecordsFromTextControl.TabIndex = 2
	        Me.SelectRecordsFromTextControl.Text = "from"
	        '
	        'SelectRecordsTableNameControl
	        '
	        Me.SelectRecordsTableNameControl.Name = "SelectRecordsTableNameControl"
	        Me.SelectRecordsTableNameControl.Location = New System.Drawing.Point(130, 4)
	        Me.SelectRecordsTableNameControl.Size = New System.Drawing.Size(430, 20)
	        Me.SelectRecordsTableNameControl.TabIndex = 3
	        Me.SelectRecordsTableNameControl.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
	        '
	        'WhereLabelControl
	        '
	        Me.WhereLabelControl.Name = "WhereLabelControl"
	        Me.WhereLabelControl.Location = New System.Drawing.Point(8, 84)
	        Me.WhereLabelControl.Size = New System.Drawing.Size(560, 20)
	        Me.WhereLabelControl.TabIndex = 2
	        Me.WhereLabelControl.Text = "WHERE"
	        Me.Controls.Add(Me.WhereLabelControl)
	        '
	        'WhereClausesPanelControl: one line a clause
	        '
	        Me.WhereClausesPanelControl.Name = "WhereClausesPanelControl"
	        Me.WhereClausesPanelControl.Location = New System.Drawing.Point(8, 104)
	        Me.WhereClausesPanelControl.Size = New System.Drawing.Size(560, 130)
	        Me.WhereClausesPanelControl.AutoScroll = True
	        Me.WhereClausesPanelControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
	        Me.WhereClausesPanelControl.BackColor = System.Drawing.SystemColors.Window
	        Me.WhereClausesPanelControl.TabIndex = 3
	        Me.Controls.Add(Me.WhereClausesPanelControl)
	        '
	        'AddClauseButtonControl
	        '
	        Me.AddClauseButtonControl.Name = AddButtonControlName
	        Me.AddClauseButtonControl.Location = New System.Drawing.Point(8, 240)
	        Me.AddClauseButtonControl.Size = New System.Drawing.Size(160, 24)
	        Me.AddClauseButtonControl.TabIndex = 4
	        Me.AddClauseButtonControl.Text = AddClauseButtonText
	        Me.Controls.Add(Me.AddClauseButtonControl)
	        '
	        'VpkPromptButtonControl: offered only where a query needs its key set by hand
	        '
	        Me.VpkPromptButtonControl.Name = "VpkPromptButtonControl"
	        Me.VpkPromptButtonControl.Location = New System.Drawing.Point(180, 240)
	        Me.VpkPromptButtonControl.Size = New System.Drawing.Size(160, 24)
	        Me.VpkPromptButtonControl.TabIndex = 5
	        Me.VpkPromptButtonControl.Text = "Virtual Primary &Key..."
	        Me.VpkPromptButtonControl.Visible = False
	        Me.Controls.Add(Me.VpkPromptButtonControl)
	        '
	        'VpkHelpPictureBoxControl
	        '
	        Me.VpkHelpPictureBoxControl.Name = "VpkHelpPictureBoxControl"
	        Me.VpkHelpPictureBoxControl.Location = New System.Drawing.Point(346, 244)
	        Me.VpkHelpPictureBoxControl.Size = New System.Drawing.Size(16, 16)
	        Me.VpkHelpPictureBoxControl.TabIndex = 6
	        Me.VpkHelpPictureBoxControl.Visible = False
	        Me.Controls.Add(Me.VpkHelpPictureBoxControl)
	        '
	        'WhereClauseEditor
	        '
	        Me.AutoScroll = True
	        Me.Size = New System.Drawing.Size(580, 270)
	        Me.Name = "WhereClauseEditor"
	        Me.ResumeLayout(False)
	    End Sub
	End Class
End Namespace
