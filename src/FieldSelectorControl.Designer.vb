Partial Class FieldSelectorControl
    Inherits System.Windows.Forms.UserControl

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

    Friend WithEvents FieldLabelField As System.Windows.Forms.Label
    Friend WithEvents FieldSelectorComboBoxField As GalvaVik.Designer.DropDownTooltipComboBox
    Friend WithEvents FieldInfoTipField As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents DatabaseGroupTableField As ConnectionSettingsControl

End Class
