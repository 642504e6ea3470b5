Option Strict Off
Option Explicit On

Namespace DesignerUI.ConfigWizard
Partial Class SubstitutionStepEditor
	Inherits CodeEditorStep

	Private components As System.ComponentModel.IContainer

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents EnterValuePanel As System.Windows.Forms.Panel
	Friend WithEvents AdditionalDescTextBox As System.Windows.Forms.TextBox
	Friend WithEvents BrowseButton As System.Windows.Forms.Button
	Friend WithEvents ResourceGroup As System.Windows.Forms.GroupBox
	Friend WithEvents EnterResourcePanel As System.Windows.Forms.Panel
	Friend WithEvents ValueTextBox As System.Windows.Forms.TextBox
	Friend WithEvents FileSelectionGroup As System.Windows.Forms.GroupBox
	Friend WithEvents DescriptionGroup As System.Windows.Forms.GroupBox
	Friend WithEvents OpenFileDialogPanel As System.Windows.Forms.Panel
	Friend WithEvents SecondLabel As System.Windows.Forms.Label
	Friend WithEvents SelectedFileLabel As System.Windows.Forms.Label
	Friend WithEvents ThirdLabel As System.Windows.Forms.Label
	Friend WithEvents DestinationFileLabel As System.Windows.Forms.Label
	Friend WithEvents FirstRadioButton As System.Windows.Forms.RadioButton

	Friend WithEvents DescriptionForSvrDBTextBox As System.Windows.Forms.TextBox
	Friend WithEvents ResourceComboBox As System.Windows.Forms.ComboBox
	Friend WithEvents NewValueTextBox As System.Windows.Forms.TextBox
	Friend WithEvents SecondRadioButton As System.Windows.Forms.RadioButton
	Friend WithEvents DescriptionForSvrDBGroup As System.Windows.Forms.GroupBox
	Friend WithEvents TableFieldGroup As FieldSelectorControl
	Friend WithEvents ShowAsLabel As System.Windows.Forms.Label

    Friend WithEvents SubstitutionsLabel As System.Windows.Forms.Label

	Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog
	Friend WithEvents ChildControlLabel As System.Windows.Forms.Label
	Friend WithEvents ParentControlComboBox As System.Windows.Forms.ComboBox
	Friend WithEvents ChildControlComboBox As System.Windows.Forms.ComboBox
	Friend WithEvents SubstitutionValuesListBox As System.Windows.Forms.ListBox

	Friend WithEvents TableFieldSelectorPanel As System.Windows.Forms.Panel


	Friend WithEvents ParentControlLabel As System.Windows.Forms.Label
	Friend WithEvents ControlsSelectorPanel As System.Windows.Forms.Panel
    Friend WithEvents LeftPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents RightPanel As System.Windows.Forms.Panel
    Friend WithEvents VerticalSplitter As System.Windows.Forms.Splitter
    Friend WithEvents SubstitutionsListBox As System.Windows.Forms.ListBox

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.EnterValuePanel = New System.Windows.Forms.Panel()
        Me.AdditionalDescTextBox = New System.Windows.Forms.TextBox()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.ResourceGroup = New System.Windows.Forms.GroupBox()
        Me.EnterResourcePanel = New System.Windows.Forms.Panel()
        Me.ValueTextBox = New System.Windows.Forms.TextBox()
        Me.FileSelectionGroup = New System.Windows.Forms.GroupBox()
        Me.DescriptionGroup = New System.Windows.Forms.GroupBox()
        Me.OpenFileDialogPanel = New System.Windows.Forms.Panel()
        Me.SecondLabel = New System.Windows.Forms.Label()
        Me.SelectedFileLabel = New System.Windows.Forms.Label()
        Me.ThirdLabel = New System.Windows.Forms.Label()
        Me.DestinationFileLabel = New System.Windows.Forms.Label()
        Me.FirstRadioButton = New System.Windows.Forms.RadioButton()
        Me.DescriptionForSvrDBTextBox = New System.Windows.Forms.TextBox()
        Me.ResourceComboBox = New System.Windows.Forms.ComboBox()
        Me.NewValueTextBox = New System.Windows.Forms.TextBox()
        Me.SecondRadioButton = New System.Windows.Forms.RadioButton()
        Me.DescriptionForSvrDBGroup = New System.Windows.Forms.GroupBox()
        Me.ShowAsLabel = New System.Windows.Forms.Label()
        Me.SubstitutionsLabel = New System.Windows.Forms.Label()
        Me.FileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ChildControlLabel = New System.Windows.Forms.Label()
        Me.ParentControlComboBox = New System.Windows.Forms.ComboBox()
        Me.ChildControlComboBox = New System.Windows.Forms.ComboBox()
        Me.SubstitutionValuesListBox = New System.Windows.Forms.ListBox()
        Me.TableFieldSelectorPanel = New System.Windows.Forms.Panel()
        Me.ParentControlLabel = New System.Windows.Forms.Label()
        Me.ControlsSelectorPanel = New System.Windows.Forms.Panel()
        Me.LeftPanel = New System.Windows.Forms.Panel()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.RightPanel = New System.Windows.Forms.Panel()
        Me.VerticalSplitter = New System.Windows.Forms.Splitter()
        Me.SubstitutionsListBox = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'EnterValuePanel
        '
        Me.EnterValuePanel.Name = "EnterValuePanel"
        Me.EnterValuePanel.Location = New System.Drawing.Point(8, 8)
        Me.EnterValuePanel.Size = New System.Drawing.Size(320, 96)
        Me.EnterValuePanel.TabIndex = 0
        Me.Controls.Add(Me.EnterValuePanel)
        '
        'AdditionalDescTextBox
        '
        Me.AdditionalDescTextBox.Name = "AdditionalDescTextBox"
        Me.AdditionalDescTextBox.Location = New System.Drawing.Point(8, 110)
        Me.AdditionalDescTextBox.Size = New System.Drawing.Size(320, 20)
        Me.AdditionalDescTextBox.TabIndex = 1
        Me.Controls.Add(Me.AdditionalDescTextBox)
        '
        'BrowseButton
        '
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Location = New System.Drawing.Point(8, 136)
        Me.BrowseButton.Size = New System.Drawing.Size(90, 24)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = "Browse"
        Me.Controls.Add(Me.BrowseButton)
        '
        'ResourceGroup
        '
        Me.ResourceGroup.Name = "ResourceGroup"
        Me.ResourceGroup.Location = New System.Drawing.Point(8, 166)
        Me.ResourceGroup.Size = New System.Drawing.Size(320, 96)
        Me.ResourceGroup.TabIndex = 3
        Me.ResourceGroup.Text = "Resource Group"
        Me.Controls.Add(Me.ResourceGroup)
        '
        'EnterResourcePanel
        '
        Me.EnterResourcePanel.Name = "EnterResourcePanel"
        Me.EnterResourcePanel.Location = New System.Drawing.Point(8, 268)
        Me.EnterResourcePanel.Size = New System.Drawing.Size(320, 96)
        Me.EnterResourcePanel.TabIndex = 4
        Me.Controls.Add(Me.EnterResourcePanel)
        '
        'ValueTextBox
        '
        Me.ValueTextBox.Name = "ValueTextBox"
        Me.ValueTextBox.Location = New System.Drawing.Point(8, 370)
        Me.ValueTextBox.Size = New System.Drawing.Size(320, 20)
        Me.ValueTextBox.TabIndex = 5
        Me.Controls.Add(Me.ValueTextBox)
        '
        'FileSelectionGroup
        '
        Me.FileSelectionGroup.Name = "FileSelectionGroup"
        Me.FileSelectionGroup.Location = New System.Drawing.Point(8, 396)
        Me.FileSelectionGroup.Size = New System.Drawing.Size(320, 96)
        Me.FileSelectionGroup.TabIndex = 6
        Me.FileSelectionGroup.Text = "File Selection Group"
        Me.Controls.Add(Me.FileSelectionGroup)
        '
        'DescriptionGroup
        '
        Me.DescriptionGroup.Name = "DescriptionGroup"
        Me.DescriptionGroup.Location = New System.Drawing.Point(8, 498)
        Me.DescriptionGroup.Size = New System.Drawing.Size(320, 96)
        Me.DescriptionGroup.TabIndex = 7
        Me.DescriptionGroup.Text = "Description Group"
        Me.Controls.Add(Me.DescriptionGroup)
        '
        'OpenFileDialogPanel
        '
        Me.OpenFileDialogPanel.Name = "OpenFileDialogPanel"
        Me.OpenFileDialogPanel.Location = New System.Drawing.Point(8, 600)
        Me.OpenFileDialogPanel.Size = New System.Drawing.Size(320, 96)
        Me.OpenFileDialogPanel.TabIndex = 8
        Me.Controls.Add(Me.OpenFileDialogPanel)
        '
        'SecondLabel
        '
        Me.SecondLabel.Name = "SecondLabel"
        Me.SecondLabel.Location = New System.Drawing.Point(8, 702)
        Me.SecondLabel.Size = New System.Drawing.Size(320, 20)
        Me.SecondLabel.TabIndex = 9
        Me.SecondLabel.Text = "Second"
        Me.Controls.Add(Me.SecondLabel)
        '
        'SelectedFileLabel
        '
        Me.SelectedFileLabel.Name = "SelectedFileLabel"
        Me.SelectedFileLabel.Location = New System.Drawing.Point(8, 728)
        Me.SelectedFileLabel.Size = New System.Drawing.Size(320, 20)
        Me.SelectedFileLabel.TabIndex = 10
        Me.SelectedFileLabel.Text = "Selected File"
        Me.Controls.Add(Me.SelectedFileLabel)
        '
        'ThirdLabel
        '
        Me.ThirdLabel.Name = "ThirdLabel"
        Me.ThirdLabel.Location = New System.Drawing.Point(8, 754)
        Me.ThirdLabel.Size = New System.Drawing.Size(320, 20)
        Me.ThirdLabel.TabIndex = 11
        Me.ThirdLabel.Text = "Third"
        Me.Controls.Add(Me.ThirdLabel)
        '
        'DestinationFileLabel
        '
        Me.DestinationFileLabel.Name = "DestinationFileLabel"
        Me.DestinationFileLabel.Location = New System.Drawing.Point(8, 780)
        Me.DestinationFileLabel.Size = New System.Drawing.Size(320, 20)
        Me.DestinationFileLabel.TabIndex = 12
        Me.DestinationFileLabel.Text = "Destination File"
        Me.Controls.Add(Me.DestinationFileLabel)
        '
        'FirstRadioButton
        '
        Me.FirstRadioButton.Name = "FirstRadioButton"
        Me.FirstRadioButton.Location = New System.Drawing.Point(8, 806)
        Me.FirstRadioButton.Size = New System.Drawing.Size(320, 20)
        Me.FirstRadioButton.TabIndex = 13
        Me.FirstRadioButton.Text = "First Radio"
        Me.Controls.Add(Me.FirstRadioButton)
        '
        'DescriptionForSvrDBTextBox
        '
        Me.DescriptionForSvrDBTextBox.Name = "DescriptionForSvrDBTextBox"
        Me.DescriptionForSvrDBTextBox.Location = New System.Drawing.Point(8, 832)
        Me.DescriptionForSvrDBTextBox.Size = New System.Drawing.Size(320, 20)
        Me.DescriptionForSvrDBTextBox.TabIndex = 14
        Me.Controls.Add(Me.DescriptionForSvrDBTextBox)
        '
        'ResourceComboBox
        '
        Me.ResourceComboBox.Name = "ResourceComboBox"
        Me.ResourceComboBox.Location = New System.Drawing.Point(8, 858)
        Me.ResourceComboBox.Size = New System.Drawing.Size(320, 21)
        Me.ResourceComboBox.TabIndex = 15
        Me.Controls.Add(Me.ResourceComboBox)
        '
        'NewValueTextBox
        '
        Me.NewValueTextBox.Name = "NewValueTextBox"
        Me.NewValueTextBox.Location = New System.Drawing.Point(8, 885)
        Me.NewValueTextBox.Size = New System.Drawing.Size(320, 20)
        Me.NewValueTextBox.TabIndex = 16
        Me.Controls.Add(Me.NewValueTextBox)
        '
        'SecondRadioButton
        '
        Me.SecondRadioButton.Name = "SecondRadioButton"
        Me.SecondRadioButton.Location = New System.Drawing.Point(8, 911)
        Me.SecondRadioButton.Size = New System.Drawing.Size(320, 20)
        Me.SecondRadioButton.TabIndex = 17
        Me.SecondRadioButton.Text = "Second Radio"
        Me.Controls.Add(Me.SecondRadioButton)
        '
        'DescriptionForSvrDBGroup
        '
        Me.DescriptionForSvrDBGroup.Name = "DescriptionForSvrDBGroup"
        Me.DescriptionForSvrDBGroup.Location = New System.Drawing.Point(8, 937)
        Me.DescriptionForSvrDBGroup.Size = New System.Drawing.Size(320, 96)
        Me.DescriptionForSvrDBGroup.TabIndex = 18
        Me.DescriptionForSvrDBGroup.Text = "Description For Svr DBGroup"
        Me.Controls.Add(Me.DescriptionForSvrDBGroup)
        '
        'ShowAsLabel
        '
        Me.ShowAsLabel.Name = "ShowAsLabel"
        Me.ShowAsLabel.Location = New System.Drawing.Point(8, 1039)
        Me.ShowAsLabel.Size = New System.Drawing.Size(320, 20)
        Me.ShowAsLabel.TabIndex = 19
        Me.ShowAsLabel.Text = "Show As"
        Me.Controls.Add(Me.ShowAsLabel)
        '
        'SubstitutionsLabel
        '
        Me.SubstitutionsLabel.Name = "SubstitutionsLabel"
        Me.SubstitutionsLabel.Location = New System.Drawing.Point(8, 1065)
        Me.SubstitutionsLabel.Size = New System.Drawing.Size(320, 20)
        Me.SubstitutionsLabel.TabIndex = 20
        Me.SubstitutionsLabel.Text = "Substitutions"
        Me.Controls.Add(Me.SubstitutionsLabel)
        '
        'ChildControlLabel
        '
        Me.ChildControlLabel.Name = "ChildControlLabel"
        Me.ChildControlLabel.Location = New System.Drawing.Point(8, 1091)
        Me.ChildControlLabel.Size = New System.Drawing.Size(320, 20)
        Me.ChildControlLabel.TabIndex = 21
        Me.ChildControlLabel.Text = "Child Control"
        Me.Controls.Add(Me.ChildControlLabel)
        '
        'ParentControlComboBox
        '
        Me.ParentControlComboBox.Name = "ParentControlComboBox"
        Me.ParentControlComboBox.Location = New System.Drawing.Point(8, 1117)
        Me.ParentControlComboBox.Size = New System.Drawing.Size(320, 21)
        Me.ParentControlComboBox.TabIndex = 22
        Me.Controls.Add(Me.ParentControlComboBox)
        '
        'ChildControlComboBox
        '
        Me.ChildControlComboBox.Name = "ChildControlComboBox"
        Me.ChildControlComboBox.Location = New System.Drawing.Point(8, 1144)
        Me.ChildControlComboBox.Size = New System.Drawing.Size(320, 21)
        Me.ChildControlComboBox.TabIndex = 23
        Me.Controls.Add(Me.ChildControlComboBox)
        '
        'SubstitutionValuesListBox
        '
        Me.SubstitutionValuesListBox.Name = "SubstitutionValuesListBox"
        Me.SubstitutionValuesListBox.Location = New System.Drawing.Point(8, 1171)
        Me.SubstitutionValuesListBox.Size = New System.Drawing.Size(320, 96)
        Me.SubstitutionValuesListBox.TabIndex = 24
        Me.Controls.Add(Me.SubstitutionValuesListBox)
        '
        'TableFieldSelectorPanel
        '
        Me.TableFieldSelectorPanel.Name = "TableFieldSelectorPanel"
        Me.TableFieldSelectorPanel.Location = New System.Drawing.Point(8, 1273)
        Me.TableFieldSelectorPanel.Size = New System.Drawing.Size(320, 96)
        Me.TableFieldSelectorPanel.TabIndex = 25
        Me.Controls.Add(Me.TableFieldSelectorPanel)
        '
        'ParentControlLabel
        '
        Me.ParentControlLabel.Name = "ParentControlLabel"
        Me.ParentControlLabel.Location = New System.Drawing.Point(8, 1375)
        Me.ParentControlLabel.Size = New System.Drawing.Size(320, 20)
        Me.ParentControlLabel.TabIndex = 26
        Me.ParentControlLabel.Text = "Parent Control"
        Me.Controls.Add(Me.ParentControlLabel)
        '
        'ControlsSelectorPanel
        '
        Me.ControlsSelectorPanel.Name = "ControlsSelectorPanel"
        Me.ControlsSelectorPanel.Location = New System.Drawing.Point(8, 1401)
        Me.ControlsSelectorPanel.Size = New System.Drawing.Size(320, 96)
        Me.ControlsSelectorPanel.TabIndex = 27
        Me.Controls.Add(Me.ControlsSelectorPanel)
        '
        'LeftPanel
        '
        Me.LeftPanel.Name = "LeftPanel"
        Me.LeftPanel.Location = New System.Drawing.Point(8, 1503)
        Me.LeftPanel.Size = New System.Drawing.Size(320, 96)
        Me.LeftPanel.TabIndex = 28
        Me.Controls.Add(Me.LeftPanel)
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Location = New System.Drawing.Point(8, 1605)
        Me.DescriptionLabel.Size = New System.Drawing.Size(320, 20)
        Me.DescriptionLabel.TabIndex = 29
        Me.DescriptionLabel.Text = "Description"
        Me.Controls.Add(Me.DescriptionLabel)
        '
        'MainPanel
        '
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Location = New System.Drawing.Point(8, 1631)
        Me.MainPanel.Size = New System.Drawing.Size(320, 96)
        Me.MainPanel.TabIndex = 30
        Me.Controls.Add(Me.MainPanel)
        '
        'RightPanel
        '
        Me.RightPanel.Name = "RightPanel"
        Me.RightPanel.Location = New System.Drawing.Point(8, 1733)
        Me.RightPanel.Size = New System.Drawing.Size(320, 96)
        Me.RightPanel.TabIndex = 31
        Me.Controls.Add(Me.RightPanel)
        '
        'VerticalSplitter
        '
        Me.VerticalSplitter.Name = "VerticalSplitter"
        Me.VerticalSplitter.Location = New System.Drawing.Point(8, 1835)
        Me.VerticalSplitter.Size = New System.Drawing.Size(320, 3)
        Me.VerticalSplitter.TabIndex = 32
        Me.Controls.Add(Me.VerticalSplitter)
        '
        'SubstitutionsListBox
        '
        Me.SubstitutionsListBox.Name = "SubstitutionsListBox"
        Me.SubstitutionsListBox.Location = New System.Drawing.Point(8, 1844)
        Me.SubstitutionsListBox.Size = New System.Drawing.Size(320, 96)
        Me.SubstitutionsListBox.TabIndex = 33
        Me.Controls.Add(Me.SubstitutionsListBox)
        '
        'SubstitutionStepEditor
        '
        Me.TableFieldGroup = New FieldSelectorControl()
        Me.TableFieldGroup.Name = "TableFieldGroup"
        Me.TableFieldGroup.Location = New System.Drawing.Point(8, 1946)
        Me.TableFieldGroup.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.TableFieldGroup)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 640)
        Me.Name = "SubstitutionStepEditor"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
