#Region  "Imports statements"

Imports BaseClasses.Utils
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

#End Region

Namespace DesignerUI

    Partial Class TableStatisticsForm
        Inherits TagBinderBase

        Friend Const TableNameKey As String = "TableName"
        Friend Const QueryFunctionKey As String = "QueryFunction"
        Friend Const QueryParametersKey As String = "QueryParameters"
        Friend Const CountKey As String = "Count"
        Friend Const SumKey As String = "Sum"
        Private WithEvents TableSelectorComboBoxControl As System.Windows.Forms.ComboBox

#Region  " Windows Form Designer generated code "

        Friend Components As System.ComponentModel.IContainer
        Friend WithEvents NoLinkedTablesLabelControl As System.Windows.Forms.Label
        Friend WithEvents TableStatPanelControl As System.Windows.Forms.Panel
        Friend WithEvents RadioButtonsPanelControl As System.Windows.Forms.Panel
        Friend WithEvents SumRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents CountRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents StatTypeLabelControl As System.Windows.Forms.Label
        Friend WithEvents FieldComboBoxControl As System.Windows.Forms.ComboBox
        Friend WithEvents FieldLabelControl As System.Windows.Forms.Label
        Friend WithEvents DisplayGroupBoxControl As LineEditorControl

#End Region

        Friend Sub New()
            InitializeComponent()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub


        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Components = New System.ComponentModel.Container()
            Me.TableSelectorComboBoxControl = New System.Windows.Forms.ComboBox()
            Me.NoLinkedTablesLabelControl = New System.Windows.Forms.Label()
            Me.TableStatPanelControl = New System.Windows.Forms.Panel()
            Me.RadioButtonsPanelControl = New System.Windows.Forms.Panel()
            Me.SumRadioControl = New System.Windows.Forms.RadioButton()
            Me.CountRadioControl = New System.Windows.Forms.RadioButton()
            Me.StatTypeLabelControl = New System.Windows.Forms.Label()
            Me.FieldComboBoxControl = New System.Windows.Forms.ComboBox()
            Me.FieldLabelControl = New System.Windows.Forms.Label()
            Me.DisplayGroupBoxControl = New LineEditorControl()
            Me.SuspendLayout()
            '
            'TableSelectorComboBoxControl
            '
            Me.TableSelectorComboBoxControl.Name = "TableSelectorComboBoxControl"
            Me.TableSelectorComboBoxControl.Location = New System.Drawing.Point(8, 8)
            Me.TableSelectorComboBoxControl.Size = New System.Drawing.Size(320, 20)
            Me.TableSelectorComboBoxControl.TabIndex = 0
            Me.Controls.Add(Me.TableSelectorComboBoxControl)
            '
            'NoLinkedTablesLabelControl
            '
            Me.NoLinkedTablesLabelControl.Name = "NoLinkedTablesLabelControl"
            Me.NoLinkedTablesLabelControl.Location = New System.Drawing.Point(8, 34)
            Me.NoLinkedTablesLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.NoLinkedTablesLabelControl.TabIndex = 1
            Me.NoLinkedTablesLabelControl.Text = "No Linked Tables"
            Me.Controls.Add(Me.NoLinkedTablesLabelControl)
            '
            'TableStatPanelControl
            '
            Me.TableStatPanelControl.Name = "TableStatPanelControl"
            Me.TableStatPanelControl.Location = New System.Drawing.Point(8, 60)
            Me.TableStatPanelControl.Size = New System.Drawing.Size(320, 96)
            Me.TableStatPanelControl.TabIndex = 2
            Me.Controls.Add(Me.TableStatPanelControl)
            '
            'RadioButtonsPanelControl
            '
            Me.RadioButtonsPanelControl.Name = "RadioButtonsPanelControl"
            Me.RadioButtonsPanelControl.Location = New System.Drawing.Point(8, 162)
            Me.RadioButtonsPanelControl.Size = New System.Drawing.Size(320, 96)
            Me.RadioButtonsPanelControl.TabIndex = 3
            Me.Controls.Add(Me.RadioButtonsPanelControl)
            '
            'SumRadioControl
            '
            Me.SumRadioControl.Name = "SumRadioControl"
            Me.SumRadioControl.Location = New System.Drawing.Point(8, 264)
            Me.SumRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.SumRadioControl.TabIndex = 4
            Me.SumRadioControl.Text = "Sum"
            Me.Controls.Add(Me.SumRadioControl)
            '
            'CountRadioControl
            '
            Me.CountRadioControl.Name = "CountRadioControl"
            Me.CountRadioControl.Location = New System.Drawing.Point(8, 290)
            Me.CountRadioControl.Size = New System.Drawing.Size(320, 20)
            Me.CountRadioControl.TabIndex = 5
            Me.CountRadioControl.Text = "Count"
            Me.Controls.Add(Me.CountRadioControl)
            '
            'StatTypeLabelControl
            '
            Me.StatTypeLabelControl.Name = "StatTypeLabelControl"
            Me.StatTypeLabelControl.Location = New System.Drawing.Point(8, 316)
            Me.StatTypeLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.StatTypeLabelControl.TabIndex = 6
            Me.StatTypeLabelControl.Text = "Stat Type"
            Me.Controls.Add(Me.StatTypeLabelControl)
            '
            'FieldComboBoxControl
            '
            Me.FieldComboBoxControl.Name = "FieldComboBoxControl"
            Me.FieldComboBoxControl.Location = New System.Drawing.Point(8, 342)
            Me.FieldComboBoxControl.Size = New System.Drawing.Size(320, 20)
            Me.FieldComboBoxControl.TabIndex = 7
            Me.Controls.Add(Me.FieldComboBoxControl)
            '
            'FieldLabelControl
            '
            Me.FieldLabelControl.Name = "FieldLabelControl"
            Me.FieldLabelControl.Location = New System.Drawing.Point(8, 368)
            Me.FieldLabelControl.Size = New System.Drawing.Size(320, 20)
            Me.FieldLabelControl.TabIndex = 8
            Me.FieldLabelControl.Text = "Field"
            Me.Controls.Add(Me.FieldLabelControl)
            '
            'DisplayGroupBoxControl
            '
            Me.DisplayGroupBoxControl.Name = "DisplayGroupBoxControl"
            Me.DisplayGroupBoxControl.Location = New System.Drawing.Point(8, 394)
            Me.DisplayGroupBoxControl.Size = New System.Drawing.Size(320, 96)
            Me.DisplayGroupBoxControl.TabIndex = 9
            Me.Controls.Add(Me.DisplayGroupBoxControl)
            '
            'TableStatisticsForm
            '
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 504)
            Me.Name = "TableStatisticsForm"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
