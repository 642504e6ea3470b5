' Stand-in for TSWizards.BaseStep of the TSWizards wizard framework (outside library, not served by any
' registry): one page of a BaseWizard, a UserControl with a description strip at its top. Its NextStep and
' PreviousStep name the steps that Next and Back lead to.
Imports System.ComponentModel

Namespace TSWizards

    Public Class BaseStep
        Inherits UserControl

        Protected WithEvents pnlStepDescription As Panel
        Protected WithEvents lblStepDescription As Label

        Private _wizard As BaseWizard
        Private _stepTitle As String = ""
        Private _nextStep As String = ""
        Private _previousStep As String = ""
        Private _isFinish As Boolean
        Private _isInitialized As Boolean

        ''' <summary>Raised by OnShowStep each time the wizard shows this step.</summary>
        Public Event ShowStep(ByVal sender As Object, ByVal e As ShowStepEventArgs)
        ''' <summary>Raised by OnValidateStep before the wizard leaves this step; a handler cancels to stay.</summary>
        Public Event ValidateStep(ByVal sender As Object, ByVal e As CancelEventArgs)

        Public Sub New()
            pnlStepDescription = New Panel()
            lblStepDescription = New Label()
            SuspendLayout()
            pnlStepDescription.SuspendLayout()
            lblStepDescription.Location = New Point(8, 0)
            lblStepDescription.Size = New Size(560, 24)
            lblStepDescription.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            lblStepDescription.TextAlign = ContentAlignment.MiddleLeft
            pnlStepDescription.Controls.Add(lblStepDescription)
            pnlStepDescription.Dock = DockStyle.Top
            pnlStepDescription.Size = New Size(576, 24)
            Controls.Add(pnlStepDescription)
            Size = New Size(576, 360)
            pnlStepDescription.ResumeLayout(False)
            ResumeLayout(False)
        End Sub

        ''' <summary>The wizard this step was added to (Nothing until AddStep).</summary>
        Public Property Wizard() As BaseWizard
            Get
                Return _wizard
            End Get
            Friend Set(ByVal value As BaseWizard)
                _wizard = value
            End Set
        End Property

        Public Property StepTitle() As String
            Get
                Return _stepTitle
            End Get
            Set(ByVal value As String)
                _stepTitle = value
            End Set
        End Property

        ''' <summary>The text of the description strip.</summary>
        Public Property StepDescription() As String
            Get
                Return lblStepDescription.Text
            End Get
            Set(ByVal value As String)
                lblStepDescription.Text = value
            End Set
        End Property

        ''' <summary>Name of the step Next leads to; "" when there is none.</summary>
        Public Property NextStep() As String
            Get
                Return _nextStep
            End Get
            Set(ByVal value As String)
                _nextStep = value
            End Set
        End Property

        ''' <summary>Name of the step Back leads to; "" when there is none.</summary>
        Public Property PreviousStep() As String
            Get
                Return _previousStep
            End Get
            Set(ByVal value As String)
                _previousStep = value
            End Set
        End Property

        ''' <summary>The step from which the wizard can finish: showing it enables Finish.</summary>
        Public Property IsFinish() As Boolean
            Get
                Return _isFinish
            End Get
            Set(ByVal value As Boolean)
                _isFinish = value
            End Set
        End Property

        ''' <summary>A flag the step keeps for itself once it has filled its controls.</summary>
        Public Property IsInitialized() As Boolean
            Get
                Return _isInitialized
            End Get
            Set(ByVal value As Boolean)
                _isInitialized = value
            End Set
        End Property

        ''' <summary>Called by the wizard each time it shows this step.</summary>
        Public Overridable Sub OnShowStep(ByVal e As ShowStepEventArgs)
            RaiseEvent ShowStep(Me, e)
        End Sub

        ''' <summary>Asks the step whether the wizard may leave it; e.Cancel = True keeps it.</summary>
        Public Overridable Sub OnValidateStep(ByVal e As CancelEventArgs)
            RaiseEvent ValidateStep(Me, e)
        End Sub

        ''' <summary>Called after OnShowStep, once the step is on screen: puts the focus on its first control.</summary>
        Protected Friend Overridable Sub OnInitializeStep(ByVal e As EventArgs)
            SelectNextControl(Nothing, True, True, True, False)
        End Sub

        ''' <summary>Next: the step is validated, and the wizard moves to NextStep unless a handler cancelled.</summary>
        Protected Friend Overridable Sub OnNext()
            Dim e As New CancelEventArgs()
            OnValidateStep(e)
            If Not e.Cancel AndAlso _wizard IsNot Nothing Then
                _wizard.SetCurrentStep(_wizard.GetStep(NextStep), BaseWizard.StepDirection.Forward)
            End If
        End Sub

        ''' <summary>Back: the wizard moves to PreviousStep without validating this one.</summary>
        Protected Friend Overridable Sub OnBack()
            If _wizard IsNot Nothing Then
                _wizard.SetCurrentStep(_wizard.GetStep(PreviousStep), BaseWizard.StepDirection.Backward)
            End If
        End Sub

    End Class

End Namespace
