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
            Me.OkButton = New System.Windows.Forms.Button()
            Me.PromptLabel = New System.Windows.Forms.Label()
            Me.MainPanel = New System.Windows.Forms.Panel()
            Me.Field4Label = New System.Windows.Forms.Label()
            Me.Field3Label = New System.Windows.Forms.Label()
            Me.Field2Label = New System.Windows.Forms.Label()
            Me.InfoTipField4 = New GalvaVik.DesignerUI.InfoIconControl()
            Me.InfoTipField3 = New GalvaVik.DesignerUI.InfoIconControl()
            Me.InfoTipField2 = New GalvaVik.DesignerUI.InfoIconControl()
            Me.HintLabel = New System.Windows.Forms.Label()
            Me.ShowHelpButton = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            '
            'OkButton
            '
            Me.OkButton.Name = "OkButton"
            Me.OkButton.Location = New System.Drawing.Point(8, 8)
            Me.OkButton.Size = New System.Drawing.Size(90, 24)
            Me.OkButton.TabIndex = 0
            Me.OkButton.Text = "Ok"
            Me.Controls.Add(Me.OkButton)
            '
            'PromptLabel
            '
            Me.PromptLabel.Name = "PromptLabel"
            Me.PromptLabel.Location = New System.Drawing.Point(8, 38)
            Me.PromptLabel.Size = New System.Drawing.Size(320, 20)
            Me.PromptLabel.TabIndex = 1
            Me.PromptLabel.Text = "Prompt"
            Me.Controls.Add(Me.PromptLabel)
            '
            'MainPanel
            '
            Me.MainPanel.Name = "MainPanel"
            Me.MainPanel.Location = New System.Drawing.Point(8, 64)
            Me.MainPanel.Size = New System.Drawing.Size(320, 96)
            Me.MainPanel.TabIndex = 2
            Me.Controls.Add(Me.MainPanel)
            '
            'Field4Label
            '
            Me.Field4Label.Name = "Field4Label"
            Me.Field4Label.Location = New System.Drawing.Point(8, 166)
            Me.Field4Label.Size = New System.Drawing.Size(320, 20)
            Me.Field4Label.TabIndex = 3
            Me.Field4Label.Text = "Field4"
            Me.Controls.Add(Me.Field4Label)
            '
            'Field3Label
            '
            Me.Field3Label.Name = "Field3Label"
            Me.Field3Label.Location = New System.Drawing.Point(8, 192)
            Me.Field3Label.Size = New System.Drawing.Size(320, 20)
            Me.Field3Label.TabIndex = 4
            Me.Field3Label.Text = "Field3"
            Me.Controls.Add(Me.Field3Label)
            '
            'Field2Label
            '
            Me.Field2Label.Name = "Field2Label"
            Me.Field2Label.Location = New System.Drawing.Point(8, 218)
            Me.Field2Label.Size = New System.Drawing.Size(320, 20)
            Me.Field2Label.TabIndex = 5
            Me.Field2Label.Text = "Field2"
            Me.Controls.Add(Me.Field2Label)
            '
            'InfoTipField4
            '
            Me.InfoTipField4.Name = "InfoTipField4"
            Me.InfoTipField4.Location = New System.Drawing.Point(8, 244)
            Me.InfoTipField4.Size = New System.Drawing.Size(16, 16)
            Me.InfoTipField4.TabIndex = 6
            Me.Controls.Add(Me.InfoTipField4)
            '
            'InfoTipField3
            '
            Me.InfoTipField3.Name = "InfoTipField3"
            Me.InfoTipField3.Location = New System.Drawing.Point(8, 266)
            Me.InfoTipField3.Size = New System.Drawing.Size(16, 16)
            Me.InfoTipField3.TabIndex = 7
            Me.Controls.Add(Me.InfoTipField3)
            '
            'InfoTipField2
            '
            Me.InfoTipField2.Name = "InfoTipField2"
            Me.InfoTipField2.Location = New System.Drawing.Point(8, 288)
            Me.InfoTipField2.Size = New System.Drawing.Size(16, 16)
            Me.InfoTipField2.TabIndex = 8
            Me.Controls.Add(Me.InfoTipField2)
            '
            'HintLabel
            '
            Me.HintLabel.Name = "HintLabel"
            Me.HintLabel.Location = New System.Drawing.Point(8, 310)
            Me.HintLabel.Size = New System.Drawing.Size(320, 20)
            Me.HintLabel.TabIndex = 9
            Me.HintLabel.Text = "Hint"
            Me.Controls.Add(Me.HintLabel)
            '
            'ShowHelpButton
            '
            Me.ShowHelpButton.Name = "ShowHelpButton"
            Me.ShowHelpButton.Location = New System.Drawing.Point(8, 336)
            Me.ShowHelpButton.Size = New System.Drawing.Size(90, 24)
            Me.ShowHelpButton.TabIndex = 10
            Me.ShowHelpButton.Text = "Show Help"
            Me.Controls.Add(Me.ShowHelpButton)
            '
            'CompositeKeyForm
            '
            Me.DbftGroup = New FieldSelectorControl()
            Me.DbftGroup.Name = "DbftGroup"
            Me.DbftGroup.Location = New System.Drawing.Point(8, 366)
            Me.DbftGroup.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.DbftGroup)
            Me.CancelButton = New System.Windows.Forms.Button()
            Me.CancelButton.Name = "CancelButton"
            Me.CancelButton.Location = New System.Drawing.Point(8, 468)
            Me.CancelButton.Size = New System.Drawing.Size(90, 24)
            Me.CancelButton.Text = "Cancel"
            Me.Controls.Add(Me.CancelButton)
            Me.CompositeKeyField4Combo = New DropDownTooltipComboBox()
            Me.CompositeKeyField4Combo.Name = "CompositeKeyField4Combo"
            Me.CompositeKeyField4Combo.Location = New System.Drawing.Point(8, 498)
            Me.CompositeKeyField4Combo.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.CompositeKeyField4Combo)
            Me.CompositeKeyField3Combo = New DropDownTooltipComboBox()
            Me.CompositeKeyField3Combo.Name = "CompositeKeyField3Combo"
            Me.CompositeKeyField3Combo.Location = New System.Drawing.Point(8, 600)
            Me.CompositeKeyField3Combo.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.CompositeKeyField3Combo)
            Me.CompositeKeyField2Combo = New DropDownTooltipComboBox()
            Me.CompositeKeyField2Combo.Name = "CompositeKeyField2Combo"
            Me.CompositeKeyField2Combo.Location = New System.Drawing.Point(8, 702)
            Me.CompositeKeyField2Combo.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.CompositeKeyField2Combo)
            Me.AutoScroll = True
            Me.ClientSize = New System.Drawing.Size(480, 374)
            Me.Name = "CompositeKeyForm"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
