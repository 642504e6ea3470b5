Namespace DesignerUI
Partial Class UrlParameterDialog
    Inherits BaseForm

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents EmbedImagesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents RedirectParamsLabel As System.Windows.Forms.Label
    Friend WithEvents AddSubjectExpressionButton As System.Windows.Forms.Button
    Friend WithEvents SubjectLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents FullUrlRadio As System.Windows.Forms.RadioButton
    Friend WithEvents AddExpressionToContentButton As System.Windows.Forms.Button
    Friend WithEvents TextLabel As System.Windows.Forms.Label
    Friend WithEvents SubjectPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentUrlLabel As System.Windows.Forms.Label
    Friend WithEvents ParameterHintLabel As System.Windows.Forms.Label
    Friend WithEvents ContentGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SubjectTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ContentUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ContentRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ContentUrlRadio As System.Windows.Forms.RadioButton
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents ContentOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UrlOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents ParameterListBox As System.Windows.Forms.ListBox
    Friend WithEvents AspxPageDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents RedirectHelpPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents AddParameterButton As System.Windows.Forms.Button
    Friend WithEvents EditParameterButton As System.Windows.Forms.Button
    Friend WithEvents DeleteParameterButton As System.Windows.Forms.Button

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.EmbedImagesRadio = New System.Windows.Forms.RadioButton()
        Me.RedirectParamsLabel = New System.Windows.Forms.Label()
        Me.AddSubjectExpressionButton = New System.Windows.Forms.Button()
        Me.SubjectLabel = New System.Windows.Forms.Label()
        Me.OptionsPanel = New System.Windows.Forms.Panel()
        Me.FullUrlRadio = New System.Windows.Forms.RadioButton()
        Me.AddExpressionToContentButton = New System.Windows.Forms.Button()
        Me.TextLabel = New System.Windows.Forms.Label()
        Me.SubjectPanel = New System.Windows.Forms.Panel()
        Me.ContentUrlLabel = New System.Windows.Forms.Label()
        Me.ParameterHintLabel = New System.Windows.Forms.Label()
        Me.ContentGroup = New System.Windows.Forms.GroupBox()
        Me.SubjectTextBox = New System.Windows.Forms.TextBox()
        Me.ContentUrlTextBox = New System.Windows.Forms.TextBox()
        Me.ContentRadio = New System.Windows.Forms.RadioButton()
        Me.ContentUrlRadio = New System.Windows.Forms.RadioButton()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.ContentOptionsPanel = New System.Windows.Forms.Panel()
        Me.ContentTextBox = New System.Windows.Forms.TextBox()
        Me.UrlOptionsPanel = New System.Windows.Forms.Panel()
        Me.ParameterListBox = New System.Windows.Forms.ListBox()
        Me.AspxPageDialog = New System.Windows.Forms.OpenFileDialog()
        Me.RedirectHelpPictureBox = New System.Windows.Forms.PictureBox()
        Me.AddParameterButton = New System.Windows.Forms.Button()
        Me.EditParameterButton = New System.Windows.Forms.Button()
        Me.DeleteParameterButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'EmbedImagesRadio
        '
        Me.EmbedImagesRadio.Name = "EmbedImagesRadio"
        Me.EmbedImagesRadio.Location = New System.Drawing.Point(8, 8)
        Me.EmbedImagesRadio.Size = New System.Drawing.Size(320, 20)
        Me.EmbedImagesRadio.TabIndex = 0
        Me.EmbedImagesRadio.Text = "Embed Images"
        Me.Controls.Add(Me.EmbedImagesRadio)
        '
        'RedirectParamsLabel
        '
        Me.RedirectParamsLabel.Name = "RedirectParamsLabel"
        Me.RedirectParamsLabel.Location = New System.Drawing.Point(8, 34)
        Me.RedirectParamsLabel.Size = New System.Drawing.Size(320, 20)
        Me.RedirectParamsLabel.TabIndex = 1
        Me.RedirectParamsLabel.Text = "Redirect Params"
        Me.Controls.Add(Me.RedirectParamsLabel)
        '
        'AddSubjectExpressionButton
        '
        Me.AddSubjectExpressionButton.Name = "AddSubjectExpressionButton"
        Me.AddSubjectExpressionButton.Location = New System.Drawing.Point(8, 60)
        Me.AddSubjectExpressionButton.Size = New System.Drawing.Size(90, 24)
        Me.AddSubjectExpressionButton.TabIndex = 2
        Me.AddSubjectExpressionButton.Text = "Add Subject Expression"
        Me.Controls.Add(Me.AddSubjectExpressionButton)
        '
        'SubjectLabel
        '
        Me.SubjectLabel.Name = "SubjectLabel"
        Me.SubjectLabel.Location = New System.Drawing.Point(8, 90)
        Me.SubjectLabel.Size = New System.Drawing.Size(320, 20)
        Me.SubjectLabel.TabIndex = 3
        Me.SubjectLabel.Text = "Subject"
        Me.Controls.Add(Me.SubjectLabel)
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Name = "OptionsPanel"
        Me.OptionsPanel.Location = New System.Drawing.Point(8, 116)
        Me.OptionsPanel.Size = New System.Drawing.Size(320, 96)
        Me.OptionsPanel.TabIndex = 4
        Me.Controls.Add(Me.OptionsPanel)
        '
        'FullUrlRadio
        '
        Me.FullUrlRadio.Name = "FullUrlRadio"
        Me.FullUrlRadio.Location = New System.Drawing.Point(8, 218)
        Me.FullUrlRadio.Size = New System.Drawing.Size(320, 20)
        Me.FullUrlRadio.TabIndex = 5
        Me.FullUrlRadio.Text = "Full Url"
        Me.Controls.Add(Me.FullUrlRadio)
        '
        'AddExpressionToContentButton
        '
        Me.AddExpressionToContentButton.Name = "AddExpressionToContentButton"
        Me.AddExpressionToContentButton.Location = New System.Drawing.Point(8, 244)
        Me.AddExpressionToContentButton.Size = New System.Drawing.Size(90, 24)
        Me.AddExpressionToContentButton.TabIndex = 6
        Me.AddExpressionToContentButton.Text = "Add Expression To Content"
        Me.Controls.Add(Me.AddExpressionToContentButton)
        '
        'TextLabel
        '
        Me.TextLabel.Name = "TextLabel"
        Me.TextLabel.Location = New System.Drawing.Point(8, 274)
        Me.TextLabel.Size = New System.Drawing.Size(320, 20)
        Me.TextLabel.TabIndex = 7
        Me.TextLabel.Text = "Text"
        Me.Controls.Add(Me.TextLabel)
        '
        'SubjectPanel
        '
        Me.SubjectPanel.Name = "SubjectPanel"
        Me.SubjectPanel.Location = New System.Drawing.Point(8, 300)
        Me.SubjectPanel.Size = New System.Drawing.Size(320, 96)
        Me.SubjectPanel.TabIndex = 8
        Me.Controls.Add(Me.SubjectPanel)
        '
        'ContentUrlLabel
        '
        Me.ContentUrlLabel.Name = "ContentUrlLabel"
        Me.ContentUrlLabel.Location = New System.Drawing.Point(8, 402)
        Me.ContentUrlLabel.Size = New System.Drawing.Size(320, 20)
        Me.ContentUrlLabel.TabIndex = 9
        Me.ContentUrlLabel.Text = "Content Url"
        Me.Controls.Add(Me.ContentUrlLabel)
        '
        'ParameterHintLabel
        '
        Me.ParameterHintLabel.Name = "ParameterHintLabel"
        Me.ParameterHintLabel.Location = New System.Drawing.Point(8, 428)
        Me.ParameterHintLabel.Size = New System.Drawing.Size(320, 20)
        Me.ParameterHintLabel.TabIndex = 10
        Me.ParameterHintLabel.Text = "Parameter Hint"
        Me.Controls.Add(Me.ParameterHintLabel)
        '
        'ContentGroup
        '
        Me.ContentGroup.Name = "ContentGroup"
        Me.ContentGroup.Location = New System.Drawing.Point(8, 454)
        Me.ContentGroup.Size = New System.Drawing.Size(320, 96)
        Me.ContentGroup.TabIndex = 11
        Me.ContentGroup.Text = "Content Group"
        Me.Controls.Add(Me.ContentGroup)
        '
        'SubjectTextBox
        '
        Me.SubjectTextBox.Name = "SubjectTextBox"
        Me.SubjectTextBox.Location = New System.Drawing.Point(8, 556)
        Me.SubjectTextBox.Size = New System.Drawing.Size(320, 20)
        Me.SubjectTextBox.TabIndex = 12
        Me.Controls.Add(Me.SubjectTextBox)
        '
        'ContentUrlTextBox
        '
        Me.ContentUrlTextBox.Name = "ContentUrlTextBox"
        Me.ContentUrlTextBox.Location = New System.Drawing.Point(8, 582)
        Me.ContentUrlTextBox.Size = New System.Drawing.Size(320, 20)
        Me.ContentUrlTextBox.TabIndex = 13
        Me.Controls.Add(Me.ContentUrlTextBox)
        '
        'ContentRadio
        '
        Me.ContentRadio.Name = "ContentRadio"
        Me.ContentRadio.Location = New System.Drawing.Point(8, 608)
        Me.ContentRadio.Size = New System.Drawing.Size(320, 20)
        Me.ContentRadio.TabIndex = 14
        Me.ContentRadio.Text = "Content"
        Me.Controls.Add(Me.ContentRadio)
        '
        'ContentUrlRadio
        '
        Me.ContentUrlRadio.Name = "ContentUrlRadio"
        Me.ContentUrlRadio.Location = New System.Drawing.Point(8, 634)
        Me.ContentUrlRadio.Size = New System.Drawing.Size(320, 20)
        Me.ContentUrlRadio.TabIndex = 15
        Me.ContentUrlRadio.Text = "Content Url"
        Me.Controls.Add(Me.ContentUrlRadio)
        '
        'BrowseButton
        '
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Location = New System.Drawing.Point(8, 660)
        Me.BrowseButton.Size = New System.Drawing.Size(90, 24)
        Me.BrowseButton.TabIndex = 16
        Me.BrowseButton.Text = "Browse"
        Me.Controls.Add(Me.BrowseButton)
        '
        'ContentOptionsPanel
        '
        Me.ContentOptionsPanel.Name = "ContentOptionsPanel"
        Me.ContentOptionsPanel.Location = New System.Drawing.Point(8, 690)
        Me.ContentOptionsPanel.Size = New System.Drawing.Size(320, 96)
        Me.ContentOptionsPanel.TabIndex = 17
        Me.Controls.Add(Me.ContentOptionsPanel)
        '
        'ContentTextBox
        '
        Me.ContentTextBox.Name = "ContentTextBox"
        Me.ContentTextBox.Location = New System.Drawing.Point(8, 792)
        Me.ContentTextBox.Size = New System.Drawing.Size(320, 20)
        Me.ContentTextBox.TabIndex = 18
        Me.Controls.Add(Me.ContentTextBox)
        '
        'UrlOptionsPanel
        '
        Me.UrlOptionsPanel.Name = "UrlOptionsPanel"
        Me.UrlOptionsPanel.Location = New System.Drawing.Point(8, 818)
        Me.UrlOptionsPanel.Size = New System.Drawing.Size(320, 96)
        Me.UrlOptionsPanel.TabIndex = 19
        Me.Controls.Add(Me.UrlOptionsPanel)
        '
        'ParameterListBox
        '
        Me.ParameterListBox.Name = "ParameterListBox"
        Me.ParameterListBox.Location = New System.Drawing.Point(8, 920)
        Me.ParameterListBox.Size = New System.Drawing.Size(320, 96)
        Me.ParameterListBox.TabIndex = 20
        Me.Controls.Add(Me.ParameterListBox)
        '
        'RedirectHelpPictureBox
        '
        Me.RedirectHelpPictureBox.Name = "RedirectHelpPictureBox"
        Me.RedirectHelpPictureBox.Location = New System.Drawing.Point(8, 1022)
        Me.RedirectHelpPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.RedirectHelpPictureBox.TabIndex = 21
        Me.Controls.Add(Me.RedirectHelpPictureBox)
        '
        'AddParameterButton
        '
        Me.AddParameterButton.Name = "AddParameterButton"
        Me.AddParameterButton.Location = New System.Drawing.Point(8, 1044)
        Me.AddParameterButton.Size = New System.Drawing.Size(90, 24)
        Me.AddParameterButton.TabIndex = 22
        Me.AddParameterButton.Text = "Add Parameter"
        Me.Controls.Add(Me.AddParameterButton)
        '
        'EditParameterButton
        '
        Me.EditParameterButton.Name = "EditParameterButton"
        Me.EditParameterButton.Location = New System.Drawing.Point(8, 1074)
        Me.EditParameterButton.Size = New System.Drawing.Size(90, 24)
        Me.EditParameterButton.TabIndex = 23
        Me.EditParameterButton.Text = "Edit Parameter"
        Me.Controls.Add(Me.EditParameterButton)
        '
        'DeleteParameterButton
        '
        Me.DeleteParameterButton.Name = "DeleteParameterButton"
        Me.DeleteParameterButton.Location = New System.Drawing.Point(8, 1104)
        Me.DeleteParameterButton.Size = New System.Drawing.Size(90, 24)
        Me.DeleteParameterButton.TabIndex = 24
        Me.DeleteParameterButton.Text = "Delete Parameter"
        Me.Controls.Add(Me.DeleteParameterButton)
        '
        'UrlParameterDialog
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 640)
        Me.Name = "UrlParameterDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
