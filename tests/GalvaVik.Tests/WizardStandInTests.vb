Imports System.Windows.Forms
Imports GalvaVik.DesignerUI

' The role-based security wizard and its finish step, as far as the first commit builds them, paged through
' the TSWizards stand-in. Needs a display (xvfb-run).
Public Class WizardStandInTests

    Private Shared Sub Click(ByVal wizard As Form, ByVal name As String)
        CType(wizard.Controls.Find(name, True)(0), Button).PerformClick()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub NextGoesToTheNamedStepAndBackFromTheFinishStepReturnsToStep4()
        Using wizard As New RoleBasedSecurityWizard()
            Dim signOut As New SignOutStep()
            Dim finishStep As New RBSFinishStep()   ' its designer code names "Step4" as the step before it
            signOut.NextStep = "Step5"
            wizard.AddStep("Step4", signOut, Nothing, Nothing, "Sign Out", True)
            wizard.AddStep("Step5", finishStep, Nothing, Nothing, "Finish", True)
            wizard.FirstStepName = "Step4"
            wizard.Show()
            Application.DoEvents()
            Assert.Same(signOut, wizard.CurrentStep)

            Click(wizard, "next")
            Assert.Same(finishStep, wizard.CurrentStep)
            Assert.True(finishStep.Visible)
            Assert.False(signOut.Visible)

            Click(wizard, "back")
            Assert.Same(signOut, wizard.CurrentStep)
        End Using
    End Sub

End Class
