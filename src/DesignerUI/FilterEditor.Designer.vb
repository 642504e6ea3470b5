Namespace DesignerUI

    Partial Class FilterEditor

        'Component overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (ComponentContainer Is Nothing) Then
                    ComponentContainer.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Component Designer
        Friend ComponentContainer As System.ComponentModel.IContainer

#Region " Form controls "

        Friend WithEvents FilterGroupControl As LineEditorControl

        Friend WithEvents FieldComboControl As System.Windows.Forms.ComboBox

        Friend WithEvents TableViewQueryComboControl As System.Windows.Forms.ComboBox

#End Region

#Region " Other controls "

        Friend WithEvents FieldLabelControl As System.Windows.Forms.Label
        Friend WithEvents TableViewQueryLabelControl As System.Windows.Forms.Label

        Friend WithEvents IgnoreTimesCheckControl As System.Windows.Forms.CheckBox

        Friend WithEvents OperatorLabelControl As System.Windows.Forms.Label

        Friend WithEvents OperatorComboControl As System.Windows.Forms.ComboBox

        Friend WithEvents ConsumersListControl As System.Windows.Forms.ListBox

        Friend WithEvents ConsumersLabelControl As System.Windows.Forms.Label
        Friend WithEvents EventNotificationGroupControl As LineEditorControl

#End Region

        'Required by the Component Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.ComponentContainer = New System.ComponentModel.Container()
            Me.FilterGroupControl = New LineEditorControl()
            Me.FieldComboControl = New System.Windows.Forms.ComboBox()
            Me.TableViewQueryComboControl = New System.Windows.Forms.ComboBox()
            Me.FieldLabelControl = New System.Windows.Forms.Label()
            Me.TableViewQueryLabelControl = New System.Windows.Forms.Label()
            Me.IgnoreTimesCheckControl = New System.Windows.Forms.CheckBox()
            Me.OperatorLabelControl = New System.Windows.Forms.Label()
            Me.OperatorComboControl = New System.Windows.Forms.ComboBox()
            Me.ConsumersListControl = New System.Windows.Forms.ListBox()
            Me.ConsumersLabelControl = New System.Windows.Forms.Label()
            Me.EventNotificationGroupControl = New LineEditorControl()
            Me.SuspendLayout()
            '
            'FilterGroupControl
            '
            Me.FilterGroupControl.Name = "FilterGroupControl"
            Me.FilterGroupControl.Location = New System.Drawing.Point(8, 8)
            Me.FilterGroupControl.Size = New System.Drawing.Size(320, 20)
            Me.FilterGroupControl.TabIndex = 0
            Me.Controls.Add(Me.FilterGroupControl)
            '
            'FieldComboControl
            '
            Me.FieldComboControl.Name = "FieldComboControl"
            Me.FieldComboControl.Location = New System.Drawing.Point(8, 34)
            Me.FieldComboControl.Size = New System.Drawing.Size(320, 24)
            Me.FieldComboControl.TabIndex = 1
            Me.Controls.Add(Me.FieldComboControl)
            '
            'TableViewQueryComboControl
            '
            Me.TableViewQueryComboControl.Name = "TableViewQueryComboControl"
            Me.TableViewQueryComboControl.Location = New System.Drawing.Point(8, 64)
            Me.TableViewQueryComboControl.Size = New System.Drawing.Size(320, 24)
            Me.TableViewQueryComboControl.TabIndex = 2
            Me.Controls.Add(Me.TableViewQueryComboControl)
            '
            'FieldLabelControl
            '
            Me.FieldLabelControl.Name = "FieldLabelControl"
            Me.FieldLabelControl.Location = New System.Drawing.Point(8, 94)
            Me.FieldLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.FieldLabelControl.TabIndex = 3
            Me.FieldLabelControl.Text = "Field:"
            Me.Controls.Add(Me.FieldLabelControl)
            '
            'TableViewQueryLabelControl
            '
            Me.TableViewQueryLabelControl.Name = "TableViewQueryLabelControl"
            Me.TableViewQueryLabelControl.Location = New System.Drawing.Point(8, 120)
            Me.TableViewQueryLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.TableViewQueryLabelControl.TabIndex = 4
            Me.TableViewQueryLabelControl.Text = "Table, view or query:"
            Me.Controls.Add(Me.TableViewQueryLabelControl)
            '
            'IgnoreTimesCheckControl
            '
            Me.IgnoreTimesCheckControl.Name = "IgnoreTimesCheckControl"
            Me.IgnoreTimesCheckControl.Location = New System.Drawing.Point(8, 146)
            Me.IgnoreTimesCheckControl.Size = New System.Drawing.Size(320, 20)
            Me.IgnoreTimesCheckControl.TabIndex = 5
            Me.IgnoreTimesCheckControl.Text = "Ignore times"
            Me.Controls.Add(Me.IgnoreTimesCheckControl)
            '
            'OperatorLabelControl
            '
            Me.OperatorLabelControl.Name = "OperatorLabelControl"
            Me.OperatorLabelControl.Location = New System.Drawing.Point(8, 172)
            Me.OperatorLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.OperatorLabelControl.TabIndex = 6
            Me.OperatorLabelControl.Text = "Operator:"
            Me.Controls.Add(Me.OperatorLabelControl)
            '
            'OperatorComboControl
            '
            Me.OperatorComboControl.Name = "OperatorComboControl"
            Me.OperatorComboControl.Location = New System.Drawing.Point(8, 198)
            Me.OperatorComboControl.Size = New System.Drawing.Size(320, 24)
            Me.OperatorComboControl.TabIndex = 7
            Me.Controls.Add(Me.OperatorComboControl)
            '
            'ConsumersListControl
            '
            Me.ConsumersListControl.Name = "ConsumersListControl"
            Me.ConsumersListControl.Location = New System.Drawing.Point(8, 228)
            Me.ConsumersListControl.Size = New System.Drawing.Size(320, 96)
            Me.ConsumersListControl.TabIndex = 8
            Me.Controls.Add(Me.ConsumersListControl)
            '
            'ConsumersLabelControl
            '
            Me.ConsumersLabelControl.Name = "ConsumersLabelControl"
            Me.ConsumersLabelControl.Location = New System.Drawing.Point(8, 330)
            Me.ConsumersLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.ConsumersLabelControl.TabIndex = 9
            Me.ConsumersLabelControl.Text = "Consumers:"
            Me.Controls.Add(Me.ConsumersLabelControl)
            '
            'EventNotificationGroupControl
            '
            Me.EventNotificationGroupControl.Name = "EventNotificationGroupControl"
            Me.EventNotificationGroupControl.Location = New System.Drawing.Point(8, 356)
            Me.EventNotificationGroupControl.Size = New System.Drawing.Size(320, 20)
            Me.EventNotificationGroupControl.TabIndex = 10
            Me.Controls.Add(Me.EventNotificationGroupControl)
            '
            'FilterEditor
            '
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 390)
            Me.Name = "FilterEditor"
            Me.ResumeLayout(False)
        End Sub

    End Class

End Namespace
