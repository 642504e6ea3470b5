Imports System.IO
Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main

''' <summary>
''' Dialogs of the Build and Deploy menus opened from their menu items on the main window, on a
''' small open .NET 3.5 application named Shop: the dialog is filled as a user would, OK is
''' pressed, and what OK must change is read back. Needs a display.
''' </summary>
Public Class JobsDialogsTests
    Implements IDisposable

    Private ReadOnly _app As String = Path.Combine(Path.GetTempPath(), "gvdlg_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _deploy As String = _app & "_deploy"
    Private ReadOnly _overrideReadOnly As Boolean = DesignerSettings.Current.OverrideReadOnly

    Public Sub New()
        Directory.CreateDirectory(_app)
        File.WriteAllText(Path.Combine(_app, "AppInfo.xml"), "<AppInfo><FrameworkVersion>3.5</FrameworkVersion><CodeLanguage>VB</CodeLanguage></AppInfo>")
        File.WriteAllText(Path.Combine(_app, "Web.config"), "<configuration><appSettings /></configuration>")
        File.WriteAllText(Path.Combine(_app, "AssemblyInfo.vb"), "<Assembly: AssemblyProduct(""Shop"")>" & vbCrLf & "<Assembly: AssemblyCompany("""")>" & vbCrLf & "<Assembly: AssemblyVersion(""1.0.*"")>" & vbCrLf)
        SessionState.Item("AppDirectory") = _app
        SessionState.Item("AppShortName") = "Shop"
        SessionState.Item("AppVirtualDirectory") = "Shop"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        DesignerSettings.Current.OverrideReadOnly = _overrideReadOnly
        SessionState.Remove("AppDirectory")
        SessionState.Remove("AppShortName")
        SessionState.Remove("AppVirtualDirectory")
        Directory.Delete(_app, True)
        If Directory.Exists(_deploy) Then Directory.Delete(_deploy, True)
    End Sub

    ' Clicks the menu item on a shown main window; answer runs on the dialog of type T once it is
    ' shown (the dialog is closed afterwards if answer left it open).
    Private Shared Sub ClickAndAnswer(Of T As Form)(ByVal item As Func(Of MainForm, MenuItem), ByVal answer As Action(Of T))
        Using form As New MainForm(New String() {})
            form.Show()
            Application.DoEvents()
            ' Behind the licence check: as a licensed start with no application open leaves the window.
            ContextManager.SetNoOpenApplication()
            Dim answered As Boolean = False
            Using timer As New Timer()
                timer.Interval = 200
                AddHandler timer.Tick, Sub()
                                           Dim dialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                           If dialog Is Nothing OrElse answered Then Return
                                           answered = True
                                           Try
                                               answer(dialog)
                                           Finally
                                               If dialog.Visible Then dialog.Close()
                                           End Try
                                       End Sub
                timer.Start()
                item(form).PerformClick()
            End Using
            Assert.True(answered)
        End Using
    End Sub

    ' File > New > Application: the wizard is titled, shows all of its Introduction step with its
    ' text, and its Cancel lies inside the window and closes it.
    <Fact>
    Public Sub NewApplicationWizardShowsItsIntroductionAndCancelInsideTheWindow()
        ClickAndAnswer(Of AppWizard)(Function(f) f.miFile_New_Application,
            Sub(wizard)
                Assert.Equal("Application Wizard", wizard.Text)
                Dim introduction As TSWizards.BaseStep = wizard.GetCurrentStep()
                Assert.StartsWith("The Application Wizard creates", introduction.StepDescription)
                Dim cancel As Button = wizard.CancelButton
                Dim bounds As System.Drawing.Rectangle = wizard.RectangleToClient(cancel.RectangleToScreen(cancel.ClientRectangle))
                Assert.True(wizard.ClientRectangle.Contains(bounds))
                cancel.PerformClick()
                Assert.Equal(DialogResult.Cancel, wizard.DialogResult)
            End Sub)
    End Sub

    ' Build > Source Control: OK stores the choice in OverrideReadOnly; Cancel changes nothing.
    <Fact>
    Public Sub SourceControlOkStoresOverwriteReadOnly()
        DesignerSettings.Current.OverrideReadOnly = True
        ClickAndAnswer(Of FileHandlingOptionsForm)(Function(f) f.miBuild_OverrideReadOnly,
            Sub(dialog)
                Assert.Equal("Source Control", dialog.Text)
                dialog.rbnAlert.Checked = True
                dialog.bntCancel.PerformClick()
            End Sub)
        Assert.True(DesignerSettings.Current.OverrideReadOnly)
        ClickAndAnswer(Of FileHandlingOptionsForm)(Function(f) f.miBuild_OverrideReadOnly,
            Sub(dialog)
                dialog.rbnAlert.Checked = True
                dialog.btnOK.PerformClick()
            End Sub)
        Assert.False(DesignerSettings.Current.OverrideReadOnly)
    End Sub

    ' Build > Source Control opens on the stored choice.
    <Fact>
    Public Sub SourceControlOpensOnTheStoredChoice()
        DesignerSettings.Current.OverrideReadOnly = False
        Dim alertChecked As Boolean = False
        ClickAndAnswer(Of FileHandlingOptionsForm)(Function(f) f.miBuild_OverrideReadOnly, Sub(dialog) alertChecked = dialog.rbnAlert.Checked)
        Assert.True(alertChecked)
    End Sub

    ' Build > Performance Tuning: the storage chosen is written to Web.config and preselected
    ' the next time.
    <Fact>
    Public Sub PerformanceTuningWritesTheViewStateStorageToWebConfig()
        ClickAndAnswer(Of ViewStateStorageDialog)(Function(f) f.miBuild_RunTuningDialog,
            Sub(dialog)
                Assert.Equal("Performance Tuning", dialog.Text)
                Assert.True(dialog.PageButton.Checked)
                dialog.SessionButtonField.Checked = True
                dialog.OkButtonField.PerformClick()
            End Sub)
        Assert.Contains("<add key=""ViewStateStorage"" value=""Session"" />", File.ReadAllText(Path.Combine(_app, "Web.config")))
        ClickAndAnswer(Of ViewStateStorageDialog)(Function(f) f.miBuild_RunTuningDialog,
            Sub(dialog) Assert.True(dialog.SessionButtonField.Checked))
    End Sub

    ' Deploy > Edit Assembly Info: OK writes the values into the application's AssemblyInfo file
    ' and prepares the web deployment project from the shipped template in the chosen folder.
    <Fact>
    Public Sub EditAssemblyInfoWritesAssemblyInfoAndTheDeploymentProject()
        ClickAndAnswer(Of DeploymentOptionsForm)(Function(f) f.miDeploy_EditAssemblyInfo,
            Sub(dialog)
                Assert.Equal("Deployment Options", dialog.Text)
                Assert.Equal("Shop", dialog.ProductTextBoxField.Text)
                Assert.Equal("1.0.*", dialog.VersionTextBoxField.Text)
                dialog.VersionTextBoxField.Text = "2.1.*"
                dialog.CompanyTextBoxField.Text = "Acme"
                dialog.FolderTextBoxField.Text = _deploy
                dialog.OkButtonField.PerformClick()
                Assert.Equal(DialogResult.OK, dialog.DialogResult)
            End Sub)
        Dim info As String = File.ReadAllText(Path.Combine(_app, "AssemblyInfo.vb"))
        Assert.Contains("AssemblyVersion(""2.1.*"")", info)
        Assert.Contains("AssemblyCompany(""Acme"")", info)
        Dim project As String = File.ReadAllText(Path.Combine(_deploy, "Shop_deploy", "Shop_deploy.wdproj"))
        Assert.Contains("<SourceWebPhysicalPath>" & _app & "</SourceWebPhysicalPath>", project)
    End Sub

    ' A version out of range keeps the dialog open and the file unchanged.
    <Fact>
    Public Sub EditAssemblyInfoRefusesAVersionOutOfRange()
        ClickAndAnswer(Of DeploymentOptionsForm)(Function(f) f.miDeploy_EditAssemblyInfo,
            Sub(dialog)
                dialog.VersionTextBoxField.Text = "256.0.0"
                dialog.FolderTextBoxField.Text = _deploy
                Using closer As New Timer()
                    closer.Interval = 200
                    AddHandler closer.Tick, Sub()
                                                For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
                                                    box.Close()
                                                Next
                                            End Sub
                    closer.Start()
                    dialog.OkButtonField.PerformClick()
                End Using
                Assert.Equal(DialogResult.None, dialog.DialogResult)
            End Sub)
        Assert.Contains("AssemblyVersion(""1.0.*"")", File.ReadAllText(Path.Combine(_app, "AssemblyInfo.vb")))
    End Sub

End Class
