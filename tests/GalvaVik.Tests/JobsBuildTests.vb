Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main

''' <summary>
''' The Build menu's jobs on a small open C# application (.NET 2.0) in a folder of its own: build,
''' stored procedures, cancel, the URLs Run and the troubleshooting wizard open, the option
''' toggles, read-only files and the ASP.NET registration dialog. No browser, IIS or aspnet_regiis
''' is here: the tests stop where the designer hands over to them.
''' </summary>
Public Class JobsBuildTests
    Implements IDisposable

    Private ReadOnly _app As String = Path.Combine(Path.GetTempPath(), "gvbuild_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _messages As New List(Of String)
    Private ReadOnly _runUsingIIS As Boolean = DesignerSettings.Current.RunUsingIIS
    Private ReadOnly _generateOnRun As Boolean = DesignerSettings.Current.GenerateOnRun

    Public Sub New()
        Directory.CreateDirectory(_app)
        File.WriteAllText(Path.Combine(_app, "AppInfo.xml"), "<AppInfo><FrameworkVersion>2.0</FrameworkVersion><CodeLanguage>C#</CodeLanguage></AppInfo>")
        File.WriteAllText(Path.Combine(_app, "Web.config"), "<configuration><appSettings /></configuration>")
        SessionState.Item("AppDirectory") = _app
        SessionState.Item("AppShortName") = "Shop"
        SessionState.Item("AppVirtualDirectory") = "ShopVD"
        AddHandler MessageHub.Instance.StatusMessage, AddressOf OnStatusMessage
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler MessageHub.Instance.StatusMessage, AddressOf OnStatusMessage
        DesignerSettings.Current.RunUsingIIS = _runUsingIIS
        DesignerSettings.Current.GenerateOnRun = _generateOnRun
        SessionState.Remove("AppDirectory")
        SessionState.Remove("AppShortName")
        SessionState.Remove("AppVirtualDirectory")
        Directory.Delete(_app, True)
    End Sub

    Private Sub OnStatusMessage(ByVal sender As Object, ByVal e As StatusMessageEventArgs)
        SyncLock _messages
            _messages.Add(e.Message)
        End SyncLock
    End Sub

    Private Shared Function ShownMainForm() As MainForm
        Dim form As New MainForm(New String() {})
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Private Sub WriteSource(ByVal code As String)
        File.WriteAllText(Path.Combine(_app, "CompileApplication.rsp"), "-target:library -out:Shop.dll App.cs")
        File.WriteAllText(Path.Combine(_app, "App.cs"), code)
    End Sub

    ' Job 23: Build > Build: the application is compiled with its response file.
    <Fact>
    Public Sub BuildCompilesTheApplicationWithItsResponseFileAndReportsSuccess()
        WriteSource("public class App { }")
        Using form As MainForm = ShownMainForm()
            form.miBuild_Build.PerformClick()
            Assert.Equal(MainForm.buildSuccessMsg, form.objMainStatusBar.Text)
        End Using
        Assert.True(File.Exists(Path.Combine(_app, "Shop.dll")))
        Assert.False(DesignerCache.BuildInProgress)
    End Sub

    <Fact>
    Public Sub ACompileErrorFailsTheBuildAndTheStatusBarSaysSo()
        WriteSource("public class App {")
        Using form As MainForm = ShownMainForm()
            form.HandleBuildApplication()
            Assert.Equal(MainForm.buildFailedMsg, form.objMainStatusBar.Text)
        End Using
        Assert.Contains(_messages, Function(m) m.StartsWith("Build failed: "))
    End Sub

    ' Job 24: Rebuild All builds with every file regenerated, for this build only.
    <Fact>
    Public Sub RebuildAllBuildsAndClearsRegenerateAllAfterwards()
        WriteSource("public class App { }")
        Using form As MainForm = ShownMainForm()
            form.miBuild_RebuildAll.PerformClick()
            Assert.Equal(MainForm.buildSuccessMsg, form.objMainStatusBar.Text)
        End Using
        Assert.False(DesignerApplicationSettings.Current.RegenerateAll)
        Assert.True(File.Exists(Path.Combine(_app, "Shop.dll")))
    End Sub

    ' Job 25: Regenerate Stored Procedures on an application that has none.
    <Fact>
    Public Sub StoredProcedureRegenerationEndsAndSignalsWhenTheApplicationUsesNone()
        Dim done As New AutoResetEvent(False)
        RegenerationManager.Start(done, Nothing, Nothing)
        Assert.True(done.WaitOne(30000))
        Assert.False(RegenerationManager.ErrorOccurred, RegenerationManager.StatusMessage)
        Assert.False(RegenerationManager.Regenerated)
        Assert.Equal("This application does not use stored procedures.", RegenerationManager.StatusMessage)
    End Sub

    ' Job 26: Build > Cancel stops the thread registered as cancelable and withdraws itself.
    <Fact>
    Public Sub CancelStopsTheCancelableThreadAndHidesCancel()
        Dim worker As New Thread(Sub() Thread.Sleep(Timeout.Infinite))
        worker.IsBackground = True
        worker.Start()
        Using form As MainForm = ShownMainForm()
            BuildMenuHandler.CancelableThread = worker
            ContextManager.SetCancelEnabled(True)
            form.miBuild_Cancel.PerformClick()
            Assert.True(worker.Join(10000))
            Assert.Null(BuildMenuHandler.CancelableThread)
            Assert.False(form.miBuild_Cancel.Visible)
        End Using
    End Sub

    ' Job 27: the URL Run opens, on the development web server (not IIS's default site).
    <Fact>
    Public Sub RunOpensTheDefaultPageOnTheDevelopmentServer()
        DesignerSettings.Current.RunUsingIIS = False
        Assert.Equal("http://localhost:8080/Shared/Default.aspx", DesignerContext.BuildApplicationUrl())
    End Sub

    ' Job 30: the page the local troubleshooting wizard opens, as RunTroubleShootingWizard names it.
    <Fact>
    Public Sub TroubleshootingWizardPageIsServedFromTheApplicationsFolder()
        DesignerSettings.Current.RunUsingIIS = True
        Dim url As String = DesignerContext.BuildPageUrl(SharedUtils.GetApplicationDirectory() & "\Troubleshooting\default.html", False)
        Assert.Equal("http://" & Environment.MachineName & "/ShopVD/Troubleshooting/default.html", url)
    End Sub

    ' Job 28: the Build menu's toggles write the designer settings.
    <Fact>
    Public Sub BuildBeforeRunningAndTheServerChoiceAreStoredInTheSettings()
        DesignerSettings.Current.GenerateOnRun = True
        Using form As MainForm = ShownMainForm()
            form.miBuild_BuildBeforeRunning.PerformClick()
            Assert.False(DesignerSettings.Current.GenerateOnRun)
            Assert.Equal("Run application", form.tbbRun.ToolTipText)
            form.miBuild_RunUsingIIS.PerformClick()
            Assert.True(DesignerSettings.Current.RunUsingIIS)
            ' No IIS here: the item stays unchecked and pre-compilation (IIS only) unavailable.
            Assert.False(form.miBuild_RunUsingIIS.Checked)
            Assert.False(form.miBuild_UsePreCompilation.Enabled)
        End Using
    End Sub

    ' Job 29: with Source Control set to overwrite, a read-only generated file is made writable without asking.
    <Fact>
    Public Sub OverwritingReadOnlyFilesMakesThemWritableWithoutAsking()
        Dim generated As String = Path.Combine(_app, "App.cs")
        File.WriteAllText(generated, "")
        File.SetAttributes(generated, FileAttributes.ReadOnly)
        Using form As MainForm = ShownMainForm()
            form.CanOverwriteReadOnlyFiles = True
            Assert.True(Editing.MigrationHelpers.CheckIfSaveSuccess(generated, False, True, "saved"))
        End Using
        Assert.Equal(FileAttributes.Normal, File.GetAttributes(generated) And (FileAttributes.ReadOnly Or FileAttributes.Normal))
    End Sub


    ' Job 33: OK in Register ASP.NET runs the registration (aspnet_regiis -ir by default) to its end.
    <Fact>
    Public Sub AspNetRegistrationRunsToItsEndWhenTheDialogIsAccepted()
        Using dialog As New IisRegistrationDialog()
            dialog.Show()
            Application.DoEvents()
            Assert.True(dialog.cbxInstall.Checked)
            dialog.btnOk.PerformClick()
            dialog.Close()
        End Using
        Assert.Contains("Finished.", _messages)
    End Sub

End Class
