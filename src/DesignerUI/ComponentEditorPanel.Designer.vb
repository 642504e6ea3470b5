Namespace DesignerUI
Partial Friend Class ComponentEditorPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (_components2 Is Nothing) Then
                _components2.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend _components2 As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Sub InitializeComponent()
        _components2 = New System.ComponentModel.Container()
    End Sub

End Class
End Namespace
