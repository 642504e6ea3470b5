' Sets up a five-step migration wizard inside its owning MigrationWizardDialog. The constructor
' creates the step objects, sets the button results and moves the buttons to cover the hidden
' video link. It also subscribes AddSteps to LoadSteps, which registers the steps in a fixed order
' with their images and titles. Help opens one fixed topic, and CancelWizard goes through the base
' cancel handling.
Namespace DesignerUI

Partial Friend Class MigrationWizard

#Region " DECLARATIONS "

    ''' <summary>
    ''' These steps are created in the constructor and registered by AddSteps in this order.
    ''' </summary>
    Friend _informationStep As MigrationWarningStep
    Friend _backupStep As BackupStep
    Friend _generatedAppStep As GeneratedAppStep
    Friend _customCodeStep As CustomCodeStep
    Friend _finishStep As MigrationFinishStep
    Friend _parentDialogField As MigrationWizardDialog
    Friend IsCancelled As Boolean = False

#End Region

#Region " Public Properties "

    Friend ReadOnly Property Wizard_Cancel() As System.Windows.Forms.Control
        Get
            Return cancel
        End Get

    End Property

    Friend ReadOnly Property Wizard_Next() As System.Windows.Forms.Control
        Get
            Return [next]
        End Get

    End Property

    Friend Property ParentDialog() As MigrationWizardDialog
        Get
            Return _parentDialogField
        End Get
        Set(ByVal Value As MigrationWizardDialog)
            _parentDialogField = Value
        End Set
    End Property

#End Region

#Region " Constructor "

    Friend Sub New(ByVal parentDlg As System.Windows.Forms.Form)
        MyBase.New()

        ' CType throws if parentDlg is a Form of any other type. A parentDlg of Nothing is stored
        ' as Nothing.
        _parentDialogField = CType(parentDlg, MigrationWizardDialog)

        ' This call is required by the Win Form Designer.
        InitializeComponent()

        ' Finish closes the dialog with OK. Cancel is set to None below, so the cancel button does
        ' not close the dialog by itself.
        finish.DialogResult = System.Windows.Forms.DialogResult.OK

        ' create an instance of the wizard panel

        Me._informationStep = New MigrationWarningStep()

        Me._backupStep = New BackupStep()

        Me._generatedAppStep = New GeneratedAppStep()

        Me._customCodeStep = New CustomCodeStep()
        Me._finishStep = New MigrationFinishStep()

        ' Only the information step is given a reference back to the wizard.
        Me._informationStep.Wizard = Me
        ' The steps are added when LoadSteps is raised, not here.
        AddHandler LoadSteps, AddressOf AddSteps

        cancel.DialogResult = System.Windows.Forms.DialogResult.None

        ' The access-key ampersand is added only if the text is exactly "Finish".
        If finish.Text = "Finish" Then
            finish.Text = "&Finish"
        End If

        Me.UpdateVideoLink()
    End Sub

#End Region

#Region " PROPERTIES "

    ' handle video link code here
#Region "OVERLAY VIDEO HELP"

    ''' <summary>
    ''' Hides the video link and moves each button one slot toward it to close the gap. Help takes
    ''' the video's place, cancel takes help's, finish takes cancel's, next takes finish's, and back
    ''' takes next's.
    ''' </summary>
    Private Sub UpdateVideoLink()
        Me.video.Visible = False

        Dim myVideoLoc As Point = Me.video.Location
        Dim myHelpLoc As Point = Me.help.Location
        Dim myCancelLoc As Point = Me.cancel.Location
        Dim myFinishLoc As Point = Me.finish.Location
        Dim myNextLoc As Point = Me.next.Location
        Dim myBackLoc As Point = Me.back.Location
        help.Location = Me.video.Location

        cancel.Location = myHelpLoc
        finish.Location = myCancelLoc
        Me.next.Location = myFinishLoc
        Me.back.Location = myNextLoc
    End Sub
#End Region

    ''' <summary>
    ''' Reads and writes IsCancelled.
    ''' </summary>
    Friend Property isChange() As Boolean
        Get
            Return IsCancelled
        End Get
        Set(ByVal Value As Boolean)
            IsCancelled = Value
        End Set
    End Property

#End Region

#Region " Step 'Create' functions "

    Friend Sub AddSteps(ByVal sender As Object, ByVal e As EventArgs)

        ' Each step has a pair of images, one for active and one for disabled, looked up by
        ' resource name.
        Dim selectionActiveImage As Image = Main.MainForm.FindResource("InformationSelection.gif")
        Dim selectionDisabledImage As Image = Main.MainForm.FindResource("InformationSelectionDisabled.gif")

        Dim backupActiveImage As Image = Main.MainForm.FindResource("BackupSelection.gif")
        Dim backupDisabledImage As Image = Main.MainForm.FindResource("BackupSelectionDisabled.gif")

        Dim MigrationActiveImage As Image = Main.MainForm.FindResource("MigrationSelection.gif")
        Dim MigrationDisabledImage As Image = Main.MainForm.FindResource("MigrationSelectionDisabled.gif")

        Dim MigrationActiveImage1 As Image = Main.MainForm.FindResource("CodeCustomizationSelection.gif")
        Dim MigrationDisabledImage1 As Image = Main.MainForm.FindResource("CodeCustomizationSelectionDisabled.gif")

        Dim finishMigrationActiveImage As Image = Main.MainForm.FindResource("FinishStep.gif")
        Dim finishMigrationDisabledImage As Image = Main.MainForm.FindResource("FinishStepDisabled.gif")

        ' The steps are registered as Step1 to Step5 in this order, each with its title and a
        ' final argument of True.
        Me.AddStep("Step1", Me._informationStep, selectionActiveImage, selectionDisabledImage, "Information",
            True)

        Me.AddStep("Step2", Me._backupStep, backupActiveImage, backupDisabledImage, "Backup",
            True)

        Me.AddStep("Step3", Me._generatedAppStep, MigrationActiveImage, MigrationDisabledImage, "Generated App",
            True)

        Me.AddStep("Step4", Me._customCodeStep, MigrationActiveImage1, MigrationDisabledImage1,
            "Custom Code", True)

        Me.AddStep("Step5", Me._finishStep, finishMigrationActiveImage, finishMigrationDisabledImage,
            "Finish", True)

    End Sub

#End Region

#Region " Workflow Handler "

    ''' <summary>
    ''' Passes Nothing as the event arguments to the cancel handler and always returns Nothing.
    ''' </summary>
    Friend Function CancelWizard() As Object

        Me.OnCancelClicked(Nothing)

        Return Nothing
    End Function

    Protected Overrides Sub OnHelpClicked(ByVal e As EventArgs)
        HelpLauncher.ShowHelpTopic(Me, "ConfirmMigration")
    End Sub

    ''' <summary>
    ''' Opens the same help topic as the help button, through OnHelpClicked.
    ''' </summary>
    Friend Sub IsFinished(ByVal e As EventArgs)
        Me.OnHelpClicked(e)
    End Sub

#End Region

End Class

End Namespace
