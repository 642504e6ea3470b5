Namespace DesignerUI
    Partial Friend Class ButtonTypeSettings
        Inherits TagBinderBase

        'UserControl overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Friend _components As System.ComponentModel.IContainer

        Friend WithEvents lblType As System.Windows.Forms.Label
        Friend WithEvents cmbType As System.Windows.Forms.ComboBox
        Friend WithEvents pnlUseContent As System.Windows.Forms.Panel
        Friend WithEvents ButtonStylesPanel1 As ImageUrlPropertyEditor
        Friend WithEvents LayoutPanel1 As LayoutFileSelectionPage
    End Class
End Namespace
