Namespace DesignerUI

    Partial Class DataBindingEditor

        'Component overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Component Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents SelectRecordsFromTextLabelControl As System.Windows.Forms.Label
        Friend WithEvents RecordOrRecordsLabelControl As System.Windows.Forms.Label
        Friend WithEvents WhereLabelControl As System.Windows.Forms.Label
        Friend WithEvents AddOrSelectPanelControl As System.Windows.Forms.Panel
        Friend WithEvents SelectRecordsPanelControl As System.Windows.Forms.Panel
        Friend WithEvents SelectRecordsText1LabelControl As System.Windows.Forms.Label
        Friend WithEvents DbTableGroupControl As GalvaVik.ConnectionSettingsControl
        Friend WithEvents DbAddTableGroupControl As GalvaVik.ConnectionSettingsControl
        Friend WithEvents WhereClausesPanelControl As System.Windows.Forms.Panel
        Friend WithEvents AddRecordRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents SelectRecordsRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents AddRecordText3LabelControl As System.Windows.Forms.Label
        Friend WithEvents AddRecordToolTipControl As InfoIconControl
        Friend WithEvents AddRecordText2LabelControl As System.Windows.Forms.Label
        Friend WithEvents AddRecordPanelControl As System.Windows.Forms.Panel
        Friend WithEvents AddRecordText1LabelControl As System.Windows.Forms.Label


        Public Sub New()
            MyBase.New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.SelectRecordsFromTextLabelControl = New System.Windows.Forms.Label()
            Me.RecordOrRecordsLabelControl = New System.Windows.Forms.Label()
            Me.WhereLabelControl = New System.Windows.Forms.Label()
            Me.AddOrSelectPanelControl = New System.Windows.Forms.Panel()
            Me.SelectRecordsPanelControl = New System.Windows.Forms.Panel()
            Me.SelectRecordsText1LabelControl = New System.Windows.Forms.Label()
            Me.WhereClausesPanelControl = New System.Windows.Forms.Panel()
            Me.AddRecordRadioControl = New System.Windows.Forms.RadioButton()
            Me.SelectRecordsRadioControl = New System.Windows.Forms.RadioButton()
            Me.AddRecordText3LabelControl = New System.Windows.Forms.Label()
            Me.AddRecordToolTipControl = New InfoIconControl()
            Me.AddRecordText2LabelControl = New System.Windows.Forms.Label()
            Me.AddRecordPanelControl = New System.Windows.Forms.Panel()
            Me.AddRecordText1LabelControl = New System.Windows.Forms.Label()
            Me.SuspendLayout()
            '
            'SelectRecordsFromTextLabelControl
            '
            Me.SelectRecordsFromTextLabelControl.Name = "SelectRecordsFromTextLabelControl"
            Me.SelectRecordsFromTextLabelControl.Location = New System.Drawing.Point(8, 8)
            Me.SelectRecordsFromTextLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.SelectRecordsFromTextLabelControl.TabIndex = 0
            Me.SelectRecordsFromTextLabelControl.Text = "Select Records From Text Label"
            Me.Controls.Add(Me.SelectRecordsFromTextLabelControl)
            '
            'RecordOrRecordsLabelControl
            '
            Me.RecordOrRecordsLabelControl.Name = "RecordOrRecordsLabelControl"
            Me.RecordOrRecordsLabelControl.Location = New System.Drawing.Point(8, 34)
            Me.RecordOrRecordsLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.RecordOrRecordsLabelControl.TabIndex = 1
            Me.RecordOrRecordsLabelControl.Text = "Record Or Records Label"
            Me.Controls.Add(Me.RecordOrRecordsLabelControl)
            '
            'WhereLabelControl
            '
            Me.WhereLabelControl.Name = "WhereLabelControl"
            Me.WhereLabelControl.Location = New System.Drawing.Point(8, 60)
            Me.WhereLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.WhereLabelControl.TabIndex = 2
            Me.WhereLabelControl.Text = "Where Label"
            Me.Controls.Add(Me.WhereLabelControl)
            '
            'AddOrSelectPanelControl
            '
            Me.AddOrSelectPanelControl.Name = "AddOrSelectPanelControl"
            Me.AddOrSelectPanelControl.Location = New System.Drawing.Point(8, 86)
            Me.AddOrSelectPanelControl.Size = New System.Drawing.Size(320, 96)
            Me.AddOrSelectPanelControl.TabIndex = 3
            Me.Controls.Add(Me.AddOrSelectPanelControl)
            '
            'SelectRecordsPanelControl
            '
            Me.SelectRecordsPanelControl.Name = "SelectRecordsPanelControl"
            Me.SelectRecordsPanelControl.Location = New System.Drawing.Point(8, 188)
            Me.SelectRecordsPanelControl.Size = New System.Drawing.Size(320, 96)
            Me.SelectRecordsPanelControl.TabIndex = 4
            Me.Controls.Add(Me.SelectRecordsPanelControl)
            '
            'SelectRecordsText1LabelControl
            '
            Me.SelectRecordsText1LabelControl.Name = "SelectRecordsText1LabelControl"
            Me.SelectRecordsText1LabelControl.Location = New System.Drawing.Point(8, 290)
            Me.SelectRecordsText1LabelControl.Size = New System.Drawing.Size(320, 20)
            Me.SelectRecordsText1LabelControl.TabIndex = 5
            Me.SelectRecordsText1LabelControl.Text = "Select Records Text1 Label"
            Me.Controls.Add(Me.SelectRecordsText1LabelControl)
            '
            'WhereClausesPanelControl
            '
            Me.WhereClausesPanelControl.Name = "WhereClausesPanelControl"
            Me.WhereClausesPanelControl.Location = New System.Drawing.Point(8, 316)
            Me.WhereClausesPanelControl.Size = New System.Drawing.Size(320, 96)
            Me.WhereClausesPanelControl.TabIndex = 6
            Me.Controls.Add(Me.WhereClausesPanelControl)
            '
            'AddRecordRadioControl
            '
            Me.AddRecordRadioControl.Name = "AddRecordRadioControl"
            Me.AddRecordRadioControl.Location = New System.Drawing.Point(8, 418)
            Me.AddRecordRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.AddRecordRadioControl.TabIndex = 7
            Me.AddRecordRadioControl.Text = "Add Record Radio"
            Me.Controls.Add(Me.AddRecordRadioControl)
            '
            'SelectRecordsRadioControl
            '
            Me.SelectRecordsRadioControl.Name = "SelectRecordsRadioControl"
            Me.SelectRecordsRadioControl.Location = New System.Drawing.Point(8, 444)
            Me.SelectRecordsRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.SelectRecordsRadioControl.TabIndex = 8
            Me.SelectRecordsRadioControl.Text = "Select Records Radio"
            Me.Controls.Add(Me.SelectRecordsRadioControl)
            '
            'AddRecordText3LabelControl
            '
            Me.AddRecordText3LabelControl.Name = "AddRecordText3LabelControl"
            Me.AddRecordText3LabelControl.Location = New System.Drawing.Point(8, 470)
            Me.AddRecordText3LabelControl.Size = New System.Drawing.Size(320, 20)
            Me.AddRecordText3LabelControl.TabIndex = 9
            Me.AddRecordText3LabelControl.Text = "Add Record Text3 Label"
            Me.Controls.Add(Me.AddRecordText3LabelControl)
            '
            'AddRecordToolTipControl
            '
            Me.AddRecordToolTipControl.Name = "AddRecordToolTipControl"
            Me.AddRecordToolTipControl.Location = New System.Drawing.Point(8, 496)
            Me.AddRecordToolTipControl.Size = New System.Drawing.Size(16, 16)
            Me.AddRecordToolTipControl.TabIndex = 10
            Me.Controls.Add(Me.AddRecordToolTipControl)
            '
            'AddRecordText2LabelControl
            '
            Me.AddRecordText2LabelControl.Name = "AddRecordText2LabelControl"
            Me.AddRecordText2LabelControl.Location = New System.Drawing.Point(8, 518)
            Me.AddRecordText2LabelControl.Size = New System.Drawing.Size(320, 20)
            Me.AddRecordText2LabelControl.TabIndex = 11
            Me.AddRecordText2LabelControl.Text = "Add Record Text2 Label"
            Me.Controls.Add(Me.AddRecordText2LabelControl)
            '
            'AddRecordPanelControl
            '
            Me.AddRecordPanelControl.Name = "AddRecordPanelControl"
            Me.AddRecordPanelControl.Location = New System.Drawing.Point(8, 544)
            Me.AddRecordPanelControl.Size = New System.Drawing.Size(320, 96)
            Me.AddRecordPanelControl.TabIndex = 12
            Me.Controls.Add(Me.AddRecordPanelControl)
            '
            'AddRecordText1LabelControl
            '
            Me.AddRecordText1LabelControl.Name = "AddRecordText1LabelControl"
            Me.AddRecordText1LabelControl.Location = New System.Drawing.Point(8, 646)
            Me.AddRecordText1LabelControl.Size = New System.Drawing.Size(320, 20)
            Me.AddRecordText1LabelControl.TabIndex = 13
            Me.AddRecordText1LabelControl.Text = "Add Record Text1 Label"
            Me.Controls.Add(Me.AddRecordText1LabelControl)
            '
            'DataBindingEditor
            '
            Me.DbTableGroupControl = New GalvaVik.ConnectionSettingsControl()
            Me.DbTableGroupControl.Name = "DbTableGroupControl"
            Me.DbTableGroupControl.Location = New System.Drawing.Point(8, 672)
            Me.DbTableGroupControl.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.DbTableGroupControl)
            Me.DbAddTableGroupControl = New GalvaVik.ConnectionSettingsControl()
            Me.DbAddTableGroupControl.Name = "DbAddTableGroupControl"
            Me.DbAddTableGroupControl.Location = New System.Drawing.Point(8, 774)
            Me.DbAddTableGroupControl.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.DbAddTableGroupControl)
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 640)
            Me.Name = "DataBindingEditor"
            Me.ResumeLayout(False)
        End Sub
    End Class

End Namespace
