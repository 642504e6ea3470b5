Imports System.IO
Imports System.Threading
Imports Timer = System.Threading.Timer
Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main

''' <summary>
''' The application jobs of the File and Tools menus (new application, Application Wizard on the
''' open application, open, close, save, exit), through the code their handlers call. The
''' application is created from a small project template laid out in the designer's
''' ProjectTemplates folder. Needs a display (xvfb-run).
''' </summary>
Public Class JobsAppTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "gvapp_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _template As String = DesignerUtilities.GetProjectTemplatePath(System.Management.CodeLanguage.VB, ApplicationProjectBuilder.ProjectFileFormatValue.VS2005)
    Private ReadOnly _appDir As String = Path.Combine(_root, "Shop")

    Public Sub New()
        ' The VS2005 VB project template: what the wizard copies into a new application.
        Directory.CreateDirectory(Path.Combine(_template, "Bin"))
        Directory.CreateDirectory(Path.Combine(_template, "App_Code", "Data Access Layer"))
        File.WriteAllText(Path.Combine(_template, "Bin", "readme.txt"), "")
        File.WriteAllText(Path.Combine(_template, "App_Code", "Data Access Layer", "readme.txt"), "")
        File.WriteAllText(Path.Combine(_template, "Web.config"), "<configuration><appSettings><add key=""Name"" value=""ProjectTemplate"" /></appSettings></configuration>")
        File.WriteAllText(Path.Combine(_template, "AssemblyInfo.vb"), "<Assembly: AssemblyProduct("""")>" & vbCrLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        SessionState.Remove("AppDirectory")
        ' What the fixture wrote; the template's shipped files stay.
        File.Delete(Path.Combine(_template, "Bin", "readme.txt"))
        Directory.Delete(Path.Combine(_template, "App_Code"), True)
        File.Delete(Path.Combine(_template, "Web.config"))
        File.Delete(Path.Combine(_template, "AssemblyInfo.vb"))
        If Directory.Exists(_root) Then
            Directory.Delete(_root, True)
        End If
    End Sub

    ' What the wizard's apply delegate does for a new application named Shop.
    Private Sub CreateShop(ByVal isEditMode As Boolean, ByVal culture As String)
        Dim done As New AutoResetEvent(False)
        WizardHelpers.ExecuteAndSignal(isEditMode, "Shop", "Shop", _appDir, "Shop", System.Management.CodeLanguage.VB, "Kilimanjaro", culture, culture, False,
                                       DesignerSettings.WhichFrameworkVersion.Framework20, DesignerSettings.WhichCompilerValue.DotNetFramework, False, False, Nothing, done)
        Assert.True(done.WaitOne(0))
    End Sub

    <Fact>
    Public Sub NewApplicationIsCreatedFromTheProjectTemplateAndCanBeOpened()
        CreateShop(False, "en-US")

        Assert.Contains("value=""Shop""", File.ReadAllText(Path.Combine(_appDir, "Web.config")))
        Assert.Contains("Shop", File.ReadAllText(Path.Combine(_appDir, "AssemblyInfo.vb")))
        Dim settings As AppInfoSettings = AppInfoSettings.GetApplicationSettings(_appDir)
        Assert.Equal("Shop", settings.GetOptionString("Name", Nothing, ""))
        Assert.Equal("Kilimanjaro", settings.GetOptionString("Theme", Nothing, ""))
        ApplicationImporter.ValidateFolder(_appDir)
    End Sub

    ' The main window as Main shows it, with the application opened as File > Open Application
    ' opens a folder chosen in the folder dialog.
    Private Function ShowMainWindowWithShopOpen() As MainForm
        CreateShop(False, "en-US")
        Dim form As New MainForm(New String() {})
        form.Show()
        ' A failed open reports in a message box: it is closed after 20 s so the test ends.
        Using closer As New Timer(Sub(state) form.BeginInvoke(New MethodInvoker(AddressOf CloseDialogs)), Nothing, 20000, 2000)
            ApplicationFolderHelper.OpenApplication(_appDir, True)
            Dim waitUntil As DateTime = DateTime.Now.AddSeconds(30)
            Do While ContextManager.IsUILocked AndAlso DateTime.Now < waitUntil
                Application.DoEvents()
                Thread.Sleep(20)
            Loop
        End Using
        Return form
    End Function

    Private Shared Sub CloseDialogs()
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) Not TypeOf f Is MainForm).ToArray()
            dialog.Close()
        Next
    End Sub

    <Fact>
    Public Sub OpenApplicationMakesTheFolderTheOpenApplication()
        Using form As MainForm = ShowMainWindowWithShopOpen()
            Assert.False(ContextManager.IsUILocked)
            Assert.Equal(_appDir, SharedUtils.GetApplicationDirectory())
            Assert.Equal("Shop", ApplicationFunctions.GetApplicationName())
            Assert.StartsWith("Shop - ", form.Text)
            Assert.True(form.miFile_CloseApplication.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CloseApplicationLeavesNoApplicationOpen()
        Using form As MainForm = ShowMainWindowWithShopOpen()
            form.miFile_CloseApplication.PerformClick()
            Assert.False(ApplicationFunctions.IsApplicationOpen)
            Assert.False(form.miFile_CloseApplication.Enabled)
            Assert.True(form.miFile_OpenApplication.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub SaveEndsTheEditInProgress()
        Using form As MainForm = ShowMainWindowWithShopOpen()
            ContextManager.SaveContext = ContextManager.SaveState.FileEditInProgress
            form.miFile_Save.PerformClick()
            Assert.Equal(ContextManager.SaveState.Disabled, ContextManager.SaveContext)
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesTheMainWindow()
        Using form As MainForm = ShowMainWindowWithShopOpen()
            form.miFile_Exit.PerformClick()
            Assert.True(form.IsDisposed OrElse Not form.Visible)
        End Using
    End Sub

    ' Tools > Application Wizard on the open application: the wizard works on its folder, and its
    ' apply step rewrites the settings of the application without creating it again.
    <Fact>
    Public Sub ApplicationWizardOnTheOpenApplicationUpdatesItsSettings()
        Using form As MainForm = ShowMainWindowWithShopOpen()
            File.WriteAllText(Path.Combine(_appDir, "Web.config"), "<configuration />")
            Using wizard As New AppWizard(AppWizard.EditMode.EditAppliction, AppWizard.ApplicationIntroStepName, False)
                Assert.Equal(_appDir, wizard.DirectoryName)
            End Using
            CreateShop(True, "de-DE")
            Assert.Equal("de-DE", AppInfoSettings.GetApplicationSettings(_appDir).GetOptionString("Culture", Nothing, ""))
            Assert.Equal("<configuration />", File.ReadAllText(Path.Combine(_appDir, "Web.config")))
        End Using
    End Sub

End Class
