' Runs an application wizard built on the TSWizards base class. It keeps the chosen edit mode,
' cached project and database objects, and a set of state flags that steps read and write through
' the properties. LinkSteps chains the page objects by string keys, so each NextStep or
' PreviousStep name resolves through the Steps dictionary. Restart locks the finish step, then
' ValidateStepsFrom walks that chain from the first step and validates each step in order. The
' walk either stops at the first step that cancels and jumps there, or reaches the end and unlocks
' the finish step.
Option Explicit On 
Option Strict Off


Imports System.ComponentModel
Imports System.Threading
Imports TSWizards

Namespace DesignerUI
Partial Friend Class AppWizard
    Inherits TSWizards.BaseWizard

    ''' <summary>
    ''' Exposed read-only through StepValidated; its signature matches OnStepChanged, which hands
    ''' the outcome to the step itself.
    ''' </summary>
    Friend StepValidatedCallbacks As StepValidatedHandler
    Friend ErrorCallbacks As ErrorsHandler
    ''' <summary>
    ''' Backs Mode; ResetWizard puts it back to EditAppliction.
    ''' </summary>
    Friend CurrentMode As EditMode
    Friend PendingMode As EditMode
    ''' <summary>
    ''' Cleared by ResetWizard together with PredefinedManagerRef and WorkspaceRef, so cached
    ''' project, checksum and workspace objects do not outlive a reset.
    ''' </summary>
    Friend ProjectInfoStore As GalvaVik.Designer.Schema.ApplicationDataCache
    Friend AppInfoStore As GalvaVik.Designer.AppInfoSettings
    Friend InitializedFlag As Boolean
    ''' <summary>
    ''' Exposed through CloseCode; an AutoResetEvent lets one waiting thread through per Set and
    ''' then resets itself.
    ''' </summary>
    Friend CompletionEventHandle As AutoResetEvent
    Friend PredefinedManagerRef As GalvaVik.Designer.Checksums
    Friend WorkspaceRef As GalvaVik.Designer.WorkspaceManager
    Friend LastStepRef As BaseStep
    Friend IsDirtyFlag As Boolean
    Friend IsValidatingFlag As Boolean
    Friend IsNavigatingFlag As Boolean
    Friend IsStepLockedFlag As Boolean
    Friend StepFlaggedFlag As Boolean
    Friend BusyFlag As Boolean

    ''' <summary>
    ''' LinkSteps, DatabaseConnections and DatabaseEntries use literal key strings rather than these
    ''' constants, so changing a key means editing those literals as well.
    ''' </summary>
    Friend Const WelcomeStepKey As String = "Step0"
    Friend Const DatabaseStepKey As String = "Step1"
    Friend Const TablesStepKey As String = "Step2"
    Friend Const ScreensStepKey As String = "Step3"
    Friend Const OptionsStepKey As String = "Step4"
    Friend Const LayoutStepKey As String = "Step5"
    Friend Const SecurityStepKey As String = "Step6"
    Friend Const FinishStepKey As String = "Step7"

    'these are used to connect the steps to each other
    Friend StartPage As EditModeStep
    Friend ProjectPage As ThemeWizardStep
    Friend DatabasePage As DatabaseServerStep
    Friend TablesPage As DatabaseSelectionPage
    Friend ScreensPage As KeyMappingPage
    Friend OptionsPage As LanguageSettingsPage
    Friend LayoutPage As ApplicationSettingsStep
    Friend FinishPage As PagesToCreatePage
    Friend AllowNavigationFlag As Boolean

    Friend Shared DefaultLimit As Integer = 15

    ''' <summary>
    ''' Raised only through RaiseCancelRequested, which OnCancelClicked calls after clearing pending
    ''' folder state.
    ''' </summary>
    Friend Event CancelRequested As CancelHandler

    Friend ReadOnly Property StepValidated() As StepValidatedHandler
        Get
            Return StepValidatedCallbacks
        End Get
    End Property

    Friend ReadOnly Property ShowErrors() As ErrorsHandler
        Get
            Return ErrorCallbacks
        End Get
    End Property

    ''' <summary>
    ''' Each read builds a new delegate bound to this instance, so a caller holding it keeps the
    ''' wizard reachable.
    ''' </summary>
    Friend ReadOnly Property BuildRequestCallback() As BuildRequestHandler
        Get
            Return New BuildRequestHandler(AddressOf OnBuildRequested)
        End Get
    End Property

    Friend Property Mode() As EditMode
        Get
            Return CurrentMode
        End Get
        Set(ByVal value As EditMode)
            CurrentMode = value
        End Set
    End Property

    Friend Property OldMode() As EditMode
        Get
            Return PendingMode
        End Get
        Set(ByVal value As EditMode)
            PendingMode = value
        End Set
    End Property

    Friend ReadOnly Property EditingPrj() As GalvaVik.Designer.Schema.ApplicationDataCache
        Get
            Return ProjectInfo(False)
        End Get
    End Property

    Friend Property SelectedDB() As GalvaVik.Designer.AppInfoSettings
        Get
            Return AppInfoStore
        End Get
        Set(ByVal value As GalvaVik.Designer.AppInfoSettings)
            AppInfoStore = value
        End Set
    End Property

    Friend ReadOnly Property Initialized() As Boolean
        Get
            Return InitializedFlag
        End Get
    End Property

    Friend ReadOnly Property CloseCode() As AutoResetEvent
        Get
            Return CompletionEventHandle
        End Get
    End Property

    Friend ReadOnly Property EditingDB() As GalvaVik.Designer.Checksums
        Get
            Return PredefinedManager(False)
        End Get
    End Property

    Private ReadOnly Property EditingStep() As GalvaVik.Designer.WorkspaceManager
        Get
            Return Workspace(False)
        End Get
    End Property

    Protected Friend Property LastStep() As BaseStep
        Get
            Return LastStepRef
        End Get
        Set(ByVal value As BaseStep)
            LastStepRef = value
        End Set
    End Property

    Protected Friend Property IsDirty() As Boolean
        Get
            Return IsDirtyFlag
        End Get
        Set(ByVal value As Boolean)
            IsDirtyFlag = value
        End Set
    End Property

    Protected Friend Property IsValidating() As Boolean
        Get
            Return IsValidatingFlag
        End Get
        Set(ByVal value As Boolean)
            IsValidatingFlag = value
        End Set
    End Property

    Protected Friend Property IsNavigating() As Boolean
        Get
            Return IsNavigatingFlag
        End Get
        Set(ByVal value As Boolean)
            IsNavigatingFlag = value
        End Set
    End Property

    Protected Friend Property IsStepLocked() As Boolean
        Get
            Return IsStepLockedFlag
        End Get
        Set(ByVal value As Boolean)
            IsStepLockedFlag = value
        End Set
    End Property

    Protected Friend Property StepFlagged() As Boolean
        Get
            Return StepFlaggedFlag
        End Get
        Set(ByVal value As Boolean)
            StepFlaggedFlag = value
        End Set
    End Property

    Friend Property IsBusy() As Boolean
        Get
            Return BusyFlag
        End Get
        Set(ByVal value As Boolean)
            BusyFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Brackets are needed because Next is a Visual Basic keyword.
    ''' </summary>
    Friend ReadOnly Property NextButton() As System.Windows.Forms.Button
        Get
            Return [next]
        End Get
    End Property

    Friend ReadOnly Property FinishButton() As System.Windows.Forms.Button
        Get
            Return finish
        End Get
    End Property

    Friend ReadOnly Property CancelButton() As System.Windows.Forms.Button
        Get
            Return cancel
        End Get
    End Property

    Friend ReadOnly Property DatabaseStep() As DatabaseServerStep
        Get
            Return DatabasePage
        End Get
    End Property

    Friend ReadOnly Property TablesStep() As DatabaseSelectionPage
        Get
            Return TablesPage
        End Get
    End Property

    Friend ReadOnly Property ProjectStep() As ThemeWizardStep
        Get
            Return ProjectPage
        End Get
    End Property

    Friend ReadOnly Property ScreensStep() As KeyMappingPage
        Get
            Return ScreensPage
        End Get
    End Property

    Friend ReadOnly Property OptionsStep() As LanguageSettingsPage
        Get
            Return OptionsPage
        End Get
    End Property

    Friend ReadOnly Property LayoutStep() As ApplicationSettingsStep
        Get
            Return LayoutPage
        End Get
    End Property

    Friend ReadOnly Property FinishStep() As PagesToCreatePage
        Get
            Return FinishPage
        End Get
    End Property

    ''' <summary>
    ''' Each page's NextStep or PreviousStep value is the key of its neighbour in Steps.
    ''' FindFinishStep and ValidateStepsFrom follow NextStep, so the chain must stay unbroken up to
    ''' the finish page. StartPage gets no PreviousStep here and FinishPage gets no NextStep.
    ''' </summary>
    Private Sub LinkSteps()
        StartPage.NextStep = "Step1"
        ProjectPage.PreviousStep = "Step0"
        ProjectPage.NextStep = "Step2"
        DatabasePage.PreviousStep = "Step1"
        DatabasePage.NextStep = "Step3"
        TablesPage.PreviousStep = "Step2"
        TablesPage.NextStep = "Step4"
        ScreensPage.PreviousStep = "Step3"
        ScreensPage.NextStep = "Step5"
        OptionsPage.PreviousStep = "Step4"
        OptionsPage.NextStep = "Step6"
        LayoutPage.PreviousStep = "Step5"
        LayoutPage.NextStep = "Step7"
        FinishPage.PreviousStep = "Step6"
    End Sub

    Friend ReadOnly Property ButtonCallback() As ButtonHandler
        Get
            Return New ButtonHandler(AddressOf PressDefaultButton)
        End Get
    End Property

    ''' <summary>
    ''' Overrides the base handler without calling it: pending folder work is cleared first, then
    ''' listeners of CancelRequested decide what cancelling means.
    ''' </summary>
    Protected Overrides Sub OnCancelClicked(ByVal e As System.EventArgs)
        ApplicationFolderHelper.ClearPending()
        Me.RaiseCancelRequested()
    End Sub

    Friend ReadOnly Property DatabaseConnections() As BaseClasses.Configuration.DatabaseConnection()
        Get
            ' DirectCast throws InvalidCastException if the step stored under this key is not a
            ' DatabaseServerStep; the result comes from that step's default indexed property read
            ' with True.
            Dim dbStep As DatabaseServerStep = DirectCast(Steps("Step2"), DatabaseServerStep)
            Return dbStep(True)
        End Get
    End Property

    Friend ReadOnly Property DatabaseEntries() As GalvaVik.Designer.ColumnInfo()
        Get
            Dim selectionStep As DatabaseSelectionPage = DirectCast(Steps("Step3"), DatabaseSelectionPage)
            Return selectionStep.GetDatabaseEntries()
        End Get
    End Property

    Friend Sub ValidateCurrentStep()
        ' The CancelEventArgs is created uncancelled and its Cancel value is not read afterwards,
        ' so any effect comes from DatabasePage's own validation, whatever the current step is.
        Dim args As CancelEventArgs = New CancelEventArgs(False)
        DatabasePage.OnValidateStep(args)
    End Sub

    ''' <summary>
    ''' Returns the wizard to a fresh state: caches are dropped, the mode is reset, and every step
    ''' is re-enabled and marked unvisited so navigation can reach all of them again.
    ''' </summary>
    Friend Sub ResetWizard()
        PredefinedManagerRef = Nothing
        ProjectInfoStore = Nothing
        WorkspaceRef = Nothing
        CurrentMode = EditMode.EditAppliction
        Dim wizStep As WizardStep
        For Each wizStep In Steps.Values
            wizStep.StepEnabled = True
            wizStep.StepVisited = False
        Next
    End Sub

    ''' <summary>
    ''' Only toggles the breadcrumb panel; InitializedFlag is left unchanged.
    ''' </summary>
    Friend Sub IsInitialized(ByVal visible As Boolean)
        breadCrumbPanel.Visible = visible
    End Sub

    Friend Sub RequestHelp()
        OnHelpClicked(Nothing)
    End Sub

    ''' <summary>
    ''' StartPage and ProjectPage both open the AppWizardStep1 topic, and each later page opens its
    ''' own topic. A current step that matches none of these shows no help.
    ''' </summary>
    Protected Overrides Sub OnHelpClicked(ByVal e As System.EventArgs)
        If CurrentStep Is StartPage Then
            HelpLauncher.ShowHelpTopic(Me, "AppWizardStep1")
        ElseIf CurrentStep Is ProjectPage Then
            HelpLauncher.ShowHelpTopic(Me, "AppWizardStep1")
        ElseIf CurrentStep Is DatabasePage Then
            HelpLauncher.ShowHelpTopic(Me, "AppWizardStep2")
        ElseIf CurrentStep Is TablesPage Then
            HelpLauncher.ShowHelpTopic(Me, "AppWizardStep3")
        ElseIf CurrentStep Is ScreensPage Then
            HelpLauncher.ShowHelpTopic(Me, "AppWizardStep4")
        ElseIf CurrentStep Is OptionsPage Then
            HelpLauncher.ShowHelpTopic(Me, "AppWizardStep5")
        ElseIf CurrentStep Is LayoutPage Then
            HelpLauncher.ShowHelpTopic(Me, "AppWizardStep6")
        ElseIf CurrentStep Is FinishPage Then
            HelpLauncher.ShowHelpTopic(Me, "AppWizardStep7")
        End If
    End Sub

    Friend Sub OnLoadComplete()
    End Sub

    ''' <summary>
    ''' Clicking the button rather than moving directly lets the base wizard's normal Next or Finish
    ''' handling run, including its validation.
    ''' </summary>
    Friend Sub AdvanceStep()
        If TypeOf CurrentStep Is PagesToCreatePage Then
            finish.PerformClick()
        Else
            [next].PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Walks from FirstStepName along NextStep and returns the first step whose IsFinish is set. It
    ''' returns Nothing when a lookup yields Nothing before any finish step is found, and it throws
    ''' if the finish step is not a PagesToCreatePage.
    ''' </summary>
    Private Function FindFinishStep() As PagesToCreatePage
        Dim wizStep As BaseStep = Steps(FirstStepName)
        Do While wizStep IsNot Nothing
            If wizStep.IsFinish Then
                Return DirectCast(wizStep, PagesToCreatePage)
            End If
            wizStep = Steps(wizStep.NextStep)
        Loop
        Return Nothing
    End Function

    Friend ReadOnly Property FrameworkChangedCallback() As FrameworkChangedHandler
        Get
            Return New FrameworkChangedHandler(AddressOf OnFrameworkChanged)
        End Get
    End Property

    Friend Sub Restart()
        ' The finish step is locked before the walk, so the user cannot finish while earlier steps
        ' are still being checked; ValidateStepsFrom unlocks it when the walk ends or stops.
        Dim finishStep As PagesToCreatePage = Me.FindFinishStep()
        If finishStep IsNot Nothing Then
            finishStep.DisableNavigation()
        End If
        Me.ValidateStepsFrom(Nothing, FirstStepName)
    End Sub

    Friend Property AllowNavigation() As Boolean
        Get
            Return AllowNavigationFlag
        End Get
        Set(ByVal value As Boolean)
            AllowNavigationFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Validates stepName and recurses on its NextStep, passing itself as previousStep, so
    ''' recursion depth equals the number of steps walked. Example with Step0, Step1 and Step2 where
    ''' Step2 cancels: Step0 and Step1 pass and each has IsCancelled cleared by the next call. Step2
    ''' cancels, gets IsCancelled reset, and the finish step is unlocked, the buttons are enabled,
    ''' AllowNavigation is turned off and the wizard jumps to Step2.
    ''' </summary>
    Private Sub ValidateStepsFrom(ByVal previousStep As WizardStep, ByVal stepName As String)
        If previousStep IsNot Nothing Then
            previousStep.IsCancelled = False
        End If
        Dim args As CancelEventArgs
        Dim wizStep As WizardStep
        ' An empty or blank name means the end of the chain was reached with every step valid, so
        ' finishing is allowed again.
        If stepName Is Nothing OrElse stepName.Trim() = "" Then
            Dim finishStep As PagesToCreatePage = Me.FindFinishStep()
            If finishStep IsNot Nothing Then
                finishStep.EnableNavigation()
                Return
            End If
        Else
            wizStep = DirectCast(Steps(stepName), WizardStep)
            ' An unknown key ends the walk silently and leaves the finish step locked.
            If wizStep Is Nothing Then
                Return
            End If
            ' IsCancelled stays True while the step validates; the next recursive call clears it,
            ' or the failure branch does. A step that cancels while IsFinished is set keeps it
            ' True, and nothing further happens.
            wizStep.IsCancelled = True
            args = New CancelEventArgs()
            wizStep.OnValidateStep(args)
            If Not args.Cancel Then
                Me.ValidateStepsFrom(wizStep, wizStep.NextStep)
            ElseIf Not wizStep.IsFinished Then
                wizStep.IsCancelled = False
                Dim finishStep As PagesToCreatePage = Me.FindFinishStep()
                finishStep.EnableNavigation()
                Me.SetButtonsEnabled(True)
                Me.AllowNavigation = False
                JumpToStep(wizStep)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does the same unlock-and-clear cleanup as the failure branch of ValidateStepsFrom, without
    ''' enabling buttons or jumping to the step.
    ''' </summary>
    Private Sub OnStepFailed(ByVal wizStep As WizardStep)
        Dim finishStep As PagesToCreatePage = Me.FindFinishStep()
        If finishStep IsNot Nothing Then
            finishStep.EnableNavigation()
        End If
        If wizStep IsNot Nothing Then
            wizStep.IsCancelled = False
        End If
    End Sub

    ''' <summary>
    ''' Matches the StepValidatedHandler signature and passes the result and error list straight to
    ''' the step.
    ''' </summary>
    Private Sub OnStepChanged(ByVal success As Boolean, ByVal errors As ArrayList, ByVal wizStep As WizardStep)
        wizStep.OnCompleted(success, errors)
    End Sub

    Friend Sub RefreshCurrentStep()
        If CurrentStep IsNot Nothing Then
            ' DirectCast requires the current step to be a WizardStep; OnDeactivated is called so
            ' the step can react as if it were being left.
            Dim wizStep As WizardStep = DirectCast(CurrentStep, WizardStep)
            wizStep.OnDeactivated()
        End If
    End Sub

    Private Sub IgnoreEvent(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Friend Overloads Sub OnVisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Skips the work during disposal, when the current step may no longer be usable.
        If Me.Disposing Then
            Return
        End If
        ' Showing the wizard again re-runs the current step's show logic with no event arguments.
        If Me.Visible AndAlso CurrentStep IsNot Nothing Then
            CurrentStep.OnShowStep(Nothing)
        End If
    End Sub

    Friend Sub RaiseCancelRequested()
        RaiseEvent CancelRequested()
    End Sub

    ''' <summary>
    ''' Values are fixed integers, so code that stores or compares the mode as a number depends on 0
    ''' and 1.
    ''' </summary>
    Friend Enum EditMode As Integer
        NewApplication = 0
        EditAppliction = 1
    End Enum

    Friend Delegate Sub CancelHandler()
    Public Delegate Sub StepValidatedHandler(ByVal success As Boolean, ByVal errors As ArrayList, ByVal wizStep As WizardStep)
    Public Delegate Sub ErrorsHandler(ByVal errors As ArrayList, ByVal owner As System.Windows.Forms.Form)
    ''' <summary>
    ''' The done event is passed along with the build request so the receiver can signal a waiting
    ''' thread once the build is handled.
    ''' </summary>
    Public Delegate Sub BuildRequestHandler(ByVal predefinedMgr As GalvaVik.Designer.Checksums, ByVal stepNum As Integer _
        , ByVal success As Boolean, ByVal run As Boolean, ByVal refreshObj As Boolean _
        , ByVal selectStartPage As Boolean, ByVal buildDlg As GalvaVik.Designer.BuildProgressForm, ByVal done As AutoResetEvent)
    Public Delegate Sub ButtonHandler()
    Public Delegate Sub FrameworkChangedHandler(ByVal useNewCodeLang As Boolean, ByVal useNewFramework As Boolean)
End Class
End Namespace
