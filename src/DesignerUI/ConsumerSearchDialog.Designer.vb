Namespace DesignerUI
Partial Friend Class ConsumerSearchDialog
    Inherits TagBinderBase

    Friend ComponentContainer As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso ComponentContainer IsNot Nothing Then
            ComponentContainer.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents FieldSelectorControl As FieldSelectionPage
    Friend WithEvents SearchGroupControl As LineEditorControl
    Friend WithEvents OperatorComboBoxControl As System.Windows.Forms.ComboBox
    Friend WithEvents OperatorLabelControl As System.Windows.Forms.Label
    Friend WithEvents CaseSensitiveCheckBoxControl As System.Windows.Forms.CheckBox
    Friend WithEvents ConsumersLabelControl As System.Windows.Forms.Label
    Friend WithEvents ConsumersListBoxControl As System.Windows.Forms.ListBox
    Friend WithEvents EventNotificationGroupControl As LineEditorControl

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ComponentContainer = New System.ComponentModel.Container()
        Me.FieldSelectorControl = New FieldSelectionPage()
        Me.SearchGroupControl = New LineEditorControl()
        Me.OperatorComboBoxControl = New System.Windows.Forms.ComboBox()
        Me.OperatorLabelControl = New System.Windows.Forms.Label()
        Me.CaseSensitiveCheckBoxControl = New System.Windows.Forms.CheckBox()
        Me.ConsumersLabelControl = New System.Windows.Forms.Label()
        Me.ConsumersListBoxControl = New System.Windows.Forms.ListBox()
        Me.EventNotificationGroupControl = New LineEditorControl()
        Me.SuspendLayout()
        '
        'FieldSelectorControl
        '
        Me.FieldSelectorControl.Name = "FieldSelectorControl"
        Me.FieldSelectorControl.Location = New System.Drawing.Point(8, 8)
        Me.FieldSelectorControl.Size = New System.Drawing.Size(320, 96)
        Me.FieldSelectorControl.TabIndex = 0
        Me.Controls.Add(Me.FieldSelectorControl)
        '
        'SearchGroupControl
        '
        Me.SearchGroupControl.Name = "SearchGroupControl"
        Me.SearchGroupControl.Location = New System.Drawing.Point(8, 110)
        Me.SearchGroupControl.Size = New System.Drawing.Size(320, 96)
        Me.SearchGroupControl.TabIndex = 1
        Me.Controls.Add(Me.SearchGroupControl)
        '
        'OperatorComboBoxControl
        '
        Me.OperatorComboBoxControl.Name = "OperatorComboBoxControl"
        Me.OperatorComboBoxControl.Location = New System.Drawing.Point(8, 212)
        Me.OperatorComboBoxControl.Size = New System.Drawing.Size(320, 20)
        Me.OperatorComboBoxControl.TabIndex = 2
        Me.Controls.Add(Me.OperatorComboBoxControl)
        '
        'OperatorLabelControl
        '
        Me.OperatorLabelControl.Name = "OperatorLabelControl"
        Me.OperatorLabelControl.Location = New System.Drawing.Point(8, 238)
        Me.OperatorLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.OperatorLabelControl.TabIndex = 3
        Me.OperatorLabelControl.Text = "Operator"
        Me.Controls.Add(Me.OperatorLabelControl)
        '
        'CaseSensitiveCheckBoxControl
        '
        Me.CaseSensitiveCheckBoxControl.Name = "CaseSensitiveCheckBoxControl"
        Me.CaseSensitiveCheckBoxControl.Location = New System.Drawing.Point(8, 264)
        Me.CaseSensitiveCheckBoxControl.Size = New System.Drawing.Size(320, 20)
        Me.CaseSensitiveCheckBoxControl.TabIndex = 4
        Me.CaseSensitiveCheckBoxControl.Text = "Case Sensitive"
        Me.Controls.Add(Me.CaseSensitiveCheckBoxControl)
        '
        'ConsumersLabelControl
        '
        Me.ConsumersLabelControl.Name = "ConsumersLabelControl"
        Me.ConsumersLabelControl.Location = New System.Drawing.Point(8, 290)
        Me.ConsumersLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.ConsumersLabelControl.TabIndex = 5
        Me.ConsumersLabelControl.Text = "Consumers"
        Me.Controls.Add(Me.ConsumersLabelControl)
        '
        'ConsumersListBoxControl
        '
        Me.ConsumersListBoxControl.Name = "ConsumersListBoxControl"
        Me.ConsumersListBoxControl.Location = New System.Drawing.Point(8, 316)
        Me.ConsumersListBoxControl.Size = New System.Drawing.Size(320, 96)
        Me.ConsumersListBoxControl.TabIndex = 6
        Me.Controls.Add(Me.ConsumersListBoxControl)
        '
        'EventNotificationGroupControl
        '
        Me.EventNotificationGroupControl.Name = "EventNotificationGroupControl"
        Me.EventNotificationGroupControl.Location = New System.Drawing.Point(8, 418)
        Me.EventNotificationGroupControl.Size = New System.Drawing.Size(320, 96)
        Me.EventNotificationGroupControl.TabIndex = 7
        Me.Controls.Add(Me.EventNotificationGroupControl)
        '
        'ConsumerSearchDialog
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 528)
        Me.Name = "ConsumerSearchDialog"
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace
