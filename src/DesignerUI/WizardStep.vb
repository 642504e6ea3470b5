' Defines a wizard step built on TSWizards.BaseStep. Each step carries flags for readiness,
' skipping, back/next navigation, finishing and cancelling, along with events for step changes and
' failures and a completion callback. Subclasses override OnActivated, OnDeactivated and
' CanProceed, whose defaults do nothing or refuse to proceed. ProcessAndSignal lets another thread
' wait on an AutoResetEvent until a stage has been processed.
Imports System.Threading

Namespace DesignerUI
    Partial Friend Class WizardStep
        Inherits TSWizards.BaseStep

#Region "Data Members"
        Friend Event StepChanged As StepChangedCallback
        Friend Event StepFailed As StepFailedCallback
        Friend IsReady As Boolean
        Friend IsSkippable As Boolean
        Friend IsBackEnabled2 As Boolean
        Friend IsNextEnabled2 As Boolean
        Friend IsFinished2 As Boolean
        Friend IsCancelled2 As Boolean
        ''' <summary>
        ''' Returned by CompletionCallback; its signature reports success plus an ArrayList of
        ''' errors.
        ''' </summary>
        Friend CompletedTarget As StepCompletedCallback
#End Region

        Friend Property Ready() As Boolean
            Get
                Return IsReady
            End Get
            Set(ByVal value As Boolean)
                IsReady = value
            End Set
        End Property

        Protected Friend Property Skippable() As Boolean
            Get
                Return IsSkippable
            End Get
            Set(ByVal value As Boolean)
                IsSkippable = value
            End Set
        End Property

        Protected Friend Property IsBackEnabled() As Boolean
            Get
                Return IsBackEnabled2
            End Get
            Set(ByVal value As Boolean)
                IsBackEnabled2 = value
            End Set
        End Property

        Protected Friend Property IsNextEnabled() As Boolean
            Get
                Return IsNextEnabled2
            End Get
            Set(ByVal value As Boolean)
                IsNextEnabled2 = value
            End Set
        End Property

        Protected Friend Property IsFinished() As Boolean
            Get
                Return IsFinished2
            End Get
            Set(ByVal value As Boolean)
                IsFinished2 = value
            End Set
        End Property

        Protected Friend Property IsCancelled() As Boolean
            Get
                Return IsCancelled2
            End Get
            Set(ByVal value As Boolean)
                IsCancelled2 = value
            End Set
        End Property

        Friend ReadOnly Property CompletionCallback() As StepCompletedCallback
            Get
                Return CompletedTarget
            End Get
        End Property

        ''' <summary>
        ''' Empty hook that subclasses can override to react when the step becomes active.
        ''' </summary>
        Protected Overridable Sub OnActivated()
            ' empty
        End Sub

        Friend Overridable Sub OnDeactivated()
            'empty
        End Sub

        ''' <summary>
        ''' Processing runs first and the event is set only afterwards, so a thread waiting on ev
        ''' resumes once SetStageProcessed has returned. AutoResetEvent releases one waiter and then
        ''' resets. If SetStageProcessed throws, ev is never set.
        ''' </summary>
        Friend Sub ProcessAndSignal(ByVal sender As Object, ByVal e As EntityChangeEventArgs, ByRef ev As AutoResetEvent)
            Me.SetStageProcessed(sender, e)
            ev.Set()
        End Sub

        ''' <summary>
        ''' The default refuses to proceed, so a step must override this to allow moving on.
        ''' </summary>
        Protected Overridable Function CanProceed(ByVal sender As Object, ByVal e As EntityChangeEventArgs) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Carries the step just processed and the name of the step to go to next.
        ''' </summary>
        Friend Delegate Sub StepChangedCallback(ByVal currentlyProcessedStep As WizardStep, ByVal nextStepName As String)
        Friend Delegate Sub StepFailedCallback(ByVal failedStep As WizardStep)
        Public Delegate Sub StepCompletedCallback(ByVal success As Boolean, ByVal errors As ArrayList)

    End Class

End Namespace
