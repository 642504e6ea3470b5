Namespace DesignerUI
Partial Friend Class ButtonStylesPage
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
    Friend WithEvents ButtonStylesPanel As GalvaVik.DesignerUI.ImageUrlPropertyEditor
#End Region

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ButtonStylesPanel = New GalvaVik.DesignerUI.ImageUrlPropertyEditor()
        Me.SuspendLayout()
        '
        'ButtonStylesPanel
        '
        Me.ButtonStylesPanel.Name = "ButtonStylesPanel"
        Me.ButtonStylesPanel.Location = New System.Drawing.Point(8, 8)
        Me.ButtonStylesPanel.Size = New System.Drawing.Size(320, 96)
        Me.ButtonStylesPanel.TabIndex = 0
        Me.Controls.Add(Me.ButtonStylesPanel)
        '
        'ButtonStylesPage
        '
        Me.Name = "ButtonStylesPage"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
