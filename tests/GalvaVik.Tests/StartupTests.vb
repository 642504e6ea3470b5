Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI.Main

' The program's start: the main window as Main creates it. Needs a display (xvfb-run) and the .NET registry key of .ci/mono-registry.
Public Class StartupTests

    ' Xvfb has no window manager, so no activation comes: the licence check runs once the window is shown.
    <Fact>
    Public Sub MainWindowOpensInItsNoLicenceStateWithOnlyExitAndActivateLeft()
        Using form As New MainForm(New String() {})
            form.Show()
            Application.DoEvents()
            Assert.Same(form, MainForm.Instance)
            Assert.NotEmpty(form.Menu.MenuItems)
            Assert.False(form.miFile_New.Enabled)
            Assert.False(form.miFile_New_Application.Enabled)
            Assert.False(form.miFile_OpenApplication.Enabled)
            Assert.True(form.miFile_Exit.Enabled)
            Assert.True(form.miHelp_Activate.Enabled)
            ' The Start tab's page offers New Application only as File > New > Application does.
            Assert.Contains(form.objMainTabControl.startPage, form.objMainTabControl.tabpageStartPage.Controls.Cast(Of Control)())
            Assert.False(form.objMainTabControl.startPage._newApplicationButton.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub NoFeatureIsAvailableWithoutALicence()
        Designer.Licensing.LicenseManager.RefreshLicense()
        For Each feature As EditionManager.Features In [Enum].GetValues(GetType(EditionManager.Features))
            Assert.False(EditionManager.IsFeatureAvailable(feature), feature.ToString())
        Next
    End Sub

    ' Closing the window keeps its place and size in Designer.config; the next window opens there.
    <Fact>
    Public Sub ClosedWindowOpensAgainWhereItWas()
        Try
            Using form As New MainForm(New String() {})
                form.Show()
                Application.DoEvents()
                form.Bounds = New Drawing.Rectangle(33, 44, 900, 700)
                form.Close()
            End Using
            Using form As New MainForm(New String() {})
                form.Show()
                Application.DoEvents()
                Assert.Equal(New Drawing.Rectangle(33, 44, 900, 700), form.Bounds)
            End Using
        Finally
            DesignerSettings.Current.WindowLocationX = ""
            DesignerSettings.Current.WindowLocationY = ""
            DesignerSettings.Current.WindowWidth = ""
            DesignerSettings.Current.WindowHeight = ""
        End Try
    End Sub

End Class
