Imports System.Windows.Forms
Imports GalvaVik.DesignerUI.Main

' The program's start: the main window as Main creates it. Needs a display (xvfb-run) and the .NET registry key of .ci/mono-registry.
Public Class StartupTests

    <Fact>
    Public Sub MainWindowOpensInItsNoLicenceStateWithOnlyExitAndActivateLeft()
        Using form As New MainForm(New String() {})
            form.Show()
            ' Windows activates a window it shows; Xvfb has no window manager to do it.
            GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, New Object() {EventArgs.Empty})
            Application.DoEvents()
            Assert.Same(form, MainForm.Instance)
            Assert.NotEmpty(form.Menu.MenuItems)
            Assert.False(form.miFile_New.Enabled)
            Assert.False(form.miFile_OpenApplication.Enabled)
            Assert.True(form.miFile_Exit.Enabled)
            Assert.True(form.miHelp_Activate.Enabled)
        End Using
    End Sub

End Class
