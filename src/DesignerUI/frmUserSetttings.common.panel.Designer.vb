Namespace DesignerUI
Partial Friend Class LanguageSettingsPage
    Inherits GalvaVik.DesignerUI.WizardStep
#Region " Windows Form Designer generated code "

    Friend WithEvents TextDirectionLabel As System.Windows.Forms.Label
    Friend WithEvents UserFormattingTip As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents AuthorInfoLabel As System.Windows.Forms.Label
    Friend WithEvents RightToLeftRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FormattingLabel As System.Windows.Forms.Label
    Friend WithEvents LeftToRightRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FormattingComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UserMessagesTip As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents VideoButton As System.Windows.Forms.Button
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents LanguagesListBox As System.Windows.Forms.ListBox
    Friend WithEvents SelectedLanguagesListBox As System.Windows.Forms.ListBox
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents AvailableLanguagesLabel As System.Windows.Forms.Label
    Friend WithEvents SelectedLanguagesLabel As System.Windows.Forms.Label
    Friend WithEvents SetDefaultButton As System.Windows.Forms.Button
    Friend _languageMap As Hashtable

    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region
    Friend WithEvents BulbIcon As System.Windows.Forms.PictureBox
    Friend WithEvents DummyEnterCheckBox As System.Windows.Forms.CheckBox


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.TextDirectionLabel = New System.Windows.Forms.Label()
        Me.UserFormattingTip = New GalvaVik.DesignerUI.InfoIconControl()
        Me.AuthorInfoLabel = New System.Windows.Forms.Label()
        Me.RightToLeftRadio = New System.Windows.Forms.RadioButton()
        Me.FormattingLabel = New System.Windows.Forms.Label()
        Me.LeftToRightRadio = New System.Windows.Forms.RadioButton()
        Me.FormattingComboBox = New System.Windows.Forms.ComboBox()
        Me.UserMessagesTip = New GalvaVik.DesignerUI.InfoIconControl()
        Me.VideoButton = New System.Windows.Forms.Button()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.LanguagesListBox = New System.Windows.Forms.ListBox()
        Me.SelectedLanguagesListBox = New System.Windows.Forms.ListBox()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.AvailableLanguagesLabel = New System.Windows.Forms.Label()
        Me.SelectedLanguagesLabel = New System.Windows.Forms.Label()
        Me.SetDefaultButton = New System.Windows.Forms.Button()
        Me.BulbIcon = New System.Windows.Forms.PictureBox()
        Me.DummyEnterCheckBox = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'TextDirectionLabel
        '
        Me.TextDirectionLabel.Name = "TextDirectionLabel"
        Me.TextDirectionLabel.Location = New System.Drawing.Point(8, 8)
        Me.TextDirectionLabel.Size = New System.Drawing.Size(320, 20)
        Me.TextDirectionLabel.TabIndex = 0
        Me.TextDirectionLabel.Text = "Text Direction"
        Me.Controls.Add(Me.TextDirectionLabel)
        '
        'UserFormattingTip
        '
        Me.UserFormattingTip.Name = "UserFormattingTip"
        Me.UserFormattingTip.Location = New System.Drawing.Point(8, 34)
        Me.UserFormattingTip.Size = New System.Drawing.Size(16, 16)
        Me.UserFormattingTip.TabIndex = 1
        Me.Controls.Add(Me.UserFormattingTip)
        '
        'AuthorInfoLabel
        '
        Me.AuthorInfoLabel.Name = "AuthorInfoLabel"
        Me.AuthorInfoLabel.Location = New System.Drawing.Point(8, 56)
        Me.AuthorInfoLabel.Size = New System.Drawing.Size(320, 20)
        Me.AuthorInfoLabel.TabIndex = 2
        Me.AuthorInfoLabel.Text = "Author Info"
        Me.Controls.Add(Me.AuthorInfoLabel)
        '
        'RightToLeftRadio
        '
        Me.RightToLeftRadio.Name = "RightToLeftRadio"
        Me.RightToLeftRadio.Location = New System.Drawing.Point(8, 82)
        Me.RightToLeftRadio.Size = New System.Drawing.Size(320, 20)
        Me.RightToLeftRadio.TabIndex = 3
        Me.RightToLeftRadio.Text = "Right To Left"
        Me.Controls.Add(Me.RightToLeftRadio)
        '
        'FormattingLabel
        '
        Me.FormattingLabel.Name = "FormattingLabel"
        Me.FormattingLabel.Location = New System.Drawing.Point(8, 108)
        Me.FormattingLabel.Size = New System.Drawing.Size(320, 20)
        Me.FormattingLabel.TabIndex = 4
        Me.FormattingLabel.Text = "Formatting"
        Me.Controls.Add(Me.FormattingLabel)
        '
        'LeftToRightRadio
        '
        Me.LeftToRightRadio.Name = "LeftToRightRadio"
        Me.LeftToRightRadio.Location = New System.Drawing.Point(8, 134)
        Me.LeftToRightRadio.Size = New System.Drawing.Size(320, 20)
        Me.LeftToRightRadio.TabIndex = 5
        Me.LeftToRightRadio.Text = "Left To Right"
        Me.Controls.Add(Me.LeftToRightRadio)
        '
        'FormattingComboBox
        '
        Me.FormattingComboBox.Name = "FormattingComboBox"
        Me.FormattingComboBox.Location = New System.Drawing.Point(8, 160)
        Me.FormattingComboBox.Size = New System.Drawing.Size(320, 21)
        Me.FormattingComboBox.TabIndex = 6
        Me.Controls.Add(Me.FormattingComboBox)
        '
        'UserMessagesTip
        '
        Me.UserMessagesTip.Name = "UserMessagesTip"
        Me.UserMessagesTip.Location = New System.Drawing.Point(8, 187)
        Me.UserMessagesTip.Size = New System.Drawing.Size(16, 16)
        Me.UserMessagesTip.TabIndex = 7
        Me.Controls.Add(Me.UserMessagesTip)
        '
        'VideoButton
        '
        Me.VideoButton.Name = "VideoButton"
        Me.VideoButton.Location = New System.Drawing.Point(8, 209)
        Me.VideoButton.Size = New System.Drawing.Size(90, 24)
        Me.VideoButton.TabIndex = 8
        Me.VideoButton.Text = "Video"
        Me.Controls.Add(Me.VideoButton)
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Location = New System.Drawing.Point(8, 239)
        Me.HeaderLabel.Size = New System.Drawing.Size(320, 20)
        Me.HeaderLabel.TabIndex = 9
        Me.HeaderLabel.Text = "Header"
        Me.Controls.Add(Me.HeaderLabel)
        '
        'LanguagesListBox
        '
        Me.LanguagesListBox.Name = "LanguagesListBox"
        Me.LanguagesListBox.Location = New System.Drawing.Point(8, 265)
        Me.LanguagesListBox.Size = New System.Drawing.Size(320, 96)
        Me.LanguagesListBox.TabIndex = 10
        Me.Controls.Add(Me.LanguagesListBox)
        '
        'SelectedLanguagesListBox
        '
        Me.SelectedLanguagesListBox.Name = "SelectedLanguagesListBox"
        Me.SelectedLanguagesListBox.Location = New System.Drawing.Point(8, 367)
        Me.SelectedLanguagesListBox.Size = New System.Drawing.Size(320, 96)
        Me.SelectedLanguagesListBox.TabIndex = 11
        Me.Controls.Add(Me.SelectedLanguagesListBox)
        '
        'AddButton
        '
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Location = New System.Drawing.Point(8, 469)
        Me.AddButton.Size = New System.Drawing.Size(90, 24)
        Me.AddButton.TabIndex = 12
        Me.AddButton.Text = "Add"
        Me.Controls.Add(Me.AddButton)
        '
        'RemoveButton
        '
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Location = New System.Drawing.Point(8, 499)
        Me.RemoveButton.Size = New System.Drawing.Size(90, 24)
        Me.RemoveButton.TabIndex = 13
        Me.RemoveButton.Text = "Remove"
        Me.Controls.Add(Me.RemoveButton)
        '
        'AvailableLanguagesLabel
        '
        Me.AvailableLanguagesLabel.Name = "AvailableLanguagesLabel"
        Me.AvailableLanguagesLabel.Location = New System.Drawing.Point(8, 529)
        Me.AvailableLanguagesLabel.Size = New System.Drawing.Size(320, 20)
        Me.AvailableLanguagesLabel.TabIndex = 14
        Me.AvailableLanguagesLabel.Text = "Available Languages"
        Me.Controls.Add(Me.AvailableLanguagesLabel)
        '
        'SelectedLanguagesLabel
        '
        Me.SelectedLanguagesLabel.Name = "SelectedLanguagesLabel"
        Me.SelectedLanguagesLabel.Location = New System.Drawing.Point(8, 555)
        Me.SelectedLanguagesLabel.Size = New System.Drawing.Size(320, 20)
        Me.SelectedLanguagesLabel.TabIndex = 15
        Me.SelectedLanguagesLabel.Text = "Selected Languages"
        Me.Controls.Add(Me.SelectedLanguagesLabel)
        '
        'SetDefaultButton
        '
        Me.SetDefaultButton.Name = "SetDefaultButton"
        Me.SetDefaultButton.Location = New System.Drawing.Point(8, 581)
        Me.SetDefaultButton.Size = New System.Drawing.Size(90, 24)
        Me.SetDefaultButton.TabIndex = 16
        Me.SetDefaultButton.Text = "Set Default"
        Me.Controls.Add(Me.SetDefaultButton)
        '
        'BulbIcon
        '
        Me.BulbIcon.Name = "BulbIcon"
        Me.BulbIcon.Location = New System.Drawing.Point(8, 611)
        Me.BulbIcon.Size = New System.Drawing.Size(16, 16)
        Me.BulbIcon.TabIndex = 17
        Me.Controls.Add(Me.BulbIcon)
        '
        'DummyEnterCheckBox
        '
        Me.DummyEnterCheckBox.Name = "DummyEnterCheckBox"
        Me.DummyEnterCheckBox.Location = New System.Drawing.Point(8, 633)
        Me.DummyEnterCheckBox.Size = New System.Drawing.Size(320, 20)
        Me.DummyEnterCheckBox.TabIndex = 18
        Me.DummyEnterCheckBox.Text = "Dummy Enter"
        Me.Controls.Add(Me.DummyEnterCheckBox)
        '
        'LanguageSettingsPage
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 640)
        Me.Name = "LanguageSettingsPage"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
