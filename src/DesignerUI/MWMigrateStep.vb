Imports System.ComponentModel

Imports TSWizards

Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI.Main

Namespace DesignerUI
Partial Public Class MWMigrateStep

#Region "Designer Constructor"
    Public Sub New()
        MyBase.New()
        'This call is required by the Win Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    Private _appPath As String
    Private _appName As String
    Private _ShouldMigrate As Boolean = True
    ''' <summary>
    ''' Set to True to run migration again the next time this step is validated.
    ''' </summary>
    Protected Friend Property ShouldMigrate() As Boolean
        Get
            Return _ShouldMigrate
        End Get
        Set(ByVal Value As Boolean)
            _ShouldMigrate = Value
        End Set
    End Property

    Private Sub MWMigrateStep_ValidateStep(ByVal sender As Object, _
                                           ByVal e As CancelEventArgs) Handles MyBase.ValidateStep

        ' e.Cancel is never set, so Next always proceeds, including when migration is skipped.
        If Not _ShouldMigrate Then
            Exit Sub
        End If

        ' Cleared before the Try, so migration runs at most once per arming, even if it fails. Set
        ' ShouldMigrate to True to run it again.
        _ShouldMigrate = False

        Try
            _appPath = CType(SessionState.Item("AppDirectory"), String)
            _appName = CType(SessionState.Item("AppShortName"), String)

            Dim version As Version = DesignerContext.ReadApplicationVersion(_appPath)

            'compute expectedMigrationSteps
            Dim expectedMigrationSteps As Integer = 2
            ' Applications older than 2.1 need one extra pass per file. For example, 40 files at
            ' version 2.0 give a maximum of 40 * 3 + 20 = 140; at 2.1 or later they give 40 * 2 +
            ' 20 = 100.
            If version.Major < 2 OrElse (version.Major = 2 AndAlso version.Minor < 1) Then
                expectedMigrationSteps = expectedMigrationSteps + 1
            End If

            Dim migratableFiles As New ArrayList(100)
            ProjectUpgrader.CollectFilesRecursive(_appPath, migratableFiles)
            'The following need to be migrated: Stylesheet, webconfig, codebehind file
            '+20 as a slight buffer  
            Dim maxValue As Integer = migratableFiles.Count * expectedMigrationSteps + 20

            ' Create a new thread object - need this so that we can display a status window
            ' that is distinct from this thread
            Dim definemigrateThread As New MigrateThread(_appPath)
            ' Create and run the threaded status dialog
            Using statusDialog As New StatusDialog("Migrate Application", maxValue, 1, 1, definemigrateThread)
                ' ShowDialog blocks until the status dialog closes, so the settings below are reloaded
                ' only after that.
                statusDialog.ShowDialog(MainForm.Instance)
            End Using

            ' ugh, this is messy...
            DesignerApplicationSettings.ReInitialize()
            DesignerApplicationSettings.Current.RegenerateAll = True            'because DesignerApplicationSettings.ReInitialize(), we should regenerate even if the application is dirty on magic2

        Catch ex As Exception

            DesignerUtilities2.ShowMessage(Wizard, "Migration Failed", _
                   "Failed to migrate application." + vbCrLf + vbCrLf + _
                   "Exception: " + ex.Message + vbCrLf + vbCrLf + _
                   "Please fix the errors and retry migration.")
        End Try

        'complete the step with a sort of dialog box.
        pCompletedCheck.Visible = True
        lblCompleted.Visible = True
        lblNextMessage.Text = "Press Next to continue."
    End Sub

End Class
End Namespace
