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

    ' The items that need an application (Tools > Configure Email Server Connection, the virtual
    ' keys, Build > Performance Tuning and Troubleshooting Wizard, the Run drop-down's Application
    ' and Troubleshooting Wizard) cannot be started with none open: not in the no-licence state
    ' the window opens in, nor behind the licence once File > Close Application has closed it.
    <Fact>
    Public Sub ItemsThatNeedAnApplicationCannotBeStartedWithNoneOpen()
        Using form As New MainForm(New String() {})
            form.Show()
            Application.DoEvents()
            Dim enabled As Func(Of Boolean()) = Function() New Boolean() {form.miTools_EmailServerSetup.Enabled, form.miDatabase_New_VirtualPrimaryKey.Enabled, form.miDatabase_New_VirtualForeignKey.Enabled,
                form.miBuild_RunTuningDialog.Enabled, form.miBuild_RunTroubleShootingWizard.Enabled, form.miRun_Application2.Enabled, form.miRun_RuntTroubleShootingWizard2.Enabled}
            Assert.DoesNotContain(True, enabled())
            GalvaVik.DesignerUI.ContextManager.SetOpenApplication(True)
            Assert.DoesNotContain(False, enabled())
            form.miFile_CloseApplication.PerformClick()
            Assert.DoesNotContain(True, enabled())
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

    ' A window disposed after a later start failed (Instance is then the failed window) disposes its
    ' own code resolver, not the failed window's; one that has no resolver disposes as well.
    <Fact>
    Public Sub ADisposedWindowDisposesItsOwnResolverOnly()
        Dim disposed As New List(Of Object)
        Dim first As New MainForm(New String() {})
        AddHandler first.DotNetProjectResolver.Disposed, Sub(sender, e) disposed.Add(sender)
        Assert.ThrowsAny(Of Exception)(Function() New MainForm(New String() {}))
        Assert.NotSame(first, MainForm.Instance)
        first.Dispose()
        Assert.Same(first.DotNetProjectResolver, Assert.Single(disposed))
        Dim noResolver As New MainForm(New String() {})
        noResolver.DotNetProjectResolver = Nothing
        noResolver.Dispose()
    End Sub

    ' The permission check passes on this machine, so the start finds no incompatible system; the
    ' environment check's warnings (no IIS here) are only shown, and closed here.
    <Fact>
    Public Sub AHealthySystemIsNotFoundIncompatible()
        Using timer As New Timer()
            timer.Interval = 100
            AddHandler timer.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            Assert.False(MainForm.IncompatibleOperatingSystemFound())
        End Using
    End Sub

End Class
