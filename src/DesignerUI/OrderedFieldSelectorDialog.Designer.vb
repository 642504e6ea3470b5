Namespace DesignerUI
Partial Class OrderedFieldSelectorDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents FieldSelectorField As FieldPickerControl
    Friend Components As System.ComponentModel.IContainer
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button

#Region "Disposer"

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Me.Components Is Nothing Then
                Me.Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
End Namespace
