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
            ' This message is the text the test later expects to find in the dialog.
            MyBase.New("Handle is not initialized.")
        End Sub
        ''' <summary>
        ''' The exception is never thrown, so it would have no trace of its own; this override
        ''' supplies the frames the handler gets to see.
        ''' </summary>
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
        ' A WinForms timer ticks on the UI thread while the modal error dialog runs its loop;
        ' every 50 ms it looks for the dialog, reads its message and closes it, so the call below
        ' can return.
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
        ' The handler is called directly, with the same arguments Application.ThreadException
        ' would pass.
        handler.OnThreadException(Nothing, New Threading.ThreadExceptionEventArgs(New VideoCardException()))
        timer.Dispose()
        Assert.Contains("Handle is not initialized.", shownMessage)
        Assert.Contains("video cards", shownMessage)
    End Sub

    <Fact>
    Public Sub PostSaveStepExplainsTheChosenAction()
        Using stepForm As New PostSaveStep()
            stepForm.GoBackRefreshRadio.Checked = True
            ' Validating with "go back and refresh" chosen fills the help label with the
            ' explanation of that action.
            stepForm.OnValidateStep(New System.ComponentModel.CancelEventArgs())
            Assert.Equal("Go back to the previous page and refresh its data.", stepForm.HelpLabel.Text)
            stepForm.GoToUrlRadio.Checked = True
            ' Choosing "go to URL" clears the help text without validating again.
            Assert.Equal("", stepForm.HelpLabel.Text)
        End Using
    End Sub

    <Fact>
    Public Sub FieldPropertiesFormClosesOnClose()
        Dim form As New FieldPropertiesForm()
        ' A form opened with Show is disposed when it closes, so IsDisposed shows whether the
        ' close button really closed it.
        form.Show()
        form.CloseButtonField.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

    ''' <summary>
    ''' The nested class, constructor and Load handler give the insertion test fixed points: the
    ''' inserted line must land between New and Page_Load.
    ''' </summary>
    Private Const OrdersPageCode As String =
        "Public Class OrdersPage" & vbCrLf &
        "    Private Class Helper" & vbCrLf &
        "    End Class" & vbCrLf &
        "    Public Sub New()" & vbCrLf &
        "    End Sub" & vbCrLf &
        "    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load" & vbCrLf &
        "    End Sub" & vbCrLf &
        "End Class" & vbCrLf

    <Fact>
    Public Sub VisualBasicCodeFileKnowsItsMembersAndTakesConstructorCode()
        Dim document As New VisualBasicSourceProcessor(OrdersPageCode, False)
        ' The indexer (class, member) reports whether the member exists, so Page_Load is found and
        ' Page_PreRender is not.
        Assert.True(document("OrdersPage", "Page_Load"))
        Assert.False(document("OrdersPage", "Page_PreRender"))
        ' Giving the class name as the member name targets the constructor, so "x = 1" goes inside
        ' Sub New.
        Assert.True(document.InsertCode("OrdersPage", "OrdersPage", "x = 1", False))
        Dim text As String = document.Contents
        Assert.True(text.IndexOf("x = 1") > text.IndexOf("Public Sub New()"))
        Assert.True(text.IndexOf("x = 1") < text.IndexOf("Private Sub Page_Load"))
        ' Inserting into a member that does not exist returns False.
        Assert.False(document.InsertCode("OrdersPage", "Page_Unload", "y = 2", False))
    End Sub

    <Fact>
    Public Sub WizardStepReadsItsPictureFromTheFormResources()
        Using wizardStep As New AddPanelBaseStep()
            ' The picture is loaded from the form's resources, so it is set as soon as the step is
            ' built.
            Assert.NotNull(wizardStep.BulbPicture.Image)
        End Using
    End Sub

    <Fact>
    Public Sub FieldPickerMovesFieldsBetweenItsListsKeepingTheAvailableOnesSorted()
        Dim c As New System.Web.UI.WebControls.ListItem("City", "City")
        Dim a As New System.Web.UI.WebControls.ListItem("Address", "Address")
        Dim n As New System.Web.UI.WebControls.ListItem("Name", "Name")
        Using picker As New FieldPickerControl()
            picker.AllFieldItems = New ArrayList({c, a, n})
            picker.SelectedFieldItems = New ArrayList({n})
            ' With all fields City, Address and Name and only Name selected, the available list
            ' holds the rest sorted: Address, City.
            picker.LoadFields()
            Assert.Equal(New Object() {a, c}, picker.AvailableFieldsBox.Items.Cast(Of Object)().ToArray())
            picker.AvailableFieldsBox.SelectedItem = c
            ' Adding City appends it after Name, so the selected list keeps the order of adding,
            ' not alphabetical order.
            picker.AddFieldsControl.PerformClick()
            Assert.Equal(New Object() {n, c}, picker.SelectedFieldsBox.Items.Cast(Of Object)().ToArray())
            picker.SelectedFieldsBox.SelectedItem = n
            picker.RemoveFieldsControl.PerformClick()
            ' Removing Name puts it back into the available list in sorted place, giving Address,
            ' Name, and SelectedFieldItems is left with only City.
            Assert.Equal(New Object() {a, n}, picker.AvailableFieldsBox.Items.Cast(Of Object)().ToArray())
            Assert.Equal(New Object() {c}, picker.SelectedFieldItems.ToArray())
        End Using
    End Sub

End Class
