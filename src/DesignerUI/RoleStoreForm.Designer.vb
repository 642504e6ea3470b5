Namespace DesignerUI
Partial Class RoleStoreForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not IsConfirmed Then
            SharedSettingsStore.ConnectionString = ""
            SharedSettingsStore.Name = ""
        End If
        Try
            If disposing AndAlso Container IsNot Nothing Then
                Container.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents RoleStoreNameControl As System.Windows.Forms.TextBox
    Friend WithEvents ConnectionStringLabelControl As System.Windows.Forms.Label
    Friend WithEvents ConnectionStringTextBoxControl As System.Windows.Forms.TextBox
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents CancelButtonControl As System.Windows.Forms.Button
    Friend WithEvents OkButtonControl As System.Windows.Forms.Button
    Friend WithEvents Example1LabelControl As System.Windows.Forms.Label
    Friend WithEvents Example1ExplanationLabel As System.Windows.Forms.Label
    Friend WithEvents Example2ExplanationControl As System.Windows.Forms.Label
    Friend WithEvents Example2Label As System.Windows.Forms.Label
    Friend WithEvents RoleInfoTipControl As InfoIconControl
    Friend WithEvents FileBasedStoreRadioControl As System.Windows.Forms.RadioButton
    Friend WithEvents AdStoreRadioControl As System.Windows.Forms.RadioButton
    Friend WithEvents FileStoreComboBoxControl As System.Windows.Forms.ComboBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents AdStoreComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PolicyStoreGroupBoxControl As System.Windows.Forms.GroupBox
    Friend WithEvents ConnectionStringGroupBoxControl As System.Windows.Forms.GroupBox
    Friend WithEvents PopulateAdStringButtonControl As System.Windows.Forms.Button
    Friend Container As System.ComponentModel.IContainer
    Friend WithEvents AddNameLabel As System.Windows.Forms.Label


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Container = New System.ComponentModel.Container()
        Me.RoleStoreNameControl = New System.Windows.Forms.TextBox()
        Me.ConnectionStringLabelControl = New System.Windows.Forms.Label()
        Me.ConnectionStringTextBoxControl = New System.Windows.Forms.TextBox()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.CancelButtonControl = New System.Windows.Forms.Button()
        Me.OkButtonControl = New System.Windows.Forms.Button()
        Me.Example1LabelControl = New System.Windows.Forms.Label()
        Me.Example1ExplanationLabel = New System.Windows.Forms.Label()
        Me.Example2ExplanationControl = New System.Windows.Forms.Label()
        Me.Example2Label = New System.Windows.Forms.Label()
        Me.RoleInfoTipControl = New InfoIconControl()
        Me.FileBasedStoreRadioControl = New System.Windows.Forms.RadioButton()
        Me.AdStoreRadioControl = New System.Windows.Forms.RadioButton()
        Me.FileStoreComboBoxControl = New System.Windows.Forms.ComboBox()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.AdStoreComboBox = New System.Windows.Forms.ComboBox()
        Me.PolicyStoreGroupBoxControl = New System.Windows.Forms.GroupBox()
        Me.ConnectionStringGroupBoxControl = New System.Windows.Forms.GroupBox()
        Me.PopulateAdStringButtonControl = New System.Windows.Forms.Button()
        Me.AddNameLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'RoleStoreNameControl
        '
        Me.RoleStoreNameControl.Name = "RoleStoreNameControl"
        Me.RoleStoreNameControl.Location = New System.Drawing.Point(8, 8)
        Me.RoleStoreNameControl.Size = New System.Drawing.Size(320, 20)
        Me.RoleStoreNameControl.TabIndex = 0
        Me.Controls.Add(Me.RoleStoreNameControl)
        '
        'ConnectionStringLabelControl
        '
        Me.ConnectionStringLabelControl.Name = "ConnectionStringLabelControl"
        Me.ConnectionStringLabelControl.Location = New System.Drawing.Point(8, 34)
        Me.ConnectionStringLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.ConnectionStringLabelControl.TabIndex = 1
        Me.ConnectionStringLabelControl.Text = "Connection String Label"
        Me.Controls.Add(Me.ConnectionStringLabelControl)
        '
        'ConnectionStringTextBoxControl
        '
        Me.ConnectionStringTextBoxControl.Name = "ConnectionStringTextBoxControl"
        Me.ConnectionStringTextBoxControl.Location = New System.Drawing.Point(8, 60)
        Me.ConnectionStringTextBoxControl.Size = New System.Drawing.Size(320, 20)
        Me.ConnectionStringTextBoxControl.TabIndex = 2
        Me.Controls.Add(Me.ConnectionStringTextBoxControl)
        '
        'ClearButton
        '
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Location = New System.Drawing.Point(8, 86)
        Me.ClearButton.Size = New System.Drawing.Size(90, 24)
        Me.ClearButton.TabIndex = 3
        Me.ClearButton.Text = "Clear"
        Me.Controls.Add(Me.ClearButton)
        '
        'CancelButtonControl
        '
        Me.CancelButtonControl.Name = "CancelButtonControl"
        Me.CancelButtonControl.Location = New System.Drawing.Point(8, 116)
        Me.CancelButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.CancelButtonControl.TabIndex = 4
        Me.CancelButtonControl.Text = "Cancel Button"
        Me.Controls.Add(Me.CancelButtonControl)
        '
        'OkButtonControl
        '
        Me.OkButtonControl.Name = "OkButtonControl"
        Me.OkButtonControl.Location = New System.Drawing.Point(8, 146)
        Me.OkButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.OkButtonControl.TabIndex = 5
        Me.OkButtonControl.Text = "Ok Button"
        Me.Controls.Add(Me.OkButtonControl)
        '
        'Example1LabelControl
        '
        Me.Example1LabelControl.Name = "Example1LabelControl"
        Me.Example1LabelControl.Location = New System.Drawing.Point(8, 176)
        Me.Example1LabelControl.Size = New System.Drawing.Size(320, 20)
        Me.Example1LabelControl.TabIndex = 6
        Me.Example1LabelControl.Text = "Example1 Label"
        Me.Controls.Add(Me.Example1LabelControl)
        '
        'Example1ExplanationLabel
        '
        Me.Example1ExplanationLabel.Name = "Example1ExplanationLabel"
        Me.Example1ExplanationLabel.Location = New System.Drawing.Point(8, 202)
        Me.Example1ExplanationLabel.Size = New System.Drawing.Size(320, 20)
        Me.Example1ExplanationLabel.TabIndex = 7
        Me.Example1ExplanationLabel.Text = "Example1 Explanation"
        Me.Controls.Add(Me.Example1ExplanationLabel)
        '
        'Example2ExplanationControl
        '
        Me.Example2ExplanationControl.Name = "Example2ExplanationControl"
        Me.Example2ExplanationControl.Location = New System.Drawing.Point(8, 228)
        Me.Example2ExplanationControl.Size = New System.Drawing.Size(320, 20)
        Me.Example2ExplanationControl.TabIndex = 8
        Me.Example2ExplanationControl.Text = "Example2 Explanation"
        Me.Controls.Add(Me.Example2ExplanationControl)
        '
        'Example2Label
        '
        Me.Example2Label.Name = "Example2Label"
        Me.Example2Label.Location = New System.Drawing.Point(8, 254)
        Me.Example2Label.Size = New System.Drawing.Size(320, 20)
        Me.Example2Label.TabIndex = 9
        Me.Example2Label.Text = "Example2"
        Me.Controls.Add(Me.Example2Label)
        '
        'RoleInfoTipControl
        '
        Me.RoleInfoTipControl.Name = "RoleInfoTipControl"
        Me.RoleInfoTipControl.Location = New System.Drawing.Point(8, 280)
        Me.RoleInfoTipControl.Size = New System.Drawing.Size(16, 16)
        Me.RoleInfoTipControl.TabIndex = 10
        Me.Controls.Add(Me.RoleInfoTipControl)
        '
        'FileBasedStoreRadioControl
        '
        Me.FileBasedStoreRadioControl.Name = "FileBasedStoreRadioControl"
        Me.FileBasedStoreRadioControl.Location = New System.Drawing.Point(8, 302)
        Me.FileBasedStoreRadioControl.Size = New System.Drawing.Size(320, 20)
        Me.FileBasedStoreRadioControl.TabIndex = 11
        Me.FileBasedStoreRadioControl.Text = "File Based Store Radio"
        Me.Controls.Add(Me.FileBasedStoreRadioControl)
        '
        'AdStoreRadioControl
        '
        Me.AdStoreRadioControl.Name = "AdStoreRadioControl"
        Me.AdStoreRadioControl.Location = New System.Drawing.Point(8, 328)
        Me.AdStoreRadioControl.Size = New System.Drawing.Size(320, 20)
        Me.AdStoreRadioControl.TabIndex = 12
        Me.AdStoreRadioControl.Text = "Ad Store Radio"
        Me.Controls.Add(Me.AdStoreRadioControl)
        '
        'FileStoreComboBoxControl
        '
        Me.FileStoreComboBoxControl.Name = "FileStoreComboBoxControl"
        Me.FileStoreComboBoxControl.Location = New System.Drawing.Point(8, 354)
        Me.FileStoreComboBoxControl.Size = New System.Drawing.Size(320, 21)
        Me.FileStoreComboBoxControl.TabIndex = 13
        Me.Controls.Add(Me.FileStoreComboBoxControl)
        '
        'BrowseButton
        '
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Location = New System.Drawing.Point(8, 381)
        Me.BrowseButton.Size = New System.Drawing.Size(90, 24)
        Me.BrowseButton.TabIndex = 14
        Me.BrowseButton.Text = "Browse"
        Me.Controls.Add(Me.BrowseButton)
        '
        'AdStoreComboBox
        '
        Me.AdStoreComboBox.Name = "AdStoreComboBox"
        Me.AdStoreComboBox.Location = New System.Drawing.Point(8, 411)
        Me.AdStoreComboBox.Size = New System.Drawing.Size(320, 21)
        Me.AdStoreComboBox.TabIndex = 15
        Me.Controls.Add(Me.AdStoreComboBox)
        '
        'PolicyStoreGroupBoxControl
        '
        Me.PolicyStoreGroupBoxControl.Name = "PolicyStoreGroupBoxControl"
        Me.PolicyStoreGroupBoxControl.Location = New System.Drawing.Point(8, 438)
        Me.PolicyStoreGroupBoxControl.Size = New System.Drawing.Size(320, 96)
        Me.PolicyStoreGroupBoxControl.TabIndex = 16
        Me.PolicyStoreGroupBoxControl.Text = "Policy Store Group Box"
        Me.Controls.Add(Me.PolicyStoreGroupBoxControl)
        '
        'ConnectionStringGroupBoxControl
        '
        Me.ConnectionStringGroupBoxControl.Name = "ConnectionStringGroupBoxControl"
        Me.ConnectionStringGroupBoxControl.Location = New System.Drawing.Point(8, 540)
        Me.ConnectionStringGroupBoxControl.Size = New System.Drawing.Size(320, 96)
        Me.ConnectionStringGroupBoxControl.TabIndex = 17
        Me.ConnectionStringGroupBoxControl.Text = "Connection String Group Box"
        Me.Controls.Add(Me.ConnectionStringGroupBoxControl)
        '
        'PopulateAdStringButtonControl
        '
        Me.PopulateAdStringButtonControl.Name = "PopulateAdStringButtonControl"
        Me.PopulateAdStringButtonControl.Location = New System.Drawing.Point(8, 642)
        Me.PopulateAdStringButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.PopulateAdStringButtonControl.TabIndex = 18
        Me.PopulateAdStringButtonControl.Text = "Populate Ad String Button"
        Me.Controls.Add(Me.PopulateAdStringButtonControl)
        '
        'AddNameLabel
        '
        Me.AddNameLabel.Name = "AddNameLabel"
        Me.AddNameLabel.Location = New System.Drawing.Point(8, 672)
        Me.AddNameLabel.Size = New System.Drawing.Size(320, 20)
        Me.AddNameLabel.TabIndex = 19
        Me.AddNameLabel.Text = "Add Name"
        Me.Controls.Add(Me.AddNameLabel)
        '
        'RoleStoreForm
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 640)
        Me.Name = "RoleStoreForm"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
