' Sets up the migration wizard hosted inside a separate dialog: it builds the five steps in its
' constructor and registers them, with their icons and captions, when the wizard raises LoadSteps.
' The constructor also relocates the standard buttons to close the gap left by the hidden video
' button. The wizard controls the closing of its host dialog itself: Cancel closes it only after
' the user confirms, and Finish passes an OK result to it. The Next and Cancel controls are
' exposed so that other code can reach them.
Imports TSWizards

Namespace DesignerUI
	Partial Friend Class MigrationWizard

        ''' <summary>
        ''' Gives outside code access to the inherited Next button, for example to enable it or give
        ''' it focus.
        ''' </summary>
        Public ReadOnly Property WizardNextButton() As System.Windows.Forms.Control
            Get
                Return Me.next
            End Get
        End Property

        Public Overloads ReadOnly Property WizardCancelButton() As System.Windows.Forms.Control
            Get
                Return Me.cancel
            End Get
        End Property

        ''' <summary>
        ''' The steps are created once in the constructor and only handed to the wizard in
        ''' OnLoadSteps, so they keep their state as the user moves back and forth.
        ''' </summary>
        Private _step1 As MWInfoStep
        Private _step2 As MWBackupStep
        Private _step3 As MWMigrateStep
        Private _step4 As MWCodeCustomizationStep
        Private _step5 As MWFinishStep

        Private _parentDlg As MigrationWizardDialog
        Public Property ParentDlg() As MigrationWizardDialog
            Get
                Return _parentDlg
            End Get
            Set(ByVal value As MigrationWizardDialog)
                _parentDlg = value
            End Set
        End Property

        Sub New(ByVal parentDlg As Form)
            ' The parameter is declared as Form but stored as a MigrationWizardDialog, so callers
            ' must pass that dialog type.
            _parentDlg = parentDlg

            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' An OK result on Finish is what OnFinishClicked copies to the host dialog.
            Me.finish.DialogResult = DialogResult.OK

            ' Initialize the wizard steps.
            _step1 = New MWInfoStep()
            _step2 = New MWBackupStep()
            _step3 = New MWMigrateStep()
            _step4 = New MWCodeCustomizationStep()
            _step5 = New MWFinishStep()

            ' Steps are added only when the wizard raises LoadSteps, which happens after the step
            ' objects above exist.
            AddHandler LoadSteps, AddressOf Me.OnLoadSteps
            ' With no DialogResult, Cancel does not close anything by itself; OnCancelClicked
            ' decides after asking the user.
            cancel.DialogResult = DialogResult.None
            ' Adds the Alt+F access key, but only when the designer left the default caption
            ' unchanged.
            If finish.Text = "Finish" Then
                finish.Text = "&Finish"
            End If

            HideVideoButton()
        End Sub


        ''' <summary>
        ''' Hides the video button, then moves each remaining button one slot toward its place: Help
        ''' takes Video's position, Cancel takes Help's, Finish takes Cancel's, Next takes Finish's,
        ''' and Back takes Next's.
        ''' </summary>
        Private Sub HideVideoButton()
            Video.Visible = False
            Dim pnt As System.Drawing.Point = Video.Location
            Dim pntHelp As System.Drawing.Point = Help.Location
            Dim pntCancel As System.Drawing.Point = Cancel.Location
            Dim pntFinish As System.Drawing.Point = Finish.Location
            Dim pntNext As System.Drawing.Point = Me.next.Location
            Dim pntBack As System.Drawing.Point = Me.back.Location

            ' Each button takes a position saved before any move, so the shift does not depend on
            ' the order of these assignments.
            Me.Help.Location = Me.Video.Location
            Me.Cancel.Location = pntHelp
            Me.Finish.Location = pntCancel
            Me.next.Location = pntFinish
            Me.back.Location = pntNext
        End Sub

        ''' <summary>
        ''' Load the steps.
        ''' </summary>
        Public Sub OnLoadSteps(ByVal sender As Object, ByVal e As EventArgs)
            Dim imgsel1 As Image = GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("InformationSelection.gif")
            Dim imgdsel1 As Image = GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("InformationSelectionDisabled.gif")

            Dim imgsel2 As Image = GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("BackupSelection.gif")
            Dim imgdsel2 As Image = GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("BackupSelectionDisabled.gif")

            Dim imgsel3 As Image = GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("MigrationSelection.gif")
            Dim imgdsel3 As Image = GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("MigrationSelectionDisabled.gif")

            Dim imgsel4 As Image = GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("CodeCustomizationSelection.gif")
            Dim imgdsel4 As Image = GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("CodeCustomizationSelectionDisabled.gif")

            Dim imgsel5 As Image = GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("FinishStep.gif")
            Dim imgdsel5 As Image = GalvaVik.DesignerUI.Main.MainForm.LoadImageResource("FinishStepDisabled.gif")

            ' The order of the AddStep calls sets the order of the wizard pages; each pair of
            ' images gives the selected and disabled look of the step's navigation entry.
            AddStep("Step1", _step1, imgsel1, imgdsel1, "Information", True)
            AddStep("Step2", _step2, imgsel2, imgdsel2, "Backup", True)
            AddStep("Step3", _step3, imgsel3, imgdsel3, "Generated App", True)
            AddStep("Step4", _step4, imgsel4, imgdsel4, "Custom Code", True)
            AddStep("Step5", _step5, imgsel5, imgdsel5, "Finish", True)
        End Sub

        ''' <summary>
        ''' Lets outside code start the same confirmed cancel as the Cancel button.
        ''' </summary>
        Public Function CancelClicked()
            OnCancelClicked(Nothing)
        End Function

        ''' <summary>
        ''' Handle the Cancel Click
        ''' </summary>
        Protected Overrides Sub OnCancelClicked(ByVal e As EventArgs)
            ' Only an explicit Yes closes the host dialog. Any other answer leaves the migration
            ' running on the current step.
            If System.Windows.Forms.MessageBox.Show("WARNING: Cancelling now will leave your application in an inconsistent state. " & vbCrLf & "GalvaVik Designer will NOT be able to open your application if you cancel the migration process now." & vbCrLf & "Are you sure you want to cancel?", "Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                ParentDlg.Close()
            End If
        End Sub

        Protected Overrides Sub OnHelpClicked(ByVal e As EventArgs)
            ' The wizard itself is the owner window of the help topic.
            HelpLauncher.ShowHelpTopic(CType(Me, IWin32Window), "ConfirmMigration")
        End Sub

        Public Sub RequestHelp(ByVal e As EventArgs)
            ' We need to be able to call OnHelpClicked for our child controls which don't inherit BaseWizard, so we add this method.
            Me.OnHelpClicked(e)
        End Sub

        ''' <summary>
        ''' Handle the Finish Click
        ''' </summary>
        Protected Overrides Sub OnFinishClicked(ByVal e As EventArgs)
            Try
                ' The finish step is shown before the host dialog is given its result.
                JumpToStep(_step5)
                ' The Finish button's OK is set on the wizard's own form, which the dialog hosts: the
                ' hosting dialog closes with it.
                _parentDlg.DialogResult = Me.finish.DialogResult

                ' A wait cursor is shown while the host dialog closes.
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show("Error saving configuration:  " + ex.Message, "Error Saving Configuration", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' On an error, the result is reset so that the host dialog stays open after the
                ' error message.
                _parentDlg.DialogResult = DialogResult.None
            End Try
        End Sub

    End Class
End Namespace
