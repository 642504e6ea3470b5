Namespace DesignerUI
Partial Friend Class TextBoxColumnsDialog
    Inherits TagBinderBase

    Friend ComponentContainer As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso ComponentContainer IsNot Nothing Then
            ComponentContainer.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents UIGroupControl As LineEditorControl
    Friend WithEvents ColumnsLabelControl As System.Windows.Forms.Label
    Friend WithEvents ColumnsInputControl As Global.NumericTextBox
End Class
End Namespace
