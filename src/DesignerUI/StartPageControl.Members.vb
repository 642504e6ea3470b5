Imports System.IO
Imports GalvaVik.Designer

Namespace DesignerUI
Partial Friend Class StartPageControl

    ''' <summary>Shows the edition in use above the trial choices; empty without a licence.</summary>
    Private Sub InitTitle()
        _editionLabel.Text = EditionManager.GetEdition()
    End Sub

    ''' <summary>
    ''' Fills the five recent-application links from the designer's recent list, each showing the
    ''' application folder's name; LinkTargets maps that text back to the folder. Links left over
    ''' are hidden.
    ''' </summary>
    Private Sub InitRecentApps()
        Dim links As LinkLabel() = {_recentApp1Link, _recentApp2Link, _recentApp3Link, _recentApp4Link, _recentApp5Link}
        Dim apps As ArrayList = DesignerCache.CachedProjectMRUList
        LinkTargets.Clear()
        For i As Integer = 0 To links.Length - 1
            If Not IsNothing(apps) AndAlso i < apps.Count Then
                Dim appPath As String = CStr(apps(i))
                links(i).Text = Path.GetFileName(appPath.TrimEnd(Path.DirectorySeparatorChar, "/"c))
                LinkTargets(links(i).Text) = appPath
                links(i).Visible = True
            Else
                links(i).Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' The page's browser fills its panel and opens the offline start page of Help; the vendor's
    ''' page is shown only by the registration of a licensed trial (RegisterIsxEditorTrial).
    ''' </summary>
    Private Sub InitBrowser()
        _browser = New System.Windows.Forms.WebBrowser()
        _browser.Dock = DockStyle.Fill
        AddHandler _browser.DocumentCompleted, AddressOf HandleDocumentCompleted
        _browserPanel.Controls.Add(_browser)
        _browser.Navigate(getRegistrationOfflineUrl())
    End Sub

    ''' <summary>Brings the page up to date: the edition title and recent-application links are read again.</summary>
    Friend Sub FlushDirtyBit()
        InitTitle()
        InitRecentApps()
        ' New Application and the recent links are File > New > Application and File > Open
        ' Application, and work only when those do (not in the no-licence state).
        _newApplicationButton.Enabled = Main.MainForm.Instance.miFile_New_Application.Enabled
        For Each link As LinkLabel In New LinkLabel() {_recentApp1Link, _recentApp2Link, _recentApp3Link, _recentApp4Link, _recentApp5Link}
            link.Enabled = Main.MainForm.Instance.miFile_OpenApplication.Enabled
        Next
    End Sub

    Private Sub btnNewApplication_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Main.MainForm.Instance.StartAppWizard(True, AppWizard.EditMode.NewApplication, AppWizard.ApplicationIntroStepName, False)
    End Sub

    Private Sub lblRecent1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim dbPath As String = CStr(LinkTargets(_recentApp1Link.Text))
        ApplicationFolderHelper.OpenApplication(dbPath, False)
    End Sub

    Private Sub lblRecent2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim dbPath As String = CStr(LinkTargets(_recentApp2Link.Text))
        ApplicationFolderHelper.OpenApplication(dbPath, False)
    End Sub

End Class
End Namespace
