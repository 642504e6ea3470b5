Namespace DesignerUI
    Partial Friend Class AppWizardDialog

        Private _initialVisibleStep As String

        ''' <summary>
        ''' Hosts a new Application Wizard in this window, opened in the given mode at
        ''' initialVisibleStep (edit mode; with createNewConnection the Database Server step starts
        ''' a new connection).
        ''' </summary>
        Friend Sub New(ByVal mode As AppWizard.EditMode, ByVal initialVisibleStep As String, ByVal createNewConnection As Boolean, ByVal selectedDB As ProgressDialog)
            InitializeComponent()
            EditingFlag = (mode = AppWizard.EditMode.EditAppliction)
            AppData = selectedDB
            _initialVisibleStep = initialVisibleStep
            Wizard = New AppWizard(mode, initialVisibleStep, createNewConnection)
            WizardHost.Embed(Me, Wizard)
            ' Escape is the wizard's Cancel.
            CancelButton = Wizard.CancelButton
        End Sub

        ''' <summary>The step the wizard shows when it is opened again.</summary>
        Friend Property InitialVisibleStep() As String
            Get
                Return _initialVisibleStep
            End Get
            Set(ByVal value As String)
                _initialVisibleStep = value
            End Set
        End Property

        ''' <summary>The name ("Step0".."Step5") the wizard's current step was added under.</summary>
        Friend Function CurrentStepName() As String
            For Each entry As DictionaryEntry In Wizard.Steps
                If entry.Value Is Wizard.CurrentStep Then Return CStr(entry.Key)
            Next
            Return ""
        End Function

        ''' <summary>Passes a change made by a wizard worker on to the designer's entity-change listeners.</summary>
        Private Sub OnEntityChanged(ByVal sender As Object, ByVal e As EntityChangeEventArgs)
            Dim appMainForm As Main.MainForm = Main.MainForm.Instance
            If Not appMainForm Is Nothing Then
                appMainForm.MainEntityChangeHandler.RaiseEntityChangeEvent(sender, e)
            End If
        End Sub
    End Class
End Namespace
