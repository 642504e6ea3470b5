' A wizard step that copies an application folder to a backup folder the user picks. When either
' AppDirectory or AppShortName is blank, SetDefaultAppInfo fills both from session state.
' SelectFolder offers a folder dialog that opens at the application folder's parent.
' ValidateBackupDirectory rejects folders that are blank, equal to or inside the application
' folder, or already holding it. PerformBackup copies AppDirectory into BackupDirectory. Several
' properties only expose the Friend fields under other names, so a field and its property hold the
' same value.
Option Explicit On
Option Strict On

Imports TSWizards

Imports BaseClasses.Resources

Namespace DesignerUI


Partial Friend Class BackupStep

    Inherits TSWizards.BaseStep

    ''' <summary>
    ''' These are the source folder for the backup and the application's short name. When either is
    ''' Nothing or empty, SetDefaultAppInfo replaces both from Designer.SessionState.
    ''' </summary>
    Friend AppDirectory As String = Nothing
    Friend AppShortName As String = Nothing

    ''' <summary>
    ''' Read through DoBackup, so DoBackup is True unless this field is changed.
    ''' </summary>
    Friend AllowNext2 As Boolean = True
    Friend BackupEnabled As Boolean = True
    ''' <summary>
    ''' PerformBackup reads this field, not the text box behind SelectedBackupDirectory. When it is
    ''' Nothing, PerformBackup copies nothing and shows no message.
    ''' </summary>
    Friend BackupDirectory As String
    ''' <summary>
    ''' Backing field of BackupDone. IsBackupComplete reads and writes SkipBackup instead, so the
    ''' two properties do not affect each other.
    ''' </summary>
    Friend BackupDone2 As Boolean
    Friend SkipBackup As Boolean = False

    Friend ReadOnly Property DoBackup() As Boolean
        Get
            Return AllowNext2
        End Get
    End Property

    Protected Friend Property WarnOverwriteBackupDirectory() As Boolean
        Get
            Return BackupEnabled
        End Get
        Set(ByVal Value As Boolean)
            BackupEnabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the text box on each call, so the value is whatever it holds at that moment, without
    ''' any validation.
    ''' </summary>
    Friend ReadOnly Property SelectedBackupDirectory() As String
        Get
            Return BackupDirectoryBox.Text
        End Get
    End Property

    Friend Property BackupDone() As Boolean
        Get
            Return BackupDone2
        End Get
        Set(ByVal Value As Boolean)
            BackupDone2 = Value
        End Set
    End Property

    Friend Property IsBackupComplete() As Boolean
        Get
            Return SkipBackup
        End Get
        Set(ByVal Value As Boolean)
            SkipBackup = Value
        End Set
    End Property

    ''' <summary>
    ''' Subscribing after InitializeComponent means the controls exist before any ValidateStep
    ''' notification can arrive.
    ''' </summary>
    Friend Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        AddHandler MyBase.ValidateStep, AddressOf BackupStep_ValidateStep

    End Sub

    'Control clean-up code
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer's component container, which owns the error provider, is released only on
        ' explicit disposal; the base call runs in both cases.
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents ValidationErrors As System.Windows.Forms.ErrorProvider
    Friend WithEvents CreateBackupCheck As System.Windows.Forms.CheckBox
    Friend WithEvents BackupDirectoryBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents pCompletedCheck As System.Windows.Forms.PictureBox
    Friend WithEvents CompletedLabel As System.Windows.Forms.Label
    Friend WithEvents NextMessageLabel As System.Windows.Forms.Label

#End Region

    ''' <summary>
    ''' The fallback runs only when either value is Nothing or empty. It then overwrites both values
    ''' from session state, even the one that was already set.
    ''' </summary>
    Private Sub SetDefaultAppInfo()
        ' in the migration case, we have no appinfo so use the default location
        If IsNothing(AppDirectory) OrElse AppDirectory = "" OrElse IsNothing(AppShortName) OrElse AppShortName = "" Then
            AppDirectory = CStr(Designer.SessionState.Item("AppDirectory"))
            AppShortName = CStr(Designer.SessionState.Item("AppShortName"))
        End If
    End Sub

    ''' <summary>
    ''' Returns the chosen full path, or Nothing when the dialog is cancelled (the function falls
    ''' out of the If) or throws. AppDirectory must be set and must not be a drive root, because its
    ''' parent is taken before the Try; for C:\Apps\Shop the dialog opens at C:\Apps.
    ''' </summary>
    Private Function SelectFolder() As String

        Dim initialFolder As String = IO.Directory.GetParent(AppDirectory).FullName

        ' Create the directory dialog. We use the FolderBrowserDialog.NET class instead of 
        ' the Win32 dialog, because the Win32 dialog is a lot more painful to use and it is not
        ' resizeable.
        Dim browseDB As FolderBrowserDialog = New FolderBrowserDialog

        ' Rooted at My Computer so every drive is reachable; the user cannot create a new folder
        ' from the dialog.
        browseDB.RootFolder = Environment.SpecialFolder.MyComputer
        browseDB.ShowNewFolderButton = False
        browseDB.SelectedPath = initialFolder

        ' The Win32 dialog doesn't support multi-line labels. But that's OK, because the
        ' FolderBrowserDialog.NET tends to be a little nicer about screen real estate anyway.
        browseDB.Description = "Select a folder under which you would like your application to be backed up."


        Try
            If browseDB.ShowDialog() = DialogResult.OK Then
                Dim lastFolderSep As Integer
                Dim defaultFolder As String = browseDB.SelectedPath
                ' Strip off application name
                lastFolderSep = defaultFolder.LastIndexOf("\")
                ' Saves the parent of the chosen folder as the designer's default directory.
                ' Choosing C:\Backups\Shop puts the last backslash at index 10, so C:\Backups is
                ' stored, yet the full C:\Backups\Shop is returned. A path with no backslash after
                ' index 0 is not saved.
                If lastFolderSep >= 1 Then
                    defaultFolder = defaultFolder.Substring(0, lastFolderSep)
                    Designer.DesignerSettings.Current.Defaultdirectory = defaultFolder
                End If
                Return browseDB.SelectedPath
            End If
        Catch ex As Exception
            MessageBox.Show("The following error occurred when trying to bring up the folder selection dialog: " _
                            + ex.Message, "Error selecting folder", MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Checks run in order, and the first failure shows its message and returns False. In VB,
    ''' Nothing compares equal to an empty string, so a Nothing folder gets the first message. With
    ''' AppDirectory C:\Apps\Shop and AppShortName Shop: C:\Apps\Shop\Bak fails the below-folder
    ''' check, C:\Apps fails the last check because combining gives C:\Apps\Shop, and D:\Bak passes.
    ''' </summary>
    Private Function ValidateBackupDirectory(ByVal newFolder As String) As Boolean

        If newFolder = ("") Then
            MessageBox.Show("Please select a backup folder.", "Select Folder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf newFolder = AppDirectory Then
            MessageBox.Show("Please select a backup folder that is different from your application folder.", "Select Folder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf newFolder.StartsWith(AppDirectory + "\") Then
            MessageBox.Show("Please select a backup folder that is not below your application folder.", "Select Folder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf IO.Path.Combine(newFolder, AppShortName) = AppDirectory Then
            MessageBox.Show("Your application already exists under " + newFolder + " . Please select another folder.", "Select Folder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Shows the wait cursor while copying. The Finally restores the default cursor on every exit,
    ''' including the early Exit Sub.
    ''' </summary>
    Private Sub PerformBackup()

        Wizard.Cursor = Cursors.WaitCursor

        Try
            Dim appName As String = Designer.AppInfoSettings.Current.GetOptionString("Name", Nothing, "")
            If Not (IsNothing(BackupDirectory)) Then
                ' A null or empty list from CollectReadOnlyFiles lets the copy go ahead. Any entry
                ' aborts with a message before anything is copied.
                Dim backupResults As Collections.Generic.List(Of String) = Editing.MigrationHelpers.CollectReadOnlyFiles(BackupDirectory, True, False, True, "save")
                If backupResults Is Nothing OrElse backupResults.Count = 0 Then
                    BaseClasses.Utils.FileUtils.CopyDirectory(AppDirectory, BackupDirectory, False, False)
                Else
                    Dim message As String = "Failed to backup directory " + BackupDirectory
                    Designer.DesignerUtilities2.ShowMessage(Wizard, "Backup Failed", message)
                    Exit Sub
                End If

                ' The copy above, MIGHT fail, if we fail to backup the appinfoxml.
                ' We really require a backup though. So we explicitly ask for the appinfoxml
                ' to be backed up.
                Dim appinfoPath As String = IO.Path.Combine(BackupDirectory, "appinfo.xml")
                Dim appinfoBackupPath As String = appinfoPath + ".back"
                ' Calls TryMoveFile with appinfo.xml.back and appinfo.xml in the backup folder.
                ' Any exception here is swallowed, so it never turns a finished copy into the
                ' Backup Failed message.
                Try
                    Editing.MigrationHelpers.TryMoveFile(appinfoBackupPath, appinfoPath, False, True)
                Catch ex As Exception
                    ' Move ahead here. Ignore the exception.
                End Try

            End If

        Catch ex As Exception
            ' Any other exception, from the copy or elsewhere, is shown with its message instead
            ' of propagating to the wizard.
            Dim message As String = "Failed to backup directory " + "(" + BackupDirectory + vbCrLf + vbCrLf + "Exception: " + ex.Message + vbCrLf + vbCrLf + "Please fix the errors and retry backup."
            Designer.DesignerUtilities2.ShowMessage(Wizard, "Backup Failed", message)
        Finally
            Wizard.Cursor = Cursors.Default
        End Try

    End Sub


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.Components)
        Me.CreateBackupCheck = New System.Windows.Forms.CheckBox()
        Me.BackupDirectoryBox = New System.Windows.Forms.TextBox()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.pCompletedCheck = New System.Windows.Forms.PictureBox()
        Me.CompletedLabel = New System.Windows.Forms.Label()
        Me.NextMessageLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CreateBackupCheck
        '
        Me.CreateBackupCheck.Name = "CreateBackupCheck"
        Me.CreateBackupCheck.Location = New System.Drawing.Point(8, 8)
        Me.CreateBackupCheck.Size = New System.Drawing.Size(320, 20)
        Me.CreateBackupCheck.TabIndex = 0
        Me.CreateBackupCheck.Text = "Create Backup Check"
        Me.Controls.Add(Me.CreateBackupCheck)
        '
        'BackupDirectoryBox
        '
        Me.BackupDirectoryBox.Name = "BackupDirectoryBox"
        Me.BackupDirectoryBox.Location = New System.Drawing.Point(8, 34)
        Me.BackupDirectoryBox.Size = New System.Drawing.Size(320, 20)
        Me.BackupDirectoryBox.TabIndex = 1
        Me.Controls.Add(Me.BackupDirectoryBox)
        '
        'BrowseButton
        '
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Location = New System.Drawing.Point(8, 60)
        Me.BrowseButton.Size = New System.Drawing.Size(90, 24)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = "Browse"
        Me.Controls.Add(Me.BrowseButton)
        '
        'pCompletedCheck
        '
        Me.pCompletedCheck.Name = "pCompletedCheck"
        Me.pCompletedCheck.Location = New System.Drawing.Point(8, 90)
        Me.pCompletedCheck.Size = New System.Drawing.Size(16, 16)
        Me.pCompletedCheck.TabIndex = 3
        Me.Controls.Add(Me.pCompletedCheck)
        '
        'CompletedLabel
        '
        Me.CompletedLabel.Name = "CompletedLabel"
        Me.CompletedLabel.Location = New System.Drawing.Point(8, 112)
        Me.CompletedLabel.Size = New System.Drawing.Size(320, 20)
        Me.CompletedLabel.TabIndex = 4
        Me.CompletedLabel.Text = "Completed"
        Me.Controls.Add(Me.CompletedLabel)
        '
        'NextMessageLabel
        '
        Me.NextMessageLabel.Name = "NextMessageLabel"
        Me.NextMessageLabel.Location = New System.Drawing.Point(8, 138)
        Me.NextMessageLabel.Size = New System.Drawing.Size(320, 20)
        Me.NextMessageLabel.TabIndex = 5
        Me.NextMessageLabel.Text = "Next Message"
        Me.Controls.Add(Me.NextMessageLabel)
        '
        'BackupStep
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 172)
        Me.Name = "BackupStep"
        Me.ResumeLayout(False)
    End Sub
End Class ' Class BackupStep

End Namespace
