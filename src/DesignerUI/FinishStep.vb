' Final page of the application wizard, reached back from "Step4" and marked as the finish step.
' When shown, it focuses the wizard's Finish button, clears the next-step description, enables
' Finish and disables Next. Build-and-run locks the designer UI, clears the main window's output
' area, starts a FinishThread registered as the cancelable thread, then closes the wizard as the
' Finish button does. Validation, Finish and Escape each close through AppWizard.CancelClicked.
Namespace DesignerUI
Partial Public Class FinishStep
    Inherits BaseAppWizardStep

    Public Sub New(ByVal isEditMode As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.IsEditMode = isEditMode
        PreviousStep = "Step4"
        ' The step Finish leads to (AppWizard.GetFinishStep looks for it).
        IsFinish = True

    End Sub

#Region " OnXXXStep Overrides "
    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        Try
            MyBase.OnShowStep(e)
            ' The wait cursor is restored in Finally even if focusing fails, and any error is
            ' shown in an "Application Wizard" message instead of being rethrown.
            Wizard.Cursor = Cursors.WaitCursor
            CType(Wizard, AppWizard).FinishButton.Focus()
            CType(Wizard, AppWizard).lblNextDescription.Text = ""
        Catch exp As Exception
            GalvaVik.Designer.DesignerUtilities2.ShowMessage(Me.Parent, "Application Wizard", exp.Message)
        Finally
            Wizard.Cursor = Cursors.Default
        End Try
        ' These run after the Try block, so Finish stays enabled and Next disabled even when a
        ' step above threw.
        Wizard.FinishEnabled = True
        Wizard.NextEnabled = False
    End Sub

    Public Sub DisableWizard()
        CType(Wizard, AppWizard).EnableWizardFinish(False)
    End Sub

    Public Sub EnableWizard()
        CType(Wizard, AppWizard).EnableWizardFinish(True)
    End Sub

    Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
        ' The step is marked validated before the wizard is closed.
        IsValidated = True
        CType(Wizard, AppWizard).CancelClicked()
    End Sub

#End Region

#Region " Success/Failure Handlers "
    Protected Overrides Sub SuccessfulProcessingCleanup()
    End Sub
#End Region

#Region " Event Handlers "
    Private Sub btnBuildAndRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBuildAndRun.Click
        Dim statusDlg As StatusDialog = Nothing
        ContextManager.LockDesignerUI(statusDlg)

        Dim mainWindow As Main.MainForm = Main.MainForm.Instance

        ' make sure we're showing the status window
        mainWindow.statusManager.AutoShowMessageWindow = True

        ' clear the buffer
        mainWindow.objOutputArea.Clear()

        ' create the new finish worker thread
        Dim finisher As FinishThread
        finisher = New FinishThread(CType(Wizard, AppWizard), Me)

        ' set to the cancelable thread
        BuildMenuHandler.CancelableThread = finisher.WorkThread

        ' enable the cancel UI
        ContextManager.SetCancelEnabled(True)

        finisher.Start()

        ' call this to match success handler
        btnFinish_Click(Nothing, Nothing)
    End Sub

    Private Sub btnFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        CType(Wizard, AppWizard).CancelClicked()
    End Sub

    Public Sub GenericEnterHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown, btnFinish.KeyDown, pbxCallout.KeyDown
        ' Enter advances and is marked handled; Escape closes the wizard and leaves the key
        ' unhandled.
        If e.KeyCode = Keys.Enter Then
            OnNext()
            e.Handled = True
        ElseIf e.KeyCode = Keys.Escape Then
            CType(Wizard, AppWizard).CancelClicked()
        End If
    End Sub


#End Region

End Class
End Namespace
