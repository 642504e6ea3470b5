Namespace DesignerUI
Partial Class ErrorReportForm
    Inherits System.Windows.Forms.Form


    'Required by the Windows Form Designer
    Friend Container As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing AndAlso Container IsNot Nothing Then
            Container.Dispose()
        End If

        MyBase.Dispose(disposing)

    End Sub

    Friend WithEvents HeaderLabelControl As System.Windows.Forms.Label
    Friend WithEvents ErrorMessageLabelControl As System.Windows.Forms.Label
    Friend WithEvents StackTraceTextBoxControl As System.Windows.Forms.TextBox
    Friend WithEvents StackTraceButtonControl As System.Windows.Forms.Button
    Friend WithEvents ExplanationLabelControl As System.Windows.Forms.Label
    Friend WithEvents SendButtonControl As System.Windows.Forms.Button
    Friend WithEvents PleaseSendLabel As System.Windows.Forms.Label
    Friend WithEvents SymptomDescriptionTextBoxControl As System.Windows.Forms.TextBox
    Friend WithEvents SymptomLabel As System.Windows.Forms.Label
    Friend WithEvents ReportItCheckBoxControl As System.Windows.Forms.CheckBox
    Friend WithEvents DoNotShowAnyErrorsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DoNotShowThisErrorsCheckBox As System.Windows.Forms.CheckBox

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Container = New System.ComponentModel.Container()
        Me.HeaderLabelControl = New System.Windows.Forms.Label()
        Me.ErrorMessageLabelControl = New System.Windows.Forms.Label()
        Me.StackTraceTextBoxControl = New System.Windows.Forms.TextBox()
        Me.StackTraceButtonControl = New System.Windows.Forms.Button()
        Me.ExplanationLabelControl = New System.Windows.Forms.Label()
        Me.SendButtonControl = New System.Windows.Forms.Button()
        Me.PleaseSendLabel = New System.Windows.Forms.Label()
        Me.SymptomDescriptionTextBoxControl = New System.Windows.Forms.TextBox()
        Me.SymptomLabel = New System.Windows.Forms.Label()
        Me.ReportItCheckBoxControl = New System.Windows.Forms.CheckBox()
        Me.DoNotShowAnyErrorsCheckBox = New System.Windows.Forms.CheckBox()
        Me.DoNotShowThisErrorsCheckBox = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'HeaderLabelControl
        '
        Me.HeaderLabelControl.Name = "HeaderLabelControl"
        Me.HeaderLabelControl.Location = New System.Drawing.Point(12, 12)
        Me.HeaderLabelControl.Size = New System.Drawing.Size(456, 20)
        Me.HeaderLabelControl.TabIndex = 0
        Me.HeaderLabelControl.Text = "GalvaVik Designer has encountered an error."
        Me.Controls.Add(Me.HeaderLabelControl)
        '
        'ErrorMessageLabelControl
        '
        Me.ErrorMessageLabelControl.Name = "ErrorMessageLabelControl"
        Me.ErrorMessageLabelControl.Location = New System.Drawing.Point(12, 40)
        Me.ErrorMessageLabelControl.Size = New System.Drawing.Size(456, 60)
        Me.ErrorMessageLabelControl.TabIndex = 1
        Me.ErrorMessageLabelControl.Text = ""
        Me.Controls.Add(Me.ErrorMessageLabelControl)
        '
        'StackTraceTextBoxControl
        '
        Me.StackTraceTextBoxControl.Name = "StackTraceTextBoxControl"
        Me.StackTraceTextBoxControl.Location = New System.Drawing.Point(12, 236)
        Me.StackTraceTextBoxControl.Size = New System.Drawing.Size(456, 270)
        Me.StackTraceTextBoxControl.TabIndex = 2
        Me.Controls.Add(Me.StackTraceTextBoxControl)
        '
        'StackTraceButtonControl
        '
        Me.StackTraceButtonControl.Name = "StackTraceButtonControl"
        Me.StackTraceButtonControl.Location = New System.Drawing.Point(12, 196)
        Me.StackTraceButtonControl.Size = New System.Drawing.Size(100, 24)
        Me.StackTraceButtonControl.TabIndex = 3
        Me.StackTraceButtonControl.Text = "Show Details"
        Me.Controls.Add(Me.StackTraceButtonControl)
        '
        'ExplanationLabelControl
        '
        Me.ExplanationLabelControl.Name = "ExplanationLabelControl"
        Me.ExplanationLabelControl.Location = New System.Drawing.Point(8, 116)
        Me.ExplanationLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.ExplanationLabelControl.TabIndex = 4
        Me.ExplanationLabelControl.Text = ""
        Me.ExplanationLabelControl.Visible = False
        Me.Controls.Add(Me.ExplanationLabelControl)
        '
        'SendButtonControl
        '
        Me.SendButtonControl.Name = "SendButtonControl"
        Me.SendButtonControl.Location = New System.Drawing.Point(368, 196)
        Me.SendButtonControl.Size = New System.Drawing.Size(100, 24)
        Me.SendButtonControl.TabIndex = 5
        Me.SendButtonControl.Text = "OK"
        Me.SendButtonControl.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Controls.Add(Me.SendButtonControl)
        '
        'PleaseSendLabel
        '
        Me.PleaseSendLabel.Name = "PleaseSendLabel"
        Me.PleaseSendLabel.Location = New System.Drawing.Point(8, 172)
        Me.PleaseSendLabel.Size = New System.Drawing.Size(320, 20)
        Me.PleaseSendLabel.TabIndex = 6
        Me.PleaseSendLabel.Text = ""
        Me.PleaseSendLabel.Visible = False
        Me.Controls.Add(Me.PleaseSendLabel)
        '
        'SymptomDescriptionTextBoxControl
        '
        Me.SymptomDescriptionTextBoxControl.Name = "SymptomDescriptionTextBoxControl"
        Me.SymptomDescriptionTextBoxControl.Location = New System.Drawing.Point(8, 198)
        Me.SymptomDescriptionTextBoxControl.Size = New System.Drawing.Size(320, 20)
        Me.SymptomDescriptionTextBoxControl.TabIndex = 7
        Me.SymptomDescriptionTextBoxControl.Visible = False
        Me.Controls.Add(Me.SymptomDescriptionTextBoxControl)
        '
        'SymptomLabel
        '
        Me.SymptomLabel.Name = "SymptomLabel"
        Me.SymptomLabel.Location = New System.Drawing.Point(8, 224)
        Me.SymptomLabel.Size = New System.Drawing.Size(320, 20)
        Me.SymptomLabel.TabIndex = 8
        Me.SymptomLabel.Text = ""
        Me.SymptomLabel.Visible = False
        Me.Controls.Add(Me.SymptomLabel)
        '
        'ReportItCheckBoxControl
        '
        Me.ReportItCheckBoxControl.Name = "ReportItCheckBoxControl"
        Me.ReportItCheckBoxControl.Location = New System.Drawing.Point(8, 250)
        Me.ReportItCheckBoxControl.Size = New System.Drawing.Size(320, 20)
        Me.ReportItCheckBoxControl.TabIndex = 9
        Me.ReportItCheckBoxControl.Text = ""
        Me.ReportItCheckBoxControl.Visible = False
        Me.Controls.Add(Me.ReportItCheckBoxControl)
        '
        'DoNotShowAnyErrorsCheckBox
        '
        Me.DoNotShowAnyErrorsCheckBox.Name = "DoNotShowAnyErrorsCheckBox"
        Me.DoNotShowAnyErrorsCheckBox.Location = New System.Drawing.Point(12, 132)
        Me.DoNotShowAnyErrorsCheckBox.Size = New System.Drawing.Size(456, 20)
        Me.DoNotShowAnyErrorsCheckBox.TabIndex = 10
        Me.DoNotShowAnyErrorsCheckBox.Text = "Do not show any errors again"
        Me.Controls.Add(Me.DoNotShowAnyErrorsCheckBox)
        '
        'DoNotShowThisErrorsCheckBox
        '
        Me.DoNotShowThisErrorsCheckBox.Name = "DoNotShowThisErrorsCheckBox"
        Me.DoNotShowThisErrorsCheckBox.Location = New System.Drawing.Point(12, 108)
        Me.DoNotShowThisErrorsCheckBox.Size = New System.Drawing.Size(456, 20)
        Me.DoNotShowThisErrorsCheckBox.TabIndex = 11
        Me.DoNotShowThisErrorsCheckBox.Text = "Do not show this error again"
        Me.Controls.Add(Me.DoNotShowThisErrorsCheckBox)
        '
        'ErrorReportForm
        '
        ' The report goes nowhere in this build, so its send controls stay hidden and the send
        ' button closes the box as its OK button.
        Me.AcceptButton = Me.SendButtonControl
        Me.CancelButton = Me.SendButtonControl
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ClientSize = New System.Drawing.Size(480, 254)
        Me.Name = "ErrorReportForm"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
