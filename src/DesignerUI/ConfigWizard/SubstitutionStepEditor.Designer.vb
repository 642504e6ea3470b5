Option Strict Off
Option Explicit On

Namespace DesignerUI.ConfigWizard
Partial Class SubstitutionStepEditor
	Inherits SubstitutionBaseControl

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
End Class
End Namespace
