Namespace DesignerUI.FieldEditor

    Partial Class ColumnPropertiesPanel
        Inherits UserControl

        'UserControl overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (Components Is Nothing) Then
                    Components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Friend Components As System.ComponentModel.IContainer

        Friend WithEvents ColumnGroup As GroupBox
        Friend WithEvents DisplayNameHost As Panel
        Friend WithEvents DisplayNameField As TextBox
        Friend WithEvents DisplayNameLabelField As Label
        Friend WithEvents RelinkPanelHost As Panel
        Friend WithEvents WidthPanelHost As Panel
        Friend WithEvents MaximumWidthField As TextBox
        Friend WithEvents MaximumWidthLabelField As Label
        Friend WithEvents DefaultValuePanel As Panel
        Friend WithEvents DefaultValueField As TextBox
        Friend WithEvents DefaultValueLabelField As Label
        Friend WithEvents RelinkPicture As PictureBox
        Friend WithEvents DisplayNameCombo As ComboBox

    End Class

End Namespace
