' The backup step of the migration wizard offers to copy the application folder into a separate
' backup folder before migration continues. The step reads the application path and short name
' from the designer session state. It proposes a default folder next to the application and lets
' the user browse for another, rejecting any folder that is the application folder, inside it, or
' its parent. When the wizard validates the step, it creates the target subfolder, optionally
' overwrites an existing copy, and copies the application there. A one-shot flag makes later
' validations pass straight through; the flag is re-armed whenever validation fails.
Imports BaseClasses.Utils
Imports GalvaVik.Designer

Imports TSWizards

Namespace DesignerUI
	 Partial Public Class MWBackupStep

#Region "Constructors, Initialization, and Dispose"
		''' <summary>
		''' Default Constructor
		''' </summary>
		Public Sub New()
			MyBase.New()

			' This call is required by the Windows Form Designer.
			InitializeComponent()
		End Sub
#End Region

#Region "Private Data Members"
        ''' <summary>
        ''' Application folder and short name, loaded lazily from the session state by SetAppPath;
        ''' the browse dialog and every folder check depend on them.
        ''' </summary>
        Private _appPath As String = Nothing
        Private _appName As String = Nothing
        ''' <summary>
        ''' Records the checkbox state taken at validation time; it decides whether PerformBackup
        ''' runs.
        ''' </summary>
        Private _doBackup As Boolean = True
        ''' <summary>
        ''' One-shot guard: validation clears it before any work and restores it only on failure, so
        ''' a successful backup is never repeated when the step is validated again.
        ''' </summary>
        Private _ShouldBackup As Boolean = True
        ''' <summary>
        ''' Holds the chosen folder at first, then is replaced by that folder joined with the
        ''' application name, which is the actual copy target.
        ''' </summary>
        Private _backupDirectory As String
        Private _VisitedOnce As Boolean
        ''' <summary>
        ''' Set at the start of every validation, even one that fails; from then on OnShowStep locks
        ''' the controls instead of recomputing a default folder.
        ''' </summary>
        Private _ValidatedOnce As Boolean = False

#End Region


#Region "Public Properties"
        Public ReadOnly Property DoBackup() As Boolean
            Get
                Return _doBackup
            End Get
        End Property

        ''' <summary>
        ''' The guard can also be set from elsewhere in the assembly, for example to re-arm or
        ''' suppress the backup.
        ''' </summary>
        Protected Friend Property ShouldBackup() As Boolean
            Get
                Return _ShouldBackup
            End Get

            Set(ByVal Value As Boolean)
                _ShouldBackup = value
            End Set
        End Property

        Public ReadOnly Property BackupDirectory() As String
            Get
                Return _backupDirectory
            End Get
        End Property

        Public Property VisitedOnce() As Boolean
            Get
                Return _VisitedOnce
            End Get
            Set(ByVal Value As Boolean)
                _VisitedOnce = Value
            End Set
        End Property

        Public Property ValidatedOnce() As Boolean
            Get
                Return _ValidatedOnce
            End Get
            Set(ByVal Value As Boolean)
                _ValidatedOnce = Value
            End Set
        End Property


#End Region

#Region "Event handlers"

        ''' <summary>
        ''' Currently we are only trying to select the most appropriate modeler
        ''' </summary>
        Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
            ' Focus goes to the checkbox so the user can toggle the backup from the keyboard
            ' straight away.
            cbxCreateBackup.Focus()
            cbxCreateBackup.Select()
            ' Before the first validation, a fresh default folder is proposed. After it, the
            ' controls are disabled because a backup has already been made or skipped.
            If Not ValidatedOnce Then
                InitializeDefaultBackupDir()
            Else
                cbxCreateBackup.Enabled = False
                btnBrowse.Enabled = False
                tbxBackupDirectory.Enabled = False

            End If

            VisitedOnce = True
            ' Other handlers test IsInitialized and call OnShowStep(Nothing) themselves when the
            ' step was never shown, so the application path is loaded before they use it.
            IsInitialized = True
            MyBase.OnShowStep(e)
        End Sub

        Private Sub SetAppPath()
            ' Reloads both values whenever either is missing, so a partly filled pair never stays
            ' in use.
            If _appPath Is Nothing OrElse _appPath = "" OrElse _appName Is Nothing OrElse _appName = "" Then
                _appPath = CType(Designer.SessionState.Item("AppDirectory"), String)
                _appName = CType(Designer.SessionState.Item("AppShortName"), String)
            End If
        End Sub

        Private Function InitializeDefaultBackupDir() As String
            Dim suffix As Integer = 1
            SetAppPath()
            ' Example: for the application path C:\Apps\Shop, the name tried first is C:\Apps\Shop
            ' Backup; if that exists, the loop tries C:\Apps\Shop Backup2, then Backup3, and so
            ' on. No name ending in 1 is ever produced.
            Dim defaultBackupDir As String = _appPath & " Backup"
            ' The check only looks at existence, so the result is the first suffix that is not on
            ' disk when the step is shown.
            While System.IO.Directory.Exists(defaultBackupDir)
                suffix += 1
                defaultBackupDir = _appPath & " Backup" & suffix.ToString
            End While
            tbxBackupDirectory.Text = defaultBackupDir
        End Function

        Private Sub cbxCreateBackup_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxCreateBackup.CheckedChanged
            If cbxCreateBackup.Checked Then
                tbxBackupDirectory.Enabled = True
                btnBrowse.Enabled = True
                ' Re-checking the box recomputes the default and replaces any folder picked
                ' earlier.
                InitializeDefaultBackupDir()
                lblNextMessage.Text = "Press Next to create a backup copy of your application."
            Else
                ' Clearing the text means validation would reject it as empty if the box were
                ' later re-checked without browsing.
                tbxBackupDirectory.Text = ""
                tbxBackupDirectory.Enabled = False
                btnBrowse.Enabled = False
                lblNextMessage.Text = "Press Next to continue."
            End If
            ' Once the backup has run, the message stays on the plain continue text, whichever way
            ' the box is set.
            If Not _ShouldBackup Then
                lblNextMessage.Text = "Press Next to continue."
            End If
        End Sub

        Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
            ' Initilize variables
            Dim gotFolder As Boolean = False
            Dim pickedFolder As String = Nothing
            ' Browsing needs the application path as the dialog's starting folder, so the step is
            ' initialized first if it never received OnShowStep.
            If Not IsInitialized Then
                OnShowStep(Nothing)
            End If

            ' The dialog reopens after each rejected choice. It stops when a valid folder is
            ' chosen or when GetBackupDirectory returns Nothing after a cancel or an error.
            While Not gotFolder
                pickedFolder = GetBackupDirectory()

                If Not IsNothing(pickedFolder) Then
                    gotFolder = ValidateBackupDirectory(pickedFolder)
                Else
                    ' Nothing means cancel or failure, so the loop ends and the text box keeps its
                    ' old value.
                    gotFolder = True
                End If
                ' If the folder is valid then set the backup folder text box
                If gotFolder AndAlso Not IsNothing(pickedFolder) Then
                    tbxBackupDirectory.Text = pickedFolder
                End If
            End While

        End Sub

        Private Function GetBackupDirectory() As String
            Dim startFolder As String
            Dim selectedFolder As String = Nothing
            ' The dialog opens at the folder that contains the application, because a backup
            ' inside the application folder is rejected.
            startFolder = System.IO.Directory.GetParent(_appPath).FullName
            Dim fd As FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()

            fd.RootFolder = System.Environment.SpecialFolder.MyComputer
            fd.ShowNewFolderButton = False

            fd.SelectedPath = startFolder
            fd.Description = "Select a folder under which you would like your application to be backed up."
            Try
                If fd.ShowDialog = DialogResult.OK Then
                    Dim tempPath As String = fd.SelectedPath
                    ' Example: for the selection D:\Backups\Shop, the text before the last
                    ' backslash is D:\Backups, which becomes the designer's default directory. A
                    ' path whose only backslash is at index 0, or that has none, is not stored.
                    Dim lastCurrentDirectory As Integer = tempPath.LastIndexOf("\")
                    If lastCurrentDirectory >= 1 Then
                        tempPath = tempPath.Substring(0, lastCurrentDirectory)
                        DesignerSettings.Current.Defaultdirectory = tempPath
                    End If

                    selectedFolder = fd.SelectedPath
                Else
                    ' On cancel, selectedFolder is still Nothing, so callers treat it like a
                    ' failure.
                    Return selectedFolder
                End If
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show("The following error occurred when trying to bring up the folder selection dialog: " + ex.Message, "Error selecting folder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' A dialog error is shown to the user and reported as Nothing, so the browse loop
                ' ends quietly.
                Return Nothing
            Finally
                ' Runs on every path, including the early returns inside the Try.
                fd.Dispose()
            End Try

            Return selectedFolder
        End Function

        ''' <summary>
        ''' Shows a message for each rule a folder breaks and returns False, or returns True when
        ''' all rules pass. The rules are: not empty, not equal to the application path, not below
        ''' it (the added backslash keeps C:\Apps\Shop2 valid for C:\Apps\Shop), and not its parent.
        ''' For example, D:\Apps joined with Shop equals D:\Apps\Shop. All comparisons are plain
        ''' string comparisons, with no path normalisation.
        ''' </summary>
        Private Function ValidateBackupDirectory(ByVal backupDir As String) As Boolean
            ' Check that the directory is valid
            If backupDir = "" Then
                System.Windows.Forms.MessageBox.Show("Please select a backup folder.", "Select Folder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            ElseIf backupDir = _appPath Then
                System.Windows.Forms.MessageBox.Show("Please select a backup folder that is different from your application folder.", "Select Folder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False

            ElseIf backupDir.StartsWith(_appPath + "\") Then
                System.Windows.Forms.MessageBox.Show("Please select a backup folder that is not below your application folder.", "Select Folder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False

            ElseIf(System.IO.Path.Combine(backupDir, _appName) = _appPath) Then
                System.Windows.Forms.MessageBox.Show("Your application already exists under " + backupDir + " . Please select another folder.", "Select Folder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            ' Now the directory is valid
            Return True

        End Function

        ''' <summary>
        ''' Runs when the wizard validates this step. Setting e.Cancel keeps the user on the step,
        ''' and every cancelling path also re-arms _ShouldBackup so the next attempt does the work
        ''' again.
        ''' </summary>
        Private Sub MWBackupStep_ValidateStep(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.ValidateStep
            Dim validBackupDirectory As Boolean = True
            ' Validate ensuring BackupDirectory is not empty and create BackupDirectory if needed
            If Not IsInitialized Then
                OnShowStep(Nothing)
            End If

            ' Flagged before any check, so a failed attempt also counts as validated.
            ValidatedOnce = True


            ' The backup already ran or was skipped, so moving through the wizard again does not
            ' copy again.
            If Not _ShouldBackup Then
                Return
            End If
            ' Cleared first so that only the failure paths below need to set it back.
            _ShouldBackup = False
            _doBackup = cbxCreateBackup.Checked
            If _doBackup Then
                ' The folder is rechecked here because the text box can be typed into directly,
                ' bypassing the browse loop.
                If Not ValidateBackupDirectory(tbxBackupDirectory.Text) Then
                    e.Cancel = True
                    _ShouldBackup = True
                    Return
                End If
                _backupDirectory = tbxBackupDirectory.Text
                'Create backup directory if backup in newValue If changes

                If Not System.IO.Directory.Exists(_backupDirectory) Then
                    'Try to create the Backup Folder
                    Try
                        ' Creates the chosen parent folder. A failure is recorded but the checks
                        ' below still run, and the step is cancelled after them.
                        System.IO.Directory.CreateDirectory(_backupDirectory)
                    Catch ex As Exception

                        Dim errMessage As String
                        errMessage = "Unable to create folder " & tbxBackupDirectory.Text & ". " & ex.Message & vbCrLf & vbCrLf & "Please select another backup folder."
                        System.Windows.Forms.MessageBox.Show(errMessage, "Folder Creation Failed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        validBackupDirectory = False
                    End Try
                End If

                'Check that the folder does not exist

                Dim destinationFolder As String = System.IO.Path.Combine(_backupDirectory, _appName)

                ' Example: for the folder D:\Backups and the application name Shop, the copy goes
                ' to D:\Backups\Shop. If that folder exists, the user must agree to delete it
                ' recursively, and declining cancels the step.
                If System.IO.Directory.Exists(destinationFolder) Then
                    Dim sErrMes As String
                    sErrMes = "A subfolder named " & _appName & " already exists under " & _backupDirectory & ". Do you want to overwrite it?"
                    If System.Windows.Forms.MessageBox.Show(sErrMes, "Folder Exists", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                        Try
                            ' If the user wants to delete a directory we try out best to do that already
                            System.IO.Directory.Delete(destinationFolder, True)
                        Catch ex As Exception
                            Dim errMessage As String
                            errMessage = "Unable to delete folder " & destinationFolder & ". " & ex.Message & vbCrLf & vbCrLf & "Please select another backup folder."
                            System.Windows.Forms.MessageBox.Show(errMessage, "Folder Deletion Failed", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            validBackupDirectory = False

                        End Try
                    Else
                        validBackupDirectory = False
                    End If

                End If
                ' From here on _backupDirectory is the destination subfolder, not the folder the
                ' user chose.
                _backupDirectory = destinationFolder
            End If


            ' Any failure above keeps the wizard on this step and leaves the user free to pick
            ' another folder.
            If Not validBackupDirectory Then
                e.Cancel = True
                _ShouldBackup = True
                Return
            End If

            ' Perform the BackupDirectory
            If _doBackup Then
                PerformBackup()
            End If
            ' The completed indicators appear even when the box was unchecked and nothing was
            ' copied.
            pCompletedCheck.Visible = True
            lblCompleted.Visible = True

            lblNextMessage.Text = "Press Next to continue."
        End Sub

        ''' <summary>
        ''' Copies the whole application folder into the destination subfolder under a wait cursor.
        ''' Errors are shown in a message and not rethrown, so the step still completes after a
        ''' failed copy.
        ''' </summary>
        Private Sub PerformBackup()
            Wizard.Cursor = Cursors.WaitCursor

            Try
                Dim appName As String = AppInfoSettings.GetApplicationSettings(_appPath).Name

                If Not IsNothing(_backupDirectory) Then
                    ' The copy is skipped when no destination was set, which happens only when the
                    ' backup box was unchecked during validation.
                    BaseClasses.Utils.FileUtils.CopyDirectory(_appPath, _backupDirectory, False, False)
                End If

            Catch ex As Exception
                ' Show exception
                DesignerUtilities2.ShowMessage(Wizard, "Backup Failed", "Failed to backup directory (" & _backupDirectory & vbCrLf & vbCrLf & "Exception: " & ex.Message & vbCrLf & vbCrLf & "Please fix the errors and retry backup.")
            Finally
                ' The cursor is restored on success and on failure alike.
                Wizard.Cursor = Cursors.Default
            End Try
        End Sub

#End Region

    End Class

End Namespace
