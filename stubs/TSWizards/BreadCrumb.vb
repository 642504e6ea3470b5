' Stand-in for TSWizards.BreadCrumb of the TSWizards wizard framework (outside library, not served by any
' registry): the labelled icon that BaseWizard.AddStep puts in the wizard's breadcrumb strip for each step.
' Clicking an enabled crumb jumps to its step; a disabled one shows the disabled image and takes no clicks.
Namespace TSWizards

    Public Class BreadCrumb
        Inherits Label

        Private ReadOnly _wizard As BaseWizard
        Private ReadOnly _step As BaseStep
        Private ReadOnly _image As Image
        Private ReadOnly _disabledImage As Image

        Friend Sub New(ByVal wizard As BaseWizard, ByVal wizardStep As BaseStep, ByVal image As Image, ByVal disabledImage As Image, ByVal label As String)
            _wizard = wizard
            _step = wizardStep
            _image = image
            _disabledImage = disabledImage
            Text = label
            Size = New Size(96, 60)
            ImageAlign = ContentAlignment.TopCenter
            TextAlign = ContentAlignment.BottomCenter
            Me.Image = image
        End Sub

        Friend ReadOnly Property WizardStep() As BaseStep
            Get
                Return _step
            End Get
        End Property

        ''' <summary>Enables the crumb with its image, or disables it with its disabled image.</summary>
        Public Sub SetEnabled(ByVal enabled As Boolean)
            Me.Enabled = enabled
            Me.Image = If(enabled, _image, If(_disabledImage, _image))
        End Sub

        ''' <summary>The crumb of the current step is drawn bold.</summary>
        Friend Sub MarkCurrent(ByVal isCurrent As Boolean)
            Dim style As FontStyle = If(isCurrent, FontStyle.Bold, FontStyle.Regular)
            If Font.Style <> style Then Font = New Font(Font, style)
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            If Enabled Then _wizard.JumpToStep(_step)
        End Sub

    End Class

End Namespace
