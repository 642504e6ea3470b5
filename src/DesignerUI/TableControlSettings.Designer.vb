Namespace DesignerUI
    Partial Friend Class TableControlSettings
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
        Friend WithEvents gbxProperties As LineEditorControl
        Friend WithEvents pnlTable As System.Windows.Forms.Panel
        Friend WithEvents cmbTableCompositor As System.Windows.Forms.ComboBox
        Friend WithEvents ttpTableSettings As InfoIconControl
        Friend WithEvents lblTableLabel As System.Windows.Forms.Label
        Friend WithEvents ButtonPropertiesPanel1 As ButtonActionDialog
        Friend WithEvents pnlMenuHighlightSettings As System.Windows.Forms.Panel
        Friend WithEvents ttpHighlightInstructions As InfoIconControl
        Friend WithEvents lblHighlightSettings As System.Windows.Forms.Label
        Friend WithEvents ttpTable As InfoIconControl
        Friend WithEvents cmbMenuHighlightSetting As System.Windows.Forms.ComboBox
    End Class
End Namespace
