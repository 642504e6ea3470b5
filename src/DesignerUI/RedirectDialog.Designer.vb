Namespace DesignerUI

    Partial Class RedirectDialog
        Inherits TagBinderBase

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend Components As System.ComponentModel.IContainer

        Friend WithEvents TargetWindowLabelControl As System.Windows.Forms.Label
        Friend WithEvents RedirectUrlLabelControl As System.Windows.Forms.Label
        Friend WithEvents MessageLabelControl As System.Windows.Forms.Label
        Friend WithEvents TargetWindowTextControl As System.Windows.Forms.TextBox
        Friend WithEvents RedirectUrlTextControl As System.Windows.Forms.TextBox
        Friend WithEvents MessageTextControl As System.Windows.Forms.TextBox
        Friend WithEvents MainGroupControl As LineEditorControl

    End Class

End Namespace
