Imports System.Linq
Imports System.Windows.Forms
Imports GalvaVik.DesignerUI

Public Class UiTests

    ''' <summary>
    ''' An InvalidOperationException whose trace shows the tab control's tool tip freeing a handle.
    ''' </summary>
    Private Class VideoCardException
        Inherits InvalidOperationException
        Public Sub New()
            MyBase.New("Handle is not initialized.")
        End Sub
        Public Overrides ReadOnly Property StackTrace As String
            Get
                Return "at System.Runtime.InteropServices.GCHandle.Free()" & vbCrLf &
                       "at Crownwood.DotNetMagic.Controls.TabControl.TestForKillingToolTip()"
            End Get
        End Property
    End Class

    <Fact>
    Public Sub UiThreadExceptionOpensTheErrorDialogWithTheVideoCardHint()
        Dim shownMessage As String = Nothing
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As GlobalErrorDialog = Application.OpenForms.OfType(Of GlobalErrorDialog)().FirstOrDefault()
                                   If dialog IsNot Nothing Then
                                       timer.Stop()
                                       shownMessage = dialog.MessageLabel.Text
                                       dialog.CloseButton.PerformClick()
                                   End If
                               End Sub
        timer.Start()
        Dim handler As New GlobalExceptionHandler()
        handler.OnThreadException(Nothing, New Threading.ThreadExceptionEventArgs(New VideoCardException()))
        timer.Dispose()
        Assert.Contains("Handle is not initialized.", shownMessage)
        Assert.Contains("video cards", shownMessage)
    End Sub

    <Fact>
    Public Sub PostSaveStepExplainsTheChosenAction()
        Using stepForm As New PostSaveStep()
            stepForm.GoBackRefreshRadio.Checked = True
            stepForm.OnValidateStep(New System.ComponentModel.CancelEventArgs())
            Assert.Equal("Go back to the previous page and refresh its data.", stepForm.HelpLabel.Text)
            stepForm.GoToUrlRadio.Checked = True
            Assert.Equal("", stepForm.HelpLabel.Text)
        End Using
    End Sub

    <Fact>
    Public Sub FieldPropertiesFormClosesOnClose()
        Dim form As New FieldPropertiesForm()
        form.Show()
        form.CloseButtonField.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

End Class
