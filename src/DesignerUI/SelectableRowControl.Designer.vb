Namespace DesignerUI
Partial Friend Class SelectableRowControl
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents PageNameLabel As System.Windows.Forms.Label
    Friend WithEvents RowToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents RowSelectionPanel As System.Windows.Forms.Panel
    Friend WithEvents RowSelectionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MenuNameLabel As System.Windows.Forms.Label
End Class
End Namespace
