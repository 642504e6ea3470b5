Imports GalvaVik.Designer

Namespace DesignerUI
Partial Friend Class ApplicationFolderHelper

    ''' <summary>
    ''' File > Open Application: the user picks the application's folder, then it is opened.
    ''' </summary>
    Friend Shared Sub OpenApplication()
        If Not CanOpenApplication() Then
            Return
        End If
        _folderDialogActive = True
        Dim applicationPath As String
        Try
            applicationPath = SelectApplicationFolder()
        Finally
            _folderDialogActive = False
        End Try
        If Not IsNothing(applicationPath) Then
            OpenApplication(applicationPath, True)
        End If
    End Sub

    ''' <summary>
    ''' Checks that the folder holds an application, saves the open one, migrates an older one
    ''' (the migration wizard), then opens the folder on a worker thread with the designer locked.
    ''' The worker reports to OpenApplicationCompleted through MainForm.EndOpenApplication.
    ''' </summary>
    Friend Shared Sub OpenApplication(ByVal applicationPath As String, ByVal usedFolderSelectionDialog As Boolean)
        If IsNothing(applicationPath) OrElse applicationPath.Trim() = "" Then
            Return
        End If
        Dim isOlderApplication As Boolean
        Try
            ApplicationImporter.ValidateFolder(applicationPath)
            isOlderApplication = DesignerContext.ReadApplicationVersion(applicationPath) < New Version(SharedUtils.GetVersionMajorMinorBuild())
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Open Application", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End Try
        If Not FileMenuHandler.Save() Then
            Return
        End If
        ' An application older than the designer opens through the migration wizard, which brings
        ' it to the designer's version. Cancelled, it is left half migrated and not open. Its steps
        ' back up, upgrade and record the session's application: the one being opened is made it.
        If isOlderApplication Then
            DesignerContext.OpenApplicationDirectory(applicationPath, Nothing)
            Using migrationDialog As New MigrationWizardDialog(applicationPath)
                If migrationDialog.ShowDialog(Main.MainForm.Instance) <> DialogResult.OK Then
                    DesignerContext.ResetSessionState()
                    ContextManager.SetNoOpenApplication()
                    Return
                End If
            End Using
        End If
        ContextManager.LockDesignerUI()
        Dim opener As New OpenApplicationThread(applicationPath, Nothing, True, True, True, usedFolderSelectionDialog)
        opener.StartWorker()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread once the worker has opened (or failed to open) the application.
    ''' </summary>
    Friend Shared Sub OpenApplicationCompleted(ByVal success As Boolean, ByVal openApplicationEx As Exception, ByVal enableMenus As Boolean, ByVal openApplicationTab As Boolean, ByVal clearAppWizard As Boolean, ByVal usedFolderSelectionDialog As Boolean)
        Dim frmMain As Main.MainForm = Main.MainForm.Instance
        ContextManager.UnLockDesignerUI()
        If success Then
            If clearAppWizard Then
                frmMain.ClearAppWizard()
            End If
            ContextManager.SetOpenApplication(enableMenus)
            ContextManager.SetTitle()
            frmMain.HandleRefreshTree()
            ' The explorer that closing (SetNoOpenApplication) hid, when View > Application Explorer is on.
            ContextManager.ShowMainTreeView(True)
            If openApplicationTab Then
                ContextManager.SetApplicationTabSelected()
            End If
        Else
            Dim message As String = "The application could not be opened."
            If Not IsNothing(openApplicationEx) Then
                message &= "  " & openApplicationEx.Message
            End If
            MessageBox.Show(message, "Open Application", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' The folder that failed is no longer the session's application, as after Close.
            DesignerContext.ResetSessionState()
            ContextManager.SetNoOpenApplication()
        End If
    End Sub

    ''' <summary>
    ''' An application can be opened unless the folder dialog is already up or the designer is
    ''' locked by running work.
    ''' </summary>
    Friend Shared Function CanOpenApplication() As Boolean
        Return Not _folderDialogActive AndAlso Not ContextManager.IsUILocked
    End Function

    ''' <summary>
    ''' An item of File > Recent Applications: "&amp;n path", opening the folder when clicked.
    ''' </summary>
    Friend Shared Function NewRecentApplicationMenuItem(ByVal number As Integer, ByVal applicationPath As String) As Genghis.Windows.Forms.CoolMenuItem
        Dim item As New Genghis.Windows.Forms.CoolMenuItem("&" & number & " " & applicationPath)
        AddHandler item.Click, AddressOf RecentApplicationMenuItem_Click
        Return item
    End Function

    Friend Shared Function IsApplicationLoaded() As Boolean
        Return SharedUtils.GetApplicationDirectory() <> ""
    End Function

End Class
End Namespace
