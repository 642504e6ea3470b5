Namespace DesignerUI
Partial Friend Class ButtonPropertiesPage
    Inherits GalvaVik.DesignerUI.TagBinderBase

    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "
    Friend WithEvents ButtonPropertiesPanel As GalvaVik.DesignerUI.ButtonActionDialog
#End Region

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ButtonPropertiesPanel = New GalvaVik.DesignerUI.ButtonActionDialog()
        Me.SuspendLayout()
        '
        'ButtonPropertiesPanel
        '
        Me.ButtonPropertiesPanel.Name = "ButtonPropertiesPanel"
        Me.ButtonPropertiesPanel.Location = New System.Drawing.Point(8, 8)
        Me.ButtonPropertiesPanel.Size = New System.Drawing.Size(320, 96)
        Me.ButtonPropertiesPanel.TabIndex = 0
        Me.Controls.Add(Me.ButtonPropertiesPanel)
        '
        'ButtonPropertiesPage
        '
        Me.Name = "ButtonPropertiesPage"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
