Namespace DesignerUI
Partial Class TableOptionsPanel
    Inherits PanelWizardStep

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents SaveCheckBoxField As System.Windows.Forms.CheckBox
    Friend WithEvents CancelCheckBoxField As System.Windows.Forms.CheckBox
    Friend WithEvents FirstLabelField As System.Windows.Forms.Label
    Friend WithEvents SaveButtonImageField As System.Windows.Forms.PictureBox
    Friend WithEvents CancelButtonImageField As System.Windows.Forms.PictureBox
    Friend WithEvents SecondLabelField As System.Windows.Forms.Label
    Friend WithEvents RecordButtonsPanelField As System.Windows.Forms.Panel
    Friend WithEvents EnableStepCheckBoxField As System.Windows.Forms.CheckBox
    Friend WithEvents EnableStepsPanelField As System.Windows.Forms.Panel
    Friend WithEvents TableButtonsPanelField As System.Windows.Forms.Panel
    Friend WithEvents InfoTipField As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents OkButtonImageField As System.Windows.Forms.PictureBox
    Friend WithEvents OkCheckBoxField As System.Windows.Forms.CheckBox
    Friend WithEvents SettingsLabelField As System.Windows.Forms.Label

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SaveCheckBoxField = New System.Windows.Forms.CheckBox()
        Me.CancelCheckBoxField = New System.Windows.Forms.CheckBox()
        Me.FirstLabelField = New System.Windows.Forms.Label()
        Me.SaveButtonImageField = New System.Windows.Forms.PictureBox()
        Me.CancelButtonImageField = New System.Windows.Forms.PictureBox()
        Me.SecondLabelField = New System.Windows.Forms.Label()
        Me.RecordButtonsPanelField = New System.Windows.Forms.Panel()
        Me.EnableStepCheckBoxField = New System.Windows.Forms.CheckBox()
        Me.EnableStepsPanelField = New System.Windows.Forms.Panel()
        Me.TableButtonsPanelField = New System.Windows.Forms.Panel()
        Me.InfoTipField = New GalvaVik.DesignerUI.InfoIconControl()
        Me.OkButtonImageField = New System.Windows.Forms.PictureBox()
        Me.OkCheckBoxField = New System.Windows.Forms.CheckBox()
        Me.SettingsLabelField = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'SaveCheckBoxField
        '
        Me.SaveCheckBoxField.Name = "SaveCheckBoxField"
        Me.SaveCheckBoxField.Location = New System.Drawing.Point(8, 8)
        Me.SaveCheckBoxField.Size = New System.Drawing.Size(320, 20)
        Me.SaveCheckBoxField.TabIndex = 0
        Me.SaveCheckBoxField.Text = "Save"
        Me.Controls.Add(Me.SaveCheckBoxField)
        '
        'CancelCheckBoxField
        '
        Me.CancelCheckBoxField.Name = "CancelCheckBoxField"
        Me.CancelCheckBoxField.Location = New System.Drawing.Point(8, 34)
        Me.CancelCheckBoxField.Size = New System.Drawing.Size(320, 20)
        Me.CancelCheckBoxField.TabIndex = 1
        Me.CancelCheckBoxField.Text = "Cancel"
        Me.Controls.Add(Me.CancelCheckBoxField)
        '
        'FirstLabelField
        '
        Me.FirstLabelField.Name = "FirstLabelField"
        Me.FirstLabelField.Location = New System.Drawing.Point(8, 60)
        Me.FirstLabelField.Size = New System.Drawing.Size(320, 20)
        Me.FirstLabelField.TabIndex = 2
        Me.FirstLabelField.Text = "First"
        Me.Controls.Add(Me.FirstLabelField)
        '
        'SaveButtonImageField
        '
        Me.SaveButtonImageField.Name = "SaveButtonImageField"
        Me.SaveButtonImageField.Location = New System.Drawing.Point(8, 86)
        Me.SaveButtonImageField.Size = New System.Drawing.Size(16, 16)
        Me.SaveButtonImageField.TabIndex = 3
        Me.Controls.Add(Me.SaveButtonImageField)
        '
        'CancelButtonImageField
        '
        Me.CancelButtonImageField.Name = "CancelButtonImageField"
        Me.CancelButtonImageField.Location = New System.Drawing.Point(8, 108)
        Me.CancelButtonImageField.Size = New System.Drawing.Size(16, 16)
        Me.CancelButtonImageField.TabIndex = 4
        Me.Controls.Add(Me.CancelButtonImageField)
        '
        'SecondLabelField
        '
        Me.SecondLabelField.Name = "SecondLabelField"
        Me.SecondLabelField.Location = New System.Drawing.Point(8, 130)
        Me.SecondLabelField.Size = New System.Drawing.Size(320, 20)
        Me.SecondLabelField.TabIndex = 5
        Me.SecondLabelField.Text = "Second"
        Me.Controls.Add(Me.SecondLabelField)
        '
        'RecordButtonsPanelField
        '
        Me.RecordButtonsPanelField.Name = "RecordButtonsPanelField"
        Me.RecordButtonsPanelField.Location = New System.Drawing.Point(8, 156)
        Me.RecordButtonsPanelField.Size = New System.Drawing.Size(320, 96)
        Me.RecordButtonsPanelField.TabIndex = 6
        Me.Controls.Add(Me.RecordButtonsPanelField)
        '
        'EnableStepCheckBoxField
        '
        Me.EnableStepCheckBoxField.Name = "EnableStepCheckBoxField"
        Me.EnableStepCheckBoxField.Location = New System.Drawing.Point(8, 258)
        Me.EnableStepCheckBoxField.Size = New System.Drawing.Size(320, 20)
        Me.EnableStepCheckBoxField.TabIndex = 7
        Me.EnableStepCheckBoxField.Text = "Enable Step"
        Me.Controls.Add(Me.EnableStepCheckBoxField)
        '
        'EnableStepsPanelField
        '
        Me.EnableStepsPanelField.Name = "EnableStepsPanelField"
        Me.EnableStepsPanelField.Location = New System.Drawing.Point(8, 284)
        Me.EnableStepsPanelField.Size = New System.Drawing.Size(320, 96)
        Me.EnableStepsPanelField.TabIndex = 8
        Me.Controls.Add(Me.EnableStepsPanelField)
        '
        'TableButtonsPanelField
        '
        Me.TableButtonsPanelField.Name = "TableButtonsPanelField"
        Me.TableButtonsPanelField.Location = New System.Drawing.Point(8, 386)
        Me.TableButtonsPanelField.Size = New System.Drawing.Size(320, 96)
        Me.TableButtonsPanelField.TabIndex = 9
        Me.Controls.Add(Me.TableButtonsPanelField)
        '
        'InfoTipField
        '
        Me.InfoTipField.Name = "InfoTipField"
        Me.InfoTipField.Location = New System.Drawing.Point(8, 488)
        Me.InfoTipField.Size = New System.Drawing.Size(16, 16)
        Me.InfoTipField.TabIndex = 10
        Me.Controls.Add(Me.InfoTipField)
        '
        'OkButtonImageField
        '
        Me.OkButtonImageField.Name = "OkButtonImageField"
        Me.OkButtonImageField.Location = New System.Drawing.Point(8, 510)
        Me.OkButtonImageField.Size = New System.Drawing.Size(16, 16)
        Me.OkButtonImageField.TabIndex = 11
        Me.Controls.Add(Me.OkButtonImageField)
        '
        'OkCheckBoxField
        '
        Me.OkCheckBoxField.Name = "OkCheckBoxField"
        Me.OkCheckBoxField.Location = New System.Drawing.Point(8, 532)
        Me.OkCheckBoxField.Size = New System.Drawing.Size(320, 20)
        Me.OkCheckBoxField.TabIndex = 12
        Me.OkCheckBoxField.Text = "Ok"
        Me.Controls.Add(Me.OkCheckBoxField)
        '
        'SettingsLabelField
        '
        Me.SettingsLabelField.Name = "SettingsLabelField"
        Me.SettingsLabelField.Location = New System.Drawing.Point(8, 558)
        Me.SettingsLabelField.Size = New System.Drawing.Size(320, 20)
        Me.SettingsLabelField.TabIndex = 13
        Me.SettingsLabelField.Text = "Settings"
        Me.Controls.Add(Me.SettingsLabelField)
        '
        'TableOptionsPanel
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 592)
        Me.Name = "TableOptionsPanel"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
