Imports GalvaVik.Designer

Namespace DesignerUI

    ''' <summary>
    ''' The File menu's work: saving the open page, opening an application and the Recent
    ''' Applications list.
    ''' </summary>
    Friend NotInheritable Class FileMenuHandler

        ''' <summary>The most applications the Recent Applications menu lists.</summary>
        Private Const MaxRecentApplications As Integer = 5

        ' Most recent first; seeded with the application the designer last opened. The Start tab
        ' lists them too (DesignerContext.GetMruList).
        Friend Shared _recentApplications As ArrayList

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Writes the open page's unsaved changes (layout, code-behind, controls code and
        ''' component definition) to its files, then disables Save. True when there was nothing to
        ''' save or the save went through; False when it failed, and the caller then stops.
        ''' </summary>
        Friend Shared Function Save() As Boolean
            If ContextManager.SaveContext = ContextManager.SaveState.Disabled Then
                Return True
            End If
            Dim frmMain As Main.MainForm = Main.MainForm.Instance
            Try
                WorkAreaManager.SaveSourceFile()
                If Not IsNothing(frmMain.CurrentPageBuilderPanel) AndAlso frmMain.CurrentPageBuilderPanel.ItemIsDirty Then
                    frmMain.CurrentPageBuilderPanel.SaveSyntaxBoxContents()
                End If
                If Not IsNothing(frmMain.objWebBrowserControl) AndAlso Not IsNothing(frmMain.objWebBrowserControl.Editor) Then
                    If Not frmMain.objWebBrowserControl.Editor.Save(False) Then
                        Return False
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show("Unable to save the changes. " & ex.Message, "Save", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End Try
            ContextManager.SaveContext = ContextManager.SaveState.Disabled
            Return True
        End Function

        ''' <summary>
        ''' Opens the application in applicationDirectory on the calling thread (the Application
        ''' Wizard opens the application it has just created this way) and hands the result to
        ''' the main window as the opening thread does.
        ''' </summary>
        Friend Shared Function OpenApplication(ByVal applicationDirectory As String, ByVal enableMenus As Boolean, ByVal openApplicationTab As Boolean, ByVal clearAppWizard As Boolean, ByVal usedFolderSelectionDialog As Boolean) As Boolean
            Dim success As Boolean = False
            Dim openException As Exception = Nothing
            Try
                success = ApplicationFunctions.OpenApplicationByDirectory(applicationDirectory, Nothing)
            Catch ex As Exception
                openException = ex
            End Try
            Main.MainForm.Instance.EndOpenApplication(success, openException, enableMenus, openApplicationTab, clearAppWizard, usedFolderSelectionDialog)
            Return success
        End Function

        ''' <summary>
        ''' Puts the open application at the top of File > Recent Applications and rebuilds the
        ''' submenu: "&amp;1 C:\Apps\Shop" and so on, each opening its folder when clicked.
        ''' </summary>
        Friend Shared Sub UpdateRecentApplications()
            If IsNothing(_recentApplications) Then
                _recentApplications = New ArrayList()
                AddRecentApplication(DesignerSettings.Current.LastOpenApplication)
            End If
            AddRecentApplication(SharedUtils.GetApplicationDirectory())

            Dim recentMenu As MenuItem = Main.MainForm.Instance.miFile_RecentApplications
            recentMenu.MenuItems.Clear()
            For i As Integer = 0 To _recentApplications.Count - 1
                recentMenu.MenuItems.Add(ApplicationFolderHelper.NewRecentApplicationMenuItem(i + 1, CStr(_recentApplications(i))))
            Next
            recentMenu.Enabled = _recentApplications.Count > 0
        End Sub

        Private Shared Sub AddRecentApplication(ByVal applicationDirectory As String)
            If IsNothing(applicationDirectory) OrElse applicationDirectory.Trim() = "" Then
                Return
            End If
            For i As Integer = _recentApplications.Count - 1 To 0 Step -1
                If String.Equals(CStr(_recentApplications(i)), applicationDirectory, StringComparison.OrdinalIgnoreCase) Then
                    _recentApplications.RemoveAt(i)
                End If
            Next
            _recentApplications.Insert(0, applicationDirectory)
            If _recentApplications.Count > MaxRecentApplications Then
                _recentApplications.RemoveRange(MaxRecentApplications, _recentApplications.Count - MaxRecentApplications)
            End If
        End Sub

    End Class

End Namespace
