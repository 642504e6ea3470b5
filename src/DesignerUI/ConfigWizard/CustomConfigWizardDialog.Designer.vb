Namespace DesignerUI.ConfigWizard

Partial Class CustomConfigWizardDialog

    Friend Components As System.ComponentModel.IContainer

#Region "Window UI Helper Functions"

    ''' <summary>
    ''' Dispose of internal components.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Components Is Nothing Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)

    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CustomConfigWizardDialog))
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(696, 485)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "CustomConfigWizardDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuration Wizard"
    End Sub
#End Region

End Class
End Namespace
