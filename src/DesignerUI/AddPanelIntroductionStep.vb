Option Strict Off
Option Explicit On


Namespace DesignerUI
Partial Friend Class AddPanelIntroductionStep
    Inherits GalvaVik.DesignerUI.AddPanelBaseStep

#Region " Windows Form Designer generated code "

    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Lets the base step finish its own load handling first, then fills the description panel with
    ''' the wizard's introduction text.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Two vbCrLf pairs put a blank line between the description and the closing prompt.
        WizardHost.ShowIntroduction(Me.pnlStepDescription, "The Add Panel Wizard adds a panel to the page: choose the kind of panel, then click Finish to add it at the end of the page's content." & vbCrLf & vbCrLf & "Click Next to begin.")
    End Sub

    ''' <summary>
    ''' Hands each show-step event to the base step before doing anything specific to this page.
    ''' </summary>
    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        MyBase.OnShowStep(e)

        If Not Me.IsInitialized Then

        End If

    End Sub
End Class
End Namespace
