Namespace DesignerUI
Partial Friend Class ConsumerSearchDialog
    Inherits TagBinderBase

    Friend ComponentContainer As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso ComponentContainer IsNot Nothing Then
            ComponentContainer.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents FieldSelectorControl As FieldSelectionPage
    Friend WithEvents SearchGroupControl As LineEditorControl
    Friend WithEvents OperatorComboBoxControl As System.Windows.Forms.ComboBox
    Friend WithEvents OperatorLabelControl As System.Windows.Forms.Label
    Friend WithEvents CaseSensitiveCheckBoxControl As System.Windows.Forms.CheckBox
    Friend WithEvents ConsumersLabelControl As System.Windows.Forms.Label
    Friend WithEvents ConsumersListBoxControl As System.Windows.Forms.ListBox
    Friend WithEvents EventNotificationGroupControl As LineEditorControl
End Class
End Namespace
