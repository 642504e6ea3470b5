Namespace DesignerUI
Partial Friend Class FieldPickerControl

    Friend Components As System.ComponentModel.IContainer
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents AvailableFieldsBox As System.Windows.Forms.ListBox
    Friend WithEvents SelectedFieldsBox As System.Windows.Forms.ListBox
    Friend WithEvents SelectedFieldsCaption As System.Windows.Forms.Label
    Friend WithEvents AddFieldsControl As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents RemoveFieldsControl As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents MoveUpControl As System.Windows.Forms.Button
    Friend WithEvents MoveDownControl As System.Windows.Forms.Button
    Friend WithEvents AvailableFieldsCaption As System.Windows.Forms.Label
    Friend WithEvents InfoTipHost As InfoIconControl
    Friend WithEvents WarningCaption As System.Windows.Forms.Label
End Class
End Namespace
