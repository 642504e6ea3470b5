Imports System.IO
Imports System.Windows.Forms
Imports BaseClasses.Configuration
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI.Main

''' <summary>The Start tab's jobs, with the main window open as the program starts it.</summary>
Public Class JobsStartPageTests

    ' Back on the Start tab, the recent link shows the application opened last and leads to its folder.
    <Fact>
    Public Sub RecentLinkNamesTheApplicationJustOpened()
        Dim app As String = Path.Combine(Path.GetTempPath(), "gvsp_" & Guid.NewGuid().ToString("N").Substring(0, 10))
        Dim lastOpened As String = DesignerSettings.Current.LastOpenApplication
        Directory.CreateDirectory(Path.Combine(app, "Bin"))
        File.WriteAllText(Path.Combine(app, "Web.config"), "<configuration><appSettings /></configuration>")
        File.WriteAllText(Path.Combine(app, "AppInfo.xml"), "<AppInfo><Name>Shop</Name><FrameworkVersion>2.0</FrameworkVersion><Theme>Kilimanjaro</Theme></AppInfo>")
        Try
            Using form As New MainForm(New String() {})
                form.Show()
                Application.DoEvents()
                Assert.True(DesignerContext.OpenApplicationDirectory(app, Nothing))
                form.objMainTabControl.tabctrlTabs.SelectedTab = form.objMainTabControl.tabpageApplication
                form.objMainTabControl.tabctrlTabs.SelectedTab = form.objMainTabControl.tabpageStartPage
                Dim page As DesignerUI.StartPageControl = form.objMainTabControl.startPage
                Assert.Equal(Path.GetFileName(app), page._recentApp1Link.Text)
                Assert.Equal(app, CStr(page.LinkTargets(page._recentApp1Link.Text)))
            End Using
        Finally
            DesignerSettings.Current.LastOpenApplication = lastOpened
            SessionState.Remove("AppDirectory")
            Directory.Delete(app, True)
        End Try
    End Sub

End Class
