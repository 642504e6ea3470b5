' Wizard page that lets the keyboard drive the wizard. Return on the callout picture moves on
' through OnNext and Escape cancels through the owning AppWizard. Two helpers switch that wizard's
' Finish button off and on.
Namespace DesignerUI
Partial Friend Class PagesToCreatePage

    Friend _wizardState As DatabaseSelectionPage
    Friend _wizard As AppWizard
    Friend _pageLoadedSignal As System.Threading.AutoResetEvent
    Friend _context As GalvaVik.Designer.BuildProgressForm
    Friend _isBusy As Boolean

    Friend ReadOnly Property Context() As GalvaVik.Designer.BuildProgressForm
        Get
            Return _context
        End Get
    End Property

    Friend Sub HandleWizardKey(ByVal sender As Object, ByVal e As KeyEventArgs) Handles CalloutPictureBox.KeyDown
        If e.KeyCode = Keys.Return Then
            OnNext()
            ' Flags the key as handled so that it is not processed further once the page has moved
            ' on.
            e.Handled = True
        ElseIf e.KeyCode = Keys.Escape Then
            CType(Wizard, AppWizard).CancelClicked()
        End If
    End Sub

    ''' <summary>
    ''' Both navigation helpers only toggle the Finish button through EnableWizardFinish. They cast
    ''' Wizard to AppWizard, so the page must be hosted by an AppWizard or CType throws.
    ''' </summary>
    Friend Sub DisableNavigation()
        Dim currentWizard As AppWizard = CType(Wizard, AppWizard)
        currentWizard.EnableWizardFinish(False)
    End Sub

    Friend Sub EnableNavigation()
        Dim currentWizard As AppWizard = CType(Wizard, AppWizard)
        currentWizard.EnableWizardFinish(True)
    End Sub

End Class
End Namespace
