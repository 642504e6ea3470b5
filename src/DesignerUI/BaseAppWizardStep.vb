' Provides the shared base for the application wizard's steps: checks before moving forward,
' reacting to entity changes made elsewhere, and finishing a processing run. The constructor
' subscribes each step to the main form's entity change event, and Dispose unsubscribes it. OnNext
' disables the wizard and clears any pending jump before handing off to the base wizard. The
' outcome of processing then arrives through the ProcessingDone delegate, and HandleProcessingDone
' either advances, raises success, or returns to the failed step. The flag properties
' (IsVisibleOnce, ForceInitialize, ShouldValidate) are shared state that derived steps read and
' reset to decide when to reinitialize and revalidate.
#Region " Imports "
Imports System.ComponentModel
Imports System.IO
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Logging
Imports TSWizards
#End Region

Namespace DesignerUI

#Region " BaseAppWizardStep "
    ''' <summary>Implements common processing for the application wizard steps.</summary>
    Public Class BaseAppWizardStep
        Inherits BaseStep

#Region " Constructor, desctructor and related "
        ''' <summary>Base constructor for application wizard steps.</summary>
        Public Sub New()
            MyBase.New()
            Dim appMainForm As GalvaVik.DesignerUI.Main.MainForm = Main.MainForm.Instance
            ' The main form instance may not exist yet, and in that case the step gets no entity
            ' change notifications.
            If Not appMainForm Is Nothing Then
                AddHandler appMainForm.MainEntityChangeHandler.EntityChangeEvent, AddressOf HandleEntityChange
            End If
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                ' Unsubscribes so the main form's handler no longer holds a reference to a step
                ' that has been disposed.
                Dim appMainForm As GalvaVik.DesignerUI.Main.MainForm = Main.MainForm.Instance
                If Not appMainForm Is Nothing Then
                    Dim handler As EntityChangeEventHandler = appMainForm.MainEntityChangeHandler
                    If Not handler Is Nothing Then
                        RemoveHandler handler.EntityChangeEvent, AddressOf HandleEntityChange
                    End If
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub
#End Region

#Region " Event handlers "
        ''' <summary>
        ''' The directory check is skipped only for the intro and info steps when creating a new
        ''' application; every other case must have an existing application directory before moving
        ''' forward.
        ''' </summary>
        Protected Overrides Sub OnNext()
            ' Nothing to check in case of new application or
            ' just launching existing application for part I
            ' of the wizard (Info section).
            If Not (TypeOf Me Is ApplicationIntroStep Or TypeOf Me Is ApplicationInfoStep) OrElse IsEditMode Then
                ' Perform one check up front that affects all BaseAppWizardStep(s)
                ' Ensure application directory exists 
                Dim strDir As String = Designer.ApplicationFunctions.GetApplicationDirectory()
                If strDir Is Nothing OrElse strDir.Trim() = "" OrElse _
                    Not Directory.Exists(strDir) Then
                    Designer.DesignerUtilities2.ShowMessage(Wizard.Parent, "Application Wizard", _
                        "The application directory " & strDir & " does not exist.")
                    ' Returns without calling the base OnNext, so the wizard stays on this step.
                    Return
                End If
            End If

            ' A wait cursor marks processing already in progress, so a repeated Next click is
            ' ignored.
            If Me.Cursor.Equals(Cursors.WaitCursor) Then
                Return
            End If

            TracingUtils.LogTracingMessage("Application Wizard" & ":" & Me.Name & ": Next Clicked", False)

            Dim currentWizard As AppWizard = CType(Wizard, AppWizard)

            ' The wizard stays disabled until OnShowStep or HandleProcessingDone enables it again.
            currentWizard.Enabled = False
            ' Clears any earlier jump target, so a later successful run moves on with ClickNext
            ' unless a jump is requested again.
            currentWizard.StepToJumpTo = Nothing
            currentWizard.NextStepIsJump = False

            MyBase.OnNext()
        End Sub

        Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
            MyBase.OnShowStep(e)

            Dim currentWizard As AppWizard = CType(Wizard, AppWizard)
            ' Runs after the base show logic, then re-enables the wizard that OnNext disabled.
            currentWizard.RefreshObjects()
            currentWizard.Enabled = True

            TracingUtils.LogTracingMessage("Application Wizard" & ":" & Name, False)
        End Sub

        ''' <summary>
        ''' Hook run on success before the wizard moves on; it does nothing by default.
        ''' </summary>
        Protected Overridable Sub SuccessfulProcessingCleanup()
            Return
        End Sub

        Public Overridable Sub SaveCurrentChanges()
        End Sub
#End Region

#Region " Handling of processing end states "

        Public Delegate Sub ProcessingSuccessFullEventHandler(ByVal currentlyProcessedStep As BaseAppWizardStep, ByVal nextStepName As String)
        Public Event ProcessingSuccessFull As ProcessingSuccessFullEventHandler

        Public Delegate Sub ProcessingFailedEventHandler(ByVal stepFailed As BaseAppWizardStep)
        Public Event ProcessingFailed As ProcessingFailedEventHandler

        Public Delegate Sub ProcessingDoneDelegate(ByVal success As Boolean, ByVal errors As ArrayList)
        ''' <summary>
        ''' Built once per instance and bound to HandleProcessingDone, so every caller that reports
        ''' completion reaches the overridable handler on this step.
        ''' </summary>
        Private _ProcessingDone As ProcessingDoneDelegate = New ProcessingDoneDelegate(AddressOf HandleProcessingDone)
        Public ReadOnly Property ProcessingDone() As ProcessingDoneDelegate
            Get
                Return _ProcessingDone
            End Get
        End Property

        ''' <summary>Handles ends of processing of all steps.</summary>
        ''' <remarks>End can happen due to failure or success. Separate event
        ''' is raised for either success or failure if the processing is
        ''' associated with a specific step or processing event happens</remarks>
        Protected Friend Overridable Sub HandleProcessingDone(ByVal success As Boolean, ByVal errors As ArrayList)
            ' Set main window failure status to ok
            Dim appMainForm As GalvaVik.DesignerUI.Main.MainForm = Main.MainForm.Instance
            ' Clears any status text that StatusMessageHandler showed during processing.
            appMainForm.objMainStatusBar.Text = ""

            BuildMenuHandler.CancelableThread = Nothing
            Dim currentWizard As AppWizard = CType(Wizard, AppWizard)
            currentWizard.Cursor = Cursors.Default

            ' Detaches the status relay, so messages sent after processing ends no longer update
            ' the status bar.
            RemoveHandler Designer.MessageHub.Instance.StatusMessage, AddressOf StatusMessageHandler

            If success Then
                SuccessfulProcessingCleanup()
                ' Clearing ShouldValidate means that coming back to this step does not rerun
                ' validation until something sets it again.
                Me.ShouldValidate = False
                currentWizard.Enabled = True
                ' On a Next run the wizard goes to the jump target or the next step. On a Finish
                ' run it stays put and announces success with NextStep, leaving the rest to
                ' subscribers.
                If Not IsFinishProcess Then
                    ' Proceed to next step
                    If currentWizard.NextStepIsJump Then
                        currentWizard.JumpToStep(currentWizard.StepToJumpTo)
                    Else
                        currentWizard.ClickNext()
                    End If
                Else
                    RaiseEvent ProcessingSuccessFull(Me, NextStep)
                End If

                TracingUtils.LogTracingMessage("Application Wizard" & ":" _
                    & Me.Name & ": Processing Thread Successfull.", False)
                Return
            End If
            ' Processing failed
            currentWizard.Enabled = True
            ' On failure, returns the user to this step so the problem can be corrected there.
            currentWizard.JumpToStep(Me)
            ' The error list is shown only when it is non-empty; a Nothing or empty list still
            ' raises ProcessingFailed.
            If Not errors Is Nothing AndAlso errors.Count > 0 Then
                Designer.DesignerUtilities2.ShowErrorList(Wizard.Parent, "Application Wizard", errors)
            End If
            RaiseEvent ProcessingFailed(Me)

            TracingUtils.LogTracingMessage("Application Wizard" & ":" _
                & Me.Name & ": Processing Thread Failed.", False)
        End Sub

        Public Property IsEditMode() As Boolean
            Get
                Return _isEditMode
            End Get
            Set(ByVal value As Boolean)
                _isEditMode = value
            End Set
        End Property
        Private _isEditMode As Boolean = False

        ' show visibility handling
        Protected Friend Property IsVisibleOnce() As Boolean
            Get
                Return _IsVisibleOnce
            End Get
            Set(ByVal value As Boolean)
                _IsVisibleOnce = value
            End Set
        End Property
        ''' <summary>
        ''' Derived steps set this on first initialization; RaiseEntityChangeEvent checks it before
        ''' broadcasting anything.
        ''' </summary>
        Private _IsVisibleOnce As Boolean = False

        ' Forced init
        Protected Friend Property ForceInitialize() As Boolean
            Get
                Return _ForceInitialize
            End Get
            Set(ByVal value As Boolean)
                _ForceInitialize = value
            End Set
        End Property
        ''' <summary>
        ''' Set by HandleEntityChange so the next show reinitializes the step even though it has
        ''' already been shown.
        ''' </summary>
        Private _ForceInitialize As Boolean = False

        ' Handle validation
        Protected Friend Property ShouldValidate() As Boolean
            Get
                Return _ShouldValidate
            End Get
            Set(ByVal value As Boolean)
                _ShouldValidate = value
            End Set
        End Property
        ''' <summary>
        ''' Starts as True, so a step is validated the first time it is left.
        ''' </summary>
        Private _ShouldValidate As Boolean = True
        Protected Friend Property IsValidated() As Boolean
            Get
                Return _IsValidated
            End Get
            Set(ByVal value As Boolean)
                _IsValidated = value
            End Set
        End Property
        Private _IsValidated As Boolean = False

        ' behavior on Finish or Next click
        Protected Friend Property IsFinishProcess() As Boolean
            Get
                Return _IsFinishProcess
            End Get
            Set(ByVal value As Boolean)
                _IsFinishProcess = value
            End Set
        End Property
        Private _IsFinishProcess As Boolean = False
        Protected Sub StatusMessageHandler(ByVal sender As Object, ByVal e As StatusMessageEventArgs)
            Dim appMainForm As GalvaVik.DesignerUI.Main.MainForm = Main.MainForm.Instance
            ' Copies each hub message onto the main status bar while processing runs.
            appMainForm.objMainStatusBar.Text = e.Message
        End Sub

        ''' <summary>Listen to interesting events to detect when re-initialization
        ''' is required.</summary>
        Protected Sub HandleEntityChange(ByVal sender As Object, ByVal e As EntityChangeEventArgs)
            Try
                ' Changes rejected by the filter leave ForceInitialize unchanged.
                If Not ShouldEntityChangeForceReinitalize(sender, e) Then
                    Return
                End If
                ForceInitialize = True
                ' A deferred change only sets the flag and takes effect on the next show;
                ' otherwise the step refreshes at once, but only if it is the one on screen.
                If Not e.Defer Then
                    If Wizard.CurrentStep Is Me Then
                        OnShowStep(Nothing)
                    End If
                End If
            Catch ex As Exception
                ' The entity type and action are logged as their integer values. Any exception is
                ' written to the event log and never thrown back to the code that raised the
                ' change.
                Dim message As String = "type:" & CStr(CInt(e.Type)) & _
                    " Action: " & CStr(CInt(e.Action)) & " Name:" & e.Name
                Designer.DesignerUtilities.WriteEventLog("Error while handling refresh event", _
                    message, "EntityChangeEventHandler.RaiseEntityChangeEvent", ex, _
                    EventLogEntryType.Error)
            End Try
        End Sub

        ''' <summary>This acts as a filter to decide which entity change to
        ''' look at and not look at.</summary>
        ''' <returns>By default returns false. Override and call base class
        ''' only if you need a change.</returns>
        Protected Overridable Function ShouldEntityChangeForceReinitalize(ByVal sender As Object, ByVal e As EntityChangeEventArgs) As Boolean
            ' Returning False makes the base step ignore every change; overrides choose which
            ' entity types matter.
            Return False
        End Function
        Protected Sub RaiseEntityChangeEvent( _
            ByVal type As EntityChangeEventArgs.EntityType, _
            ByVal action As EntityChangeEventArgs.EntityAction, _
            ByVal name As String, Optional ByVal defer As Boolean = False)
            ' Nothing is broadcast until the step has been shown once. This keeps changes made
            ' during setup before display from reaching other steps.
            If Not IsVisibleOnce Then
                Return
            End If
            Dim ea As EntityChangeEventArgs = New EntityChangeEventArgs(type, action, _
                name, defer)
            Dim appMainForm As Main.MainForm = Main.MainForm.Instance
            If Not appMainForm Is Nothing Then
                ' The step passes itself as the sender, so its own filter can recognise and ignore
                ' changes it started.
                appMainForm.MainEntityChangeHandler.RaiseEntityChangeEvent(Me, ea)
            End If
        End Sub
#End Region
    End Class
#End Region
End Namespace
