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
        ' The base class load handling runs first, before the introduction text is shown in
        ' pnlStepDescription.
        MyBase.OnLoad(e)
        ' The text is one string; the two vbCrLf pairs put a blank line before the closing Next
        ' prompt.
        WizardHost.ShowIntroduction(pnlStepDescription, "The Page Creation Wizard adds new pages to your application: choose the page to create, where it goes in the application and its options, then click Finish." & vbCrLf & vbCrLf & "Click Next to begin.")
    End Sub

    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        ' The base step handling runs each time this step is shown.
        MyBase.OnShowStep(e)

        If Not MyBase.IsInitialized Then
        End If
    End Sub
End Class
End Namespace
