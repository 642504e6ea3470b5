' Stand-in for TSWizards.BaseWizard of the TSWizards wizard framework (outside library, not served by any
' registry): a Form that pages its BaseStep steps. Steps are added with AddStep (name, step, image, disabled
' image, breadcrumb label, breadcrumb enabled); the breadcrumb strip at the top shows one crumb per step and
' the logo, the step shows in panelStep, and the buttons at the bottom go Back, Next, Finish and Cancel.
Imports System.ComponentModel

Namespace TSWizards

    Public Class BaseWizard
        Inherits Form

        Public Enum StepDirection
            Forward
            Backward
        End Enum

        Protected WithEvents breadCrumbPanel As Panel
        Protected WithEvents panelStep As Panel
        Protected WithEvents bottomPanel As Panel
        Protected WithEvents back As Button
        Protected WithEvents [next] As Button
        Protected WithEvents finish As Button
        Protected WithEvents cancel As Button
        Protected WithEvents help As Button
        Protected WithEvents video As Button

        Private ReadOnly logoBox As PictureBox
        Private ReadOnly _steps As New Hashtable()
        Private ReadOnly _breadCrumbs As New Hashtable()
        ' Steps in the order they were added, which is also the order of their crumbs.
        Private ReadOnly _stepOrder As New ArrayList()
        Private _currentStep As BaseStep
        Private _firstStepName As String = ""

        ''' <summary>Raised when the wizard loads, before it shows its first step: the place to AddStep.</summary>
        Public Event LoadSteps As EventHandler

        Public Sub New()
            breadCrumbPanel = New Panel()
            panelStep = New Panel()
            bottomPanel = New Panel()
            breadCrumbPanel.Name = "breadCrumbPanel"
            panelStep.Name = "panelStep"
            bottomPanel.Name = "bottomPanel"
            logoBox = New PictureBox()
            back = NewButton("back", "< &Back")
            [next] = NewButton("next", "&Next >")
            finish = NewButton("finish", "Finish")
            cancel = NewButton("cancel", "Cancel")
            help = NewButton("help", "&Help")
            video = NewButton("video", "&Video")
            SuspendLayout()
            bottomPanel.SuspendLayout()
            breadCrumbPanel.SuspendLayout()

            logoBox.Dock = DockStyle.Right
            logoBox.Size = New Size(64, 64)
            logoBox.SizeMode = PictureBoxSizeMode.CenterImage
            breadCrumbPanel.Controls.Add(logoBox)
            breadCrumbPanel.Dock = DockStyle.Top
            breadCrumbPanel.Size = New Size(592, 68)

            panelStep.Dock = DockStyle.Fill

            ' Left to right: Back, Next, Finish, Cancel, Help, Video, kept at the right edge.
            bottomPanel.Dock = DockStyle.Bottom
            bottomPanel.Size = New Size(592, 44)
            Dim buttons As Button() = {back, [next], finish, cancel, help, video}
            Dim x As Integer = bottomPanel.Width - 8 - buttons.Length * 83 + 8
            For Each b As Button In buttons
                b.Location = New Point(x, 10)
                b.Anchor = AnchorStyles.Top Or AnchorStyles.Right
                bottomPanel.Controls.Add(b)
                x += 83
            Next

            ' panelStep first, so it is docked last and fills what the two strips leave.
            Controls.Add(panelStep)
            Controls.Add(breadCrumbPanel)
            Controls.Add(bottomPanel)
            ClientSize = New Size(592, 446)
            back.Enabled = False
            finish.Enabled = False
            breadCrumbPanel.ResumeLayout(False)
            bottomPanel.ResumeLayout(False)
            ResumeLayout(False)
        End Sub

        Private Shared Function NewButton(ByVal name As String, ByVal text As String) As Button
            Dim b As New Button()
            b.Name = name
            b.Text = text
            b.Size = New Size(75, 23)
            Return b
        End Function

#Region "Steps"

        ''' <summary>Name of the step shown when the wizard loads.</summary>
        Public Property FirstStepName() As String
            Get
                Return _firstStepName
            End Get
            Set(ByVal value As String)
                _firstStepName = value
            End Set
        End Property

        ''' <summary>The steps by name.</summary>
        Public ReadOnly Property Steps() As Hashtable
            Get
                Return _steps
            End Get
        End Property

        ''' <summary>The BreadCrumb of each step, by step name.</summary>
        Public ReadOnly Property BreadCrumbs() As Hashtable
            Get
                Return _breadCrumbs
            End Get
        End Property

        Public ReadOnly Property CurrentStep() As BaseStep
            Get
                Return _currentStep
            End Get
        End Property

        Public Function GetCurrentStep() As BaseStep
            Return _currentStep
        End Function

        ''' <summary>The step added under this name, or Nothing.</summary>
        Public Function GetStep(ByVal name As String) As BaseStep
            If String.IsNullOrEmpty(name) Then Return Nothing
            Return CType(_steps(name), BaseStep)
        End Function

        ''' <summary>
        ''' Adds a step under a name (the step takes the name as its own), with its breadcrumb: image when
        ''' enabled, disabledImage when not, label below. A disabled crumb cannot be clicked.
        ''' </summary>
        Public Sub AddStep(ByVal name As String, ByVal wizardStep As BaseStep, ByVal image As Image, ByVal disabledImage As Image, ByVal label As String, ByVal enabled As Boolean)
            If _steps.ContainsKey(name) Then RemoveStep(name)
            wizardStep.Name = name
            wizardStep.Wizard = Me
            wizardStep.Visible = False
            wizardStep.Dock = DockStyle.Fill
            panelStep.Controls.Add(wizardStep)
            _steps(name) = wizardStep
            _stepOrder.Add(name)

            Dim crumb As New BreadCrumb(Me, wizardStep, image, disabledImage, label)
            crumb.SetEnabled(enabled)
            _breadCrumbs(name) = crumb
            breadCrumbPanel.Controls.Add(crumb)
            LayoutBreadCrumbs()
        End Sub

        Public Sub RemoveStep(ByVal name As String)
            Dim wizardStep As BaseStep = GetStep(name)
            If wizardStep Is Nothing Then Return
            If wizardStep Is _currentStep Then _currentStep = Nothing
            panelStep.Controls.Remove(wizardStep)
            _steps.Remove(name)
            _stepOrder.Remove(name)
            Dim crumb As BreadCrumb = CType(_breadCrumbs(name), BreadCrumb)
            _breadCrumbs.Remove(name)
            If crumb IsNot Nothing Then
                breadCrumbPanel.Controls.Remove(crumb)
                crumb.Dispose()
            End If
            LayoutBreadCrumbs()
        End Sub

        Private Sub LayoutBreadCrumbs()
            Dim x As Integer = 0
            For Each name As String In _stepOrder
                Dim crumb As BreadCrumb = CType(_breadCrumbs(name), BreadCrumb)
                crumb.Location = New Point(x, 2)
                x += crumb.Width
            Next
        End Sub

        ''' <summary>Shows the step, whichever step is current; a Nothing step changes nothing.</summary>
        Public Overridable Sub JumpToStep(ByVal wizardStep As BaseStep)
            If wizardStep Is Nothing Then Return
            Dim direction As StepDirection = StepDirection.Forward
            If _currentStep IsNot Nothing AndAlso _stepOrder.IndexOf(wizardStep.Name) < _stepOrder.IndexOf(_currentStep.Name) Then
                direction = StepDirection.Backward
            End If
            SetCurrentStep(wizardStep, direction)
        End Sub

        ''' <summary>Shows the step added under this name; an unknown name changes nothing.</summary>
        Public Sub JumpToStep(ByVal name As String)
            JumpToStep(GetStep(name))
        End Sub

        ''' <summary>
        ''' Makes the step current: it replaces the old one in panelStep, Back and Next are enabled where
        ''' PreviousStep and NextStep name a step, Finish where the step IsFinish; then the step's
        ''' OnShowStep runs (and may change the buttons), then its OnInitializeStep.
        ''' </summary>
        Protected Friend Sub SetCurrentStep(ByVal wizardStep As BaseStep, ByVal direction As StepDirection)
            If wizardStep Is Nothing Then Return
            Dim oldStep As BaseStep = _currentStep
            _currentStep = wizardStep
            If Not panelStep.Controls.Contains(wizardStep) Then
                wizardStep.Dock = DockStyle.Fill
                panelStep.Controls.Add(wizardStep)
            End If
            wizardStep.Visible = True
            wizardStep.BringToFront()
            If oldStep IsNot Nothing AndAlso oldStep IsNot wizardStep Then oldStep.Visible = False
            BackEnabled = GetStep(wizardStep.PreviousStep) IsNot Nothing
            NextEnabled = GetStep(wizardStep.NextStep) IsNot Nothing
            FinishEnabled = wizardStep.IsFinish
            UpdateStepDisplay()
            wizardStep.OnShowStep(New ShowStepEventArgs())
            wizardStep.OnInitializeStep(EventArgs.Empty)
        End Sub

        ''' <summary>Marks the crumb of the current step.</summary>
        Protected Friend Sub UpdateStepDisplay()
            For Each crumb As BreadCrumb In _breadCrumbs.Values
                crumb.MarkCurrent(crumb.WizardStep Is _currentStep)
            Next
        End Sub

        ''' <summary>Raises LoadSteps, then shows FirstStepName (or else the first step added) if no step is current.</summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ShowFirstStep()
            RaiseEvent LoadSteps(Me, New ShowStepEventArgs())
            ShowFirstStep()
        End Sub

        Private Sub ShowFirstStep()
            If _currentStep IsNot Nothing OrElse _stepOrder.Count = 0 Then Return
            Dim first As BaseStep = GetStep(_firstStepName)
            If first Is Nothing Then first = GetStep(CStr(_stepOrder(0)))
            SetCurrentStep(first, StepDirection.Forward)
        End Sub

#End Region

#Region "Buttons"

        Public Property Logo() As Image
            Get
                Return logoBox.Image
            End Get
            Set(ByVal value As Image)
                logoBox.Image = value
            End Set
        End Property

        Public Property BackEnabled() As Boolean
            Get
                Return back.Enabled
            End Get
            Set(ByVal value As Boolean)
                back.Enabled = value
            End Set
        End Property

        Public Property NextEnabled() As Boolean
            Get
                Return [next].Enabled
            End Get
            Set(ByVal value As Boolean)
                [next].Enabled = value
            End Set
        End Property

        Public Property FinishEnabled() As Boolean
            Get
                Return finish.Enabled
            End Get
            Set(ByVal value As Boolean)
                finish.Enabled = value
            End Set
        End Property

        Public Property CancelEnabled() As Boolean
            Get
                Return cancel.Enabled
            End Get
            Set(ByVal value As Boolean)
                cancel.Enabled = value
            End Set
        End Property

        Public Property HelpEnabled() As Boolean
            Get
                Return help.Enabled
            End Get
            Set(ByVal value As Boolean)
                help.Enabled = value
            End Set
        End Property

        Private Sub back_Click(ByVal sender As Object, ByVal e As EventArgs) Handles back.Click
            OnBackClicked(e)
        End Sub

        Private Sub next_Click(ByVal sender As Object, ByVal e As EventArgs) Handles [next].Click
            OnNextClicked(e)
        End Sub

        Private Sub finish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles finish.Click
            OnFinishClicked(e)
        End Sub

        Private Sub cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cancel.Click
            OnCancelClicked(e)
        End Sub

        Private Sub help_Click(ByVal sender As Object, ByVal e As EventArgs) Handles help.Click
            OnHelpClicked(e)
        End Sub

        Private Sub video_Click(ByVal sender As Object, ByVal e As EventArgs) Handles video.Click
            OnVideoClicked(e)
        End Sub

        ''' <summary>Next: the current step validates and moves on (BaseStep.OnNext).</summary>
        Protected Overridable Sub OnNextClicked(ByVal e As EventArgs)
            If _currentStep IsNot Nothing Then _currentStep.OnNext()
        End Sub

        ''' <summary>Back: the current step moves back (BaseStep.OnBack).</summary>
        Protected Overridable Sub OnBackClicked(ByVal e As EventArgs)
            If _currentStep IsNot Nothing Then _currentStep.OnBack()
        End Sub

        ''' <summary>Finish: the current step validates, then FinishStep runs unless a handler cancelled.</summary>
        Protected Overridable Sub OnFinishClicked(ByVal e As EventArgs)
            Dim ce As New CancelEventArgs()
            If _currentStep IsNot Nothing Then _currentStep.OnValidateStep(ce)
            If Not ce.Cancel Then FinishStep()
        End Sub

        ''' <summary>Ends the wizard with DialogResult OK.</summary>
        Public Overridable Sub FinishStep()
            CloseWith(DialogResult.OK)
        End Sub

        ''' <summary>Cancel: ends the wizard with DialogResult Cancel.</summary>
        Protected Overridable Sub OnCancelClicked(ByVal e As EventArgs)
            CloseWith(DialogResult.Cancel)
        End Sub

        ''' <summary>The wizard has no help of its own: a subclass shows its topic.</summary>
        Protected Overridable Sub OnHelpClicked(ByVal e As EventArgs)
        End Sub

        ''' <summary>The wizard has no video of its own: a subclass shows it.</summary>
        Protected Overridable Sub OnVideoClicked(ByVal e As EventArgs)
        End Sub

        ' A modal wizard closes by its DialogResult; a modeless top-level one is closed; one placed inside
        ' another form ends that form with the same result.
        Private Sub CloseWith(ByVal result As DialogResult)
            DialogResult = result
            If Not Modal AndAlso TopLevel Then Close()
            If Not TopLevel AndAlso ParentForm IsNot Nothing Then
                ParentForm.DialogResult = result
                If Not ParentForm.Modal Then ParentForm.Close()
            End If
        End Sub

#End Region

    End Class

End Namespace
