Namespace DesignerUI

    Partial Class SendEmailForm
        Inherits BaseForm

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents ToButtonControl As System.Windows.Forms.Button
        Friend WithEvents ToTextBoxControl As System.Windows.Forms.TextBox
        Friend WithEvents FromButtonControl As System.Windows.Forms.Button
        Friend WithEvents FromTextBoxControl As System.Windows.Forms.TextBox
        Friend WithEvents CcButtonControl As System.Windows.Forms.Button
        Friend WithEvents BccTextBoxControl As System.Windows.Forms.TextBox
        Friend WithEvents CcTextBoxControl As System.Windows.Forms.TextBox
        Friend WithEvents BccButtonControl As System.Windows.Forms.Button
        Friend WithEvents SendEmailPanelControl As System.Windows.Forms.Panel
        Friend WithEvents SendEmailLabelControl As System.Windows.Forms.Label
        Friend WithEvents RecordSelectionPanelControl As System.Windows.Forms.Panel
        Friend WithEvents SelectedRecordsRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents CurrentRecordRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents AllRecordsRadioControl As System.Windows.Forms.RadioButton

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing Then If Not (components Is Nothing) Then components.Dispose()
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub


        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.ToButtonControl = New System.Windows.Forms.Button()
            Me.ToTextBoxControl = New System.Windows.Forms.TextBox()
            Me.FromButtonControl = New System.Windows.Forms.Button()
            Me.FromTextBoxControl = New System.Windows.Forms.TextBox()
            Me.CcButtonControl = New System.Windows.Forms.Button()
            Me.BccTextBoxControl = New System.Windows.Forms.TextBox()
            Me.CcTextBoxControl = New System.Windows.Forms.TextBox()
            Me.BccButtonControl = New System.Windows.Forms.Button()
            Me.SendEmailPanelControl = New System.Windows.Forms.Panel()
            Me.SendEmailLabelControl = New System.Windows.Forms.Label()
            Me.RecordSelectionPanelControl = New System.Windows.Forms.Panel()
            Me.SelectedRecordsRadioControl = New System.Windows.Forms.RadioButton()
            Me.CurrentRecordRadioControl = New System.Windows.Forms.RadioButton()
            Me.AllRecordsRadioControl = New System.Windows.Forms.RadioButton()
            Me.SuspendLayout()
            '
            'ToButtonControl
            '
            Me.ToButtonControl.Name = "ToButtonControl"
            Me.ToButtonControl.Location = New System.Drawing.Point(8, 8)
            Me.ToButtonControl.Size = New System.Drawing.Size(90, 24)
            Me.ToButtonControl.TabIndex = 0
            Me.ToButtonControl.Text = "To Button"
            Me.Controls.Add(Me.ToButtonControl)
            '
            'ToTextBoxControl
            '
            Me.ToTextBoxControl.Name = "ToTextBoxControl"
            Me.ToTextBoxControl.Location = New System.Drawing.Point(8, 38)
            Me.ToTextBoxControl.Size = New System.Drawing.Size(320, 20)
            Me.ToTextBoxControl.TabIndex = 1
            Me.Controls.Add(Me.ToTextBoxControl)
            '
            'FromButtonControl
            '
            Me.FromButtonControl.Name = "FromButtonControl"
            Me.FromButtonControl.Location = New System.Drawing.Point(8, 64)
            Me.FromButtonControl.Size = New System.Drawing.Size(90, 24)
            Me.FromButtonControl.TabIndex = 2
            Me.FromButtonControl.Text = "From Button"
            Me.Controls.Add(Me.FromButtonControl)
            '
            'FromTextBoxControl
            '
            Me.FromTextBoxControl.Name = "FromTextBoxControl"
            Me.FromTextBoxControl.Location = New System.Drawing.Point(8, 94)
            Me.FromTextBoxControl.Size = New System.Drawing.Size(320, 20)
            Me.FromTextBoxControl.TabIndex = 3
            Me.Controls.Add(Me.FromTextBoxControl)
            '
            'CcButtonControl
            '
            Me.CcButtonControl.Name = "CcButtonControl"
            Me.CcButtonControl.Location = New System.Drawing.Point(8, 120)
            Me.CcButtonControl.Size = New System.Drawing.Size(90, 24)
            Me.CcButtonControl.TabIndex = 4
            Me.CcButtonControl.Text = "Cc Button"
            Me.Controls.Add(Me.CcButtonControl)
            '
            'BccTextBoxControl
            '
            Me.BccTextBoxControl.Name = "BccTextBoxControl"
            Me.BccTextBoxControl.Location = New System.Drawing.Point(8, 150)
            Me.BccTextBoxControl.Size = New System.Drawing.Size(320, 20)
            Me.BccTextBoxControl.TabIndex = 5
            Me.Controls.Add(Me.BccTextBoxControl)
            '
            'CcTextBoxControl
            '
            Me.CcTextBoxControl.Name = "CcTextBoxControl"
            Me.CcTextBoxControl.Location = New System.Drawing.Point(8, 176)
            Me.CcTextBoxControl.Size = New System.Drawing.Size(320, 20)
            Me.CcTextBoxControl.TabIndex = 6
            Me.Controls.Add(Me.CcTextBoxControl)
            '
            'BccButtonControl
            '
            Me.BccButtonControl.Name = "BccButtonControl"
            Me.BccButtonControl.Location = New System.Drawing.Point(8, 202)
            Me.BccButtonControl.Size = New System.Drawing.Size(90, 24)
            Me.BccButtonControl.TabIndex = 7
            Me.BccButtonControl.Text = "Bcc Button"
            Me.Controls.Add(Me.BccButtonControl)
            '
            'SendEmailPanelControl
            '
            Me.SendEmailPanelControl.Name = "SendEmailPanelControl"
            Me.SendEmailPanelControl.Location = New System.Drawing.Point(8, 232)
            Me.SendEmailPanelControl.Size = New System.Drawing.Size(320, 96)
            Me.SendEmailPanelControl.TabIndex = 8
            Me.Controls.Add(Me.SendEmailPanelControl)
            '
            'SendEmailLabelControl
            '
            Me.SendEmailLabelControl.Name = "SendEmailLabelControl"
            Me.SendEmailLabelControl.Location = New System.Drawing.Point(8, 334)
            Me.SendEmailLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.SendEmailLabelControl.TabIndex = 9
            Me.SendEmailLabelControl.Text = "Send Email Label"
            Me.Controls.Add(Me.SendEmailLabelControl)
            '
            'RecordSelectionPanelControl
            '
            Me.RecordSelectionPanelControl.Name = "RecordSelectionPanelControl"
            Me.RecordSelectionPanelControl.Location = New System.Drawing.Point(8, 360)
            Me.RecordSelectionPanelControl.Size = New System.Drawing.Size(320, 96)
            Me.RecordSelectionPanelControl.TabIndex = 10
            Me.Controls.Add(Me.RecordSelectionPanelControl)
            '
            'SelectedRecordsRadioControl
            '
            Me.SelectedRecordsRadioControl.Name = "SelectedRecordsRadioControl"
            Me.SelectedRecordsRadioControl.Location = New System.Drawing.Point(8, 462)
            Me.SelectedRecordsRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.SelectedRecordsRadioControl.TabIndex = 11
            Me.SelectedRecordsRadioControl.Text = "Selected Records Radio"
            Me.Controls.Add(Me.SelectedRecordsRadioControl)
            '
            'CurrentRecordRadioControl
            '
            Me.CurrentRecordRadioControl.Name = "CurrentRecordRadioControl"
            Me.CurrentRecordRadioControl.Location = New System.Drawing.Point(8, 488)
            Me.CurrentRecordRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.CurrentRecordRadioControl.TabIndex = 12
            Me.CurrentRecordRadioControl.Text = "Current Record Radio"
            Me.Controls.Add(Me.CurrentRecordRadioControl)
            '
            'AllRecordsRadioControl
            '
            Me.AllRecordsRadioControl.Name = "AllRecordsRadioControl"
            Me.AllRecordsRadioControl.Location = New System.Drawing.Point(8, 514)
            Me.AllRecordsRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.AllRecordsRadioControl.TabIndex = 13
            Me.AllRecordsRadioControl.Text = "All Records Radio"
            Me.Controls.Add(Me.AllRecordsRadioControl)
            '
            'SendEmailForm
            '
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 548)
            Me.Name = "SendEmailForm"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
