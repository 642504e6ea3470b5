Imports GalvaVik.Designer

Namespace DesignerUI
    ''' <summary>
    ''' Worker thread of an Application Wizard step: the processing thread of the core
    ''' (ProcessingThreadBase) holding the wizard and the step it works for.
    ''' </summary>
    Public Class BaseAppWizardThread
        Inherits ProcessingThreadBase

        Protected _AppWizard As AppWizard
        Protected _WizardStep As BaseAppWizardStep
        ' Cleared by the worker when its processing fails.
        Protected _Status As Boolean = True

        Protected ReadOnly Property AppWizard() As AppWizard
            Get
                Return _AppWizard
            End Get
        End Property

        ''' <summary>The thread that runs Process, e.g. to register it as the cancelable one.</summary>
        Public ReadOnly Property WorkThread() As System.Threading.Thread
            Get
                Return ProcessingThread
            End Get
        End Property

        Public Overridable Sub Start()
            StartWorker()
        End Sub

        ''' <summary>
        ''' Hands the outcome (_Status and the error messages) to the step's ProcessingDone on the
        ''' wizard's own thread.
        ''' </summary>
        Protected Sub ReportProcessingDone(ByVal errors As ArrayList)
            _AppWizard.Invoke(_WizardStep.ProcessingDone, New Object() {_Status, errors})
        End Sub
    End Class
End Namespace
