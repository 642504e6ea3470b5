Imports System.IO
Imports System.Windows.Forms
Imports BaseClasses.Configuration
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI.Main

''' <summary>The Start tab's jobs, with the main window open as the program starts it.</summary>
Public Class JobsStartPageTests

    ' The recent link shows the application opened last at once, with the Start tab still in front as
    ' the Application Wizard leaves it, and leads to its folder; the next lists the one
    ' opened before, as File > Recent Applications does.
    <Fact>
    Public Sub RecentLinkNamesTheApplicationJustOpened()
        Dim app As String = Path.Combine(Path.GetTempPath(), "gvsp_" & Guid.NewGuid().ToString("N").Substring(0, 10))
        Dim before As String = app & "_before"
        Dim lastOpened As String = DesignerSettings.Current.LastOpenApplication
        For Each folder As String In New String() {before, app}
            Directory.CreateDirectory(Path.Combine(folder, "Bin"))
            File.WriteAllText(Path.Combine(folder, "Web.config"), "<configuration><appSettings /></configuration>")
            File.WriteAllText(Path.Combine(folder, "AppInfo.xml"), "<AppInfo><Name>Shop</Name><FrameworkVersion>2.0</FrameworkVersion><Theme>Kilimanjaro</Theme></AppInfo>")
        Next
        Try
            Using form As New MainForm(New String() {})
                form.Show()
                Application.DoEvents()
                ' Opened as File > New > Application opens the application it has made.
                Assert.True(DesignerUI.FileMenuHandler.OpenApplication(before, False, False, False, False))
                Assert.Equal(Path.GetFileName(before), form.objMainTabControl.startPage._recentApp1Link.Text)
                Assert.True(DesignerUI.FileMenuHandler.OpenApplication(app, True, False, False, False))
                form.objMainTabControl.tabctrlTabs.SelectedTab = form.objMainTabControl.tabpageApplication
                form.objMainTabControl.tabctrlTabs.SelectedTab = form.objMainTabControl.tabpageStartPage
                Dim page As DesignerUI.StartPageControl = form.objMainTabControl.startPage
                Assert.Equal(Path.GetFileName(app), page._recentApp1Link.Text)
                Assert.Equal(app, CStr(page.LinkTargets(page._recentApp1Link.Text)))
                Assert.Equal(Path.GetFileName(before), page._recentApp2Link.Text)
                Assert.Equal("&2 " & before, form.miFile_RecentApplications.MenuItems(1).Text)
            End Using
        Finally
            DesignerSettings.Current.LastOpenApplication = lastOpened
            SessionState.Remove("AppDirectory")
            Directory.Delete(app, True)
            Directory.Delete(before, True)
        End Try
    End Sub

End Class
