' A form derived from TagBinderBase that builds its controls, then wires change handlers for two
' selectors and a view-state checkbox. Its help links and buttons open named help topics.
Option Explicit On 

Option Strict On

Imports System


Namespace DesignerUI

Partial Friend Class ForeignKeyOptionsForm
    Inherits TagBinderBase

    Friend _fieldLabelText As String
    Friend _queryLabelText As String
    Friend _initializing As Boolean = False
    Friend Const TextPropertyName As String = "Text"
    Friend Const CssClassPropertyName As String = "CssClass"
    Friend Const MaxDisplayedItems As Integer = 20
    Friend Const NonEditableTableMessage As String = "Only data in physical tables with primary keys are editable."

    Friend Sub New()
        MyBase.New()
        ' _initializing is True only while InitializeComponent runs. The change handlers are
        ' attached afterwards, so values set while the controls are built do not raise them.
        _initializing = True
        InitializeComponent()
        _initializing = False
        AddHandler FieldSelector.SelectedValueChanged, AddressOf FieldSelector_SelectedValueChanged
        AddHandler QuerySelector.SelectedValueChanged, AddressOf QuerySelector_SelectedValueChanged
        AddHandler ViewStateCheckBox.CheckedChanged, AddressOf ViewStateCheckBox_CheckedChanged
    End Sub

    Private Sub ShowCustomFunctionsHelp(ByVal sender As Object, ByVal e As System.EventArgs)
        HelpLauncher.ShowHelpTopic(Me, "CustomFunctions")
    End Sub

    Private Sub ShowUrlParametersHelp(ByVal sender As Object, ByVal e As System.EventArgs)
        HelpLauncher.ShowHelpTopic(Me, "UsingURLParameters")
    End Sub

    Private Sub DisplayForeignKeysLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles DisplayForeignKeysLink.LinkClicked
        ' Uses the clicked link as the help owner, while the other two help handlers pass the form
        ' itself.
        HelpLauncher.ShowHelpTopic(CType(sender, System.Windows.Forms.Control), "PrimaryAndForiegnKeyOptions")
    End Sub
End Class
End Namespace
