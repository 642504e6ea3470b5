' Wraps a background thread that runs an overridable Execute step and logs a start line and an end
' line, each tagged with the thread name. The constructor creates and names the thread but doesn't
' start it. Callers start it through WorkerThread and can poll WorkerState or IsFinished. Derived
' classes fill the wizard, step and message fields, and the read-only properties expose them.
#Region " Imports statements "

Imports System.Threading
Imports GalvaVik.Designer

#End Region

Namespace DesignerUI

#Region " AppWizardRunner Class "

    Class AppWizardRunner
        Inherits StatusDialogHost

        Friend Worker As Thread
        Friend Message As String
        Friend Finished As Boolean
        Friend CurrentWizard As AppWizard
        Friend CurrentStep As WizardStep

#Region "Public events"

        Friend Event StatusChanged As StatusHandler

#End Region

#Region " Constructors "

        Friend Sub New()
            MyBase.New()
            ' The thread is bound to RunWorker, so starting it runs Execute on the worker rather
            ' than on the caller's thread.
            Me.Worker = New Thread(AddressOf Me.RunWorker)
            ' The numeric suffix from NextCallNumber keeps the names of several runners apart, and
            ' RunWorker tags both log lines with it.
            Me.Worker.Name = "BaseAppWizardThread" & CStr(DesignerUtilities.NextCallNumber(False))
        End Sub

#End Region

#Region "Public properties & methods"

        Friend ReadOnly Property WorkerThread() As Thread
            Get
                Return Worker
            End Get
        End Property

        Friend Property MessageText() As String
            Get
                Return Message
            End Get
            Set(ByVal value As String)
                Message = value
            End Set
        End Property

        Friend ReadOnly Property WorkerState() As System.Threading.ThreadState
            Get
                Return Worker.ThreadState
            End Get
        End Property

        Friend ReadOnly Property IsFinished() As Boolean
            Get
                Return Finished
            End Get
        End Property

        Friend ReadOnly Property Wizard() As AppWizard
            Get
                Return CurrentWizard
            End Get
        End Property

        Friend ReadOnly Property ActiveStep() As WizardStep
            Get
                Return CurrentStep
            End Get
        End Property

        Protected Overridable Sub Execute()
            ' Derived runners supply the work by overriding this. The base body throws, and
            ' because RunWorker has no Try around the call, the End line is then not logged.
            Throw New Exception("Invalid Call.")
        End Sub

        Protected Sub RunWorker()
            DesignerUtilities.GetExistingLogFilePath("Start " & Thread.CurrentThread.Name)
            Me.Execute()
            DesignerUtilities.GetExistingLogFilePath("End " & Thread.CurrentThread.Name)
        End Sub

        Friend Delegate Sub StatusHandler(ByVal status As Boolean)

#End Region

    End Class

#End Region

End Namespace
