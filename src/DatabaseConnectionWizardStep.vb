' Wizard step form that exposes a connection enumerator for other code to read and a completion
' flag the wizard can set and check. Its Help button opens this step's help topic with the form as
' owner.
Imports BaseClasses.Configuration

Partial Class DatabaseConnectionWizardStep
    Inherits System.Windows.Forms.Form

    Friend ConnectionEnumeratorField As System.Collections.IEnumerator
    Friend CompletionFlag As Boolean

    ''' <summary>
    ''' Read-only to callers. Code in this class sets it through the Friend field
    ''' ConnectionEnumeratorField.
    ''' </summary>
    Friend ReadOnly Property ConnectionEnumerator() As System.Collections.IEnumerator
        Get
            Return ConnectionEnumeratorField
        End Get
    End Property

    Friend Property Completed() As Boolean
        Get
            Return CompletionFlag
        End Get
        Set(ByVal value As Boolean)
            CompletionFlag = value
        End Set
    End Property

    Private Sub btnHelp_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles HelpButtonField.Click
        GalvaVik.DesignerUI.HelpLauncher.ShowHelpTopic(Me, "AppWizardStep3")
    End Sub

End Class
