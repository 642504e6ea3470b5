Option Strict On
Option Explicit On

Imports TSWizards
Imports GalvaVik.Designer

Namespace DesignerUI
Partial Friend Class PanelWizardStep2
    Inherits PageCreationBaseStep

    Friend Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' Removed after MyBase.OnLoad so that base load runs with the panel present. Remove
        ' detaches the panel without disposing it.
        Me.Controls.Remove(pnlStepDescription)
    End Sub

    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        MyBase.OnShowStep(e)

        If Not MyBase.IsInitialized Then
        End If
    End Sub
End Class
End Namespace
