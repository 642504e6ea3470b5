Namespace DesignerUI
Partial Friend Class PagingControlPage
    Inherits TagBinderBase

    'Control overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not Components Is Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents PaginationTypeLabelField As System.Windows.Forms.Label
    Friend WithEvents PropertiesGroupField As LineEditorControl
    Friend WithEvents PaginationButtonLabelField As System.Windows.Forms.Label
    Friend WithEvents PaginationTypeComboField As System.Windows.Forms.ComboBox
    Friend WithEvents PaginationButtonComboField As System.Windows.Forms.ComboBox
    Friend WithEvents PageSizeInstructionsLabelField As System.Windows.Forms.Label

End Class
End Namespace
