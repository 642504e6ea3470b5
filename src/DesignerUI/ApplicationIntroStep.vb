' Opening page of the application wizard: the constructor records the edit mode, fills the
' description panel with a summary of the wizard's steps and sets Next to lead to "Step1". When
' shown, the page hides the breadcrumbs and enables only Next. When validated, it shows the
' breadcrumbs again for the later steps, or passes a cancelled validation to the wizard's cancel
' handling.
#Region "Namespaces"
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports Microsoft.Win32
Imports GalvaVik.Designer
Imports GalvaVik.Designer.DBUtil
Imports GalvaVik.Build
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TSWizards
Imports GalvaVik.Designer.FileUtils
#End Region

Namespace DesignerUI

Partial Public Class ApplicationIntroStep

    Public Sub New(ByVal isEditMode As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.IsEditMode = isEditMode
        InitializeUI()

        ' Names the step the wizard moves to when Next is clicked on this page.
        Me.NextStep = "Step1"
    End Sub

#Region " Initialization"

    Private Sub InitializeUI()
        ' Layout is suspended while the introduction text is placed, then resumed without forcing
        ' an immediate layout pass.
        Me.SuspendLayout()
        WizardHost.ShowIntroduction(pnlStepDescription, "The Application Wizard creates a database web application in a few steps:" & vbCrLf & vbCrLf & _
            "Application Information: the name of the application, its folder and its code language." & vbCrLf & _
            "Page Style: the look of its pages." & vbCrLf & _
            "Database Server: the connection to the database the application works on." & vbCrLf & _
            "Tables: the tables and views its pages show." & vbCrLf & _
            "Finish: the application is generated, and built and run when you choose so." & vbCrLf & vbCrLf & _
            "Click Next to begin.")


        Me.ResumeLayout(False)

    End Sub

#End Region

#Region " Wizard Overrides "

    Public Overrides Sub OnShowStep(ByVal e As ShowStepEventArgs)
        Try
            MyBase.OnShowStep(e)

            Dim currentWizard As AppWizard = CType(Wizard, AppWizard)
            ' The Finally block restores the default cursor whether or not these steps throw. Any
            ' error, including a failed cast to AppWizard, is shown as a message instead of being
            ' passed on.
            currentWizard.Cursor = Cursors.WaitCursor

            currentWizard.ShowBreadCrumbs(False)

            currentWizard.FinishEnabled = False
            currentWizard.NextEnabled = True
            currentWizard.NextButton.Focus()
            currentWizard.lblNextDescription.Text = "Click Next to begin."

        Catch ex As Exception
            DesignerUtilities2.ShowMessage(Wizard.Parent, "Application Wizard", ex.Message())
        Finally
            Wizard.Cursor = Cursors.Default
        End Try
    End Sub

    Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
        ' The page has no input to check, so it counts as validated even when the validation is
        ' cancelled.
        Me.IsValidated = True

        Dim currentWizard As AppWizard = CType(Wizard, AppWizard)
        currentWizard.ShowBreadCrumbs(True)

        'User clicked Cancel, so exit the Application Wizard.
        If e.Cancel Then
            currentWizard.CancelClicked()
            Return
        End If

    End Sub

    Protected Overrides Sub SuccessfulProcessingCleanup()

    End Sub

#End Region

End Class

End Namespace
