Namespace Designer
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class CompositeKeyForm
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso _components IsNot Nothing Then
                    _components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Required by the Windows Form Designer
        Friend _components As System.ComponentModel.IContainer

        Friend WithEvents DbftGroup As FieldSelectorControl
        Friend WithEvents OkButton As System.Windows.Forms.Button
        Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
        Friend WithEvents PromptLabel As System.Windows.Forms.Label
        Friend WithEvents MainPanel As System.Windows.Forms.Panel
        Friend WithEvents Field4Label As System.Windows.Forms.Label
        Friend WithEvents CompositeKeyField4Combo As DropDownTooltipComboBox
        Friend WithEvents Field3Label As System.Windows.Forms.Label
        Friend WithEvents CompositeKeyField3Combo As DropDownTooltipComboBox
        Friend WithEvents Field2Label As System.Windows.Forms.Label
        Friend WithEvents CompositeKeyField2Combo As DropDownTooltipComboBox
        Friend WithEvents InfoTipField4 As GalvaVik.DesignerUI.InfoIconControl
        Friend WithEvents InfoTipField3 As GalvaVik.DesignerUI.InfoIconControl
        Friend WithEvents InfoTipField2 As GalvaVik.DesignerUI.InfoIconControl
        Friend WithEvents HintLabel As System.Windows.Forms.Label
        Friend WithEvents ShowHelpButton As System.Windows.Forms.Button

        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me._components = New System.ComponentModel.Container()
            Me.PromptLabel = New System.Windows.Forms.Label()
            Me.DbftGroup = New FieldSelectorControl()
            Me.MainPanel = New System.Windows.Forms.Panel()
            Me.Field2Label = New System.Windows.Forms.Label()
            Me.CompositeKeyField2Combo = New DropDownTooltipComboBox()
            Me.InfoTipField2 = New GalvaVik.DesignerUI.InfoIconControl()
            Me.Field3Label = New System.Windows.Forms.Label()
            Me.CompositeKeyField3Combo = New DropDownTooltipComboBox()
            Me.InfoTipField3 = New GalvaVik.DesignerUI.InfoIconControl()
            Me.Field4Label = New System.Windows.Forms.Label()
            Me.CompositeKeyField4Combo = New DropDownTooltipComboBox()
            Me.InfoTipField4 = New GalvaVik.DesignerUI.InfoIconControl()
            Me.HintLabel = New System.Windows.Forms.Label()
            Me.ShowHelpButton = New System.Windows.Forms.Button()
            Me.OkButton = New System.Windows.Forms.Button()
            Me.CancelButton = New System.Windows.Forms.Button()
            Me.MainPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'PromptLabel
            '
            Me.PromptLabel.Name = "PromptLabel"
            Me.PromptLabel.Location = New System.Drawing.Point(12, 10)
            Me.PromptLabel.Size = New System.Drawing.Size(456, 34)
            Me.PromptLabel.TabIndex = 0
            Me.PromptLabel.Text = "Select the fields that together identify each record of a table. The key is kept in the application's definition of the table."
            '
            'DbftGroup: the first field of the key, chosen from every table's fields
            '
            Me.DbftGroup.Name = "DbftGroup"
            Me.DbftGroup.Location = New System.Drawing.Point(12, 50)
            Me.DbftGroup.Size = New System.Drawing.Size(456, 26)
            Me.DbftGroup.AutoScroll = False
            Me.DbftGroup.TabIndex = 1
            Me.DbftGroup.FieldLabelField.Location = New System.Drawing.Point(0, 4)
            Me.DbftGroup.FieldLabelField.Size = New System.Drawing.Size(90, 20)
            Me.DbftGroup.FieldLabelField.Text = "Field &1:"
            Me.DbftGroup.FieldSelectorComboBoxField.Location = New System.Drawing.Point(96, 0)
            Me.DbftGroup.FieldSelectorComboBoxField.Size = New System.Drawing.Size(330, 21)
            Me.DbftGroup.FieldSelectorComboBoxField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.DbftGroup.FieldInfoTipField.Location = New System.Drawing.Point(432, 2)
            Me.DbftGroup.DatabaseGroupTableField.Visible = False
            '
            'MainPanel: the further fields of the key
            '
            Me.MainPanel.Name = "MainPanel"
            Me.MainPanel.Location = New System.Drawing.Point(12, 80)
            Me.MainPanel.Size = New System.Drawing.Size(456, 84)
            Me.MainPanel.TabIndex = 2
            Me.MainPanel.Controls.Add(Me.Field2Label)
            Me.MainPanel.Controls.Add(Me.CompositeKeyField2Combo)
            Me.MainPanel.Controls.Add(Me.InfoTipField2)
            Me.MainPanel.Controls.Add(Me.Field3Label)
            Me.MainPanel.Controls.Add(Me.CompositeKeyField3Combo)
            Me.MainPanel.Controls.Add(Me.InfoTipField3)
            Me.MainPanel.Controls.Add(Me.Field4Label)
            Me.MainPanel.Controls.Add(Me.CompositeKeyField4Combo)
            Me.MainPanel.Controls.Add(Me.InfoTipField4)
            '
            'Field2Label
            '
            Me.Field2Label.Name = "Field2Label"
            Me.Field2Label.Location = New System.Drawing.Point(0, 4)
            Me.Field2Label.Size = New System.Drawing.Size(90, 20)
            Me.Field2Label.TabIndex = 0
            Me.Field2Label.Text = "Field &2:"
            '
            'CompositeKeyField2Combo
            '
            Me.CompositeKeyField2Combo.Name = "CompositeKeyField2Combo"
            Me.CompositeKeyField2Combo.Location = New System.Drawing.Point(96, 0)
            Me.CompositeKeyField2Combo.Size = New System.Drawing.Size(330, 21)
            Me.CompositeKeyField2Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.CompositeKeyField2Combo.Enabled = False
            Me.CompositeKeyField2Combo.TabIndex = 1
            '
            'InfoTipField2
            '
            Me.InfoTipField2.Name = "InfoTipField2"
            Me.InfoTipField2.Location = New System.Drawing.Point(432, 2)
            Me.InfoTipField2.Size = New System.Drawing.Size(16, 16)
            Me.InfoTipField2.TabIndex = 2
            '
            'Field3Label
            '
            Me.Field3Label.Name = "Field3Label"
            Me.Field3Label.Location = New System.Drawing.Point(0, 34)
            Me.Field3Label.Size = New System.Drawing.Size(90, 20)
            Me.Field3Label.TabIndex = 3
            Me.Field3Label.Text = "Field &3:"
            '
            'CompositeKeyField3Combo
            '
            Me.CompositeKeyField3Combo.Name = "CompositeKeyField3Combo"
            Me.CompositeKeyField3Combo.Location = New System.Drawing.Point(96, 30)
            Me.CompositeKeyField3Combo.Size = New System.Drawing.Size(330, 21)
            Me.CompositeKeyField3Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.CompositeKeyField3Combo.Enabled = False
            Me.CompositeKeyField3Combo.TabIndex = 4
            '
            'InfoTipField3
            '
            Me.InfoTipField3.Name = "InfoTipField3"
            Me.InfoTipField3.Location = New System.Drawing.Point(432, 32)
            Me.InfoTipField3.Size = New System.Drawing.Size(16, 16)
            Me.InfoTipField3.TabIndex = 5
            '
            'Field4Label
            '
            Me.Field4Label.Name = "Field4Label"
            Me.Field4Label.Location = New System.Drawing.Point(0, 64)
            Me.Field4Label.Size = New System.Drawing.Size(90, 20)
            Me.Field4Label.TabIndex = 6
            Me.Field4Label.Text = "Field &4:"
            '
            'CompositeKeyField4Combo
            '
            Me.CompositeKeyField4Combo.Name = "CompositeKeyField4Combo"
            Me.CompositeKeyField4Combo.Location = New System.Drawing.Point(96, 60)
            Me.CompositeKeyField4Combo.Size = New System.Drawing.Size(330, 21)
            Me.CompositeKeyField4Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.CompositeKeyField4Combo.Enabled = False
            Me.CompositeKeyField4Combo.TabIndex = 7
            '
            'InfoTipField4
            '
            Me.InfoTipField4.Name = "InfoTipField4"
            Me.InfoTipField4.Location = New System.Drawing.Point(432, 62)
            Me.InfoTipField4.Size = New System.Drawing.Size(16, 16)
            Me.InfoTipField4.TabIndex = 8
            '
            'HintLabel
            '
            Me.HintLabel.Name = "HintLabel"
            Me.HintLabel.Location = New System.Drawing.Point(12, 172)
            Me.HintLabel.Size = New System.Drawing.Size(456, 34)
            Me.HintLabel.TabIndex = 3
            Me.HintLabel.Text = "Fields 2 to 4 are needed only for a key of several fields. All fields of a key belong to the same table."
            '
            'ShowHelpButton
            '
            Me.ShowHelpButton.Name = "ShowHelpButton"
            Me.ShowHelpButton.Location = New System.Drawing.Point(12, 214)
            Me.ShowHelpButton.Size = New System.Drawing.Size(80, 24)
            Me.ShowHelpButton.TabIndex = 6
            Me.ShowHelpButton.Text = "&Help"
            '
            'OkButton
            '
            Me.OkButton.Name = "OkButton"
            Me.OkButton.Location = New System.Drawing.Point(302, 214)
            Me.OkButton.Size = New System.Drawing.Size(80, 24)
            Me.OkButton.TabIndex = 4
            Me.OkButton.Text = "OK"
            '
            'CancelButton
            '
            Me.CancelButton.Name = "CancelButton"
            Me.CancelButton.Location = New System.Drawing.Point(388, 214)
            Me.CancelButton.Size = New System.Drawing.Size(80, 24)
            Me.CancelButton.TabIndex = 5
            Me.CancelButton.Text = "Cancel"
            '
            'CompositeKeyForm
            '
            Me.AcceptButton = Me.OkButton
            MyBase.CancelButton = Me.CancelButton
            Me.ClientSize = New System.Drawing.Size(480, 250)
            Me.Controls.Add(Me.PromptLabel)
            Me.Controls.Add(Me.DbftGroup)
            Me.Controls.Add(Me.MainPanel)
            Me.Controls.Add(Me.HintLabel)
            Me.Controls.Add(Me.OkButton)
            Me.Controls.Add(Me.CancelButton)
            Me.Controls.Add(Me.ShowHelpButton)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Name = "CompositeKeyForm"
            Me.Text = "Virtual Primary Key"
            Me.MainPanel.ResumeLayout(False)
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
