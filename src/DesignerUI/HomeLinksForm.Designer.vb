Namespace DesignerUI
Partial Class HomeLinksForm
    Inherits PanelWizardStep

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PerformanceLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents AddDeleteFieldsLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents LayoutEditingLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents HelpGroup As GalvaVik.DesignerUI.LineEditorControl
End Class
End Namespace
