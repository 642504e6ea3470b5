Namespace DesignerUI
Partial Class ForeignKeyOptionsForm
    Inherits TagBinderBase

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Windows Form Designer generated code "
    Friend _components As System.ComponentModel.IContainer
    Friend WithEvents FieldSettings As GalvaVik.DesignerUI.LineEditorControl
    Friend WithEvents FieldSelector As System.Windows.Forms.ComboBox
    Friend WithEvents QuerySelector As System.Windows.Forms.ComboBox
    Friend WithEvents FieldLabel As System.Windows.Forms.Label
    Friend WithEvents QueryLabel As System.Windows.Forms.Label
    Friend WithEvents ForeignKeyLabel As System.Windows.Forms.Label
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents DisplayForeignKeysLink As System.Windows.Forms.LinkLabel
    Friend WithEvents ViewStateCheckBox As System.Windows.Forms.CheckBox
#End Region
End Class
End Namespace
