Namespace DesignerUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PageDesignerPanel
    Inherits System.Windows.Forms.UserControl

    'PageDesignerPanel overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents TabControlField As System.Windows.Forms.TabControl
    Friend WithEvents DataGridPanelField As System.Windows.Forms.Panel
    Friend WithEvents DataGridEditorField As GalvaVik.Designer.CustomDataGrid.DataGridEditor

End Class
End Namespace
