Imports System.IO
Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI

Public Class PageBuilderTests

    <Fact>
    Public Sub BinderUtilsMakesAPathRelativeToTheOpenBindingWizardsLayoutFolder()
        ' The folder is never created here; the wizard is built on a layout path inside it, and
        ' the relative path is computed against that layout's folder, so the result is Images
        ' joined to logo.gif with the platform's separator.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "Shop")
        Using wizard As New BindingWizard(Path.Combine(folder, "OrdersTable.html"))
            ' The conversion is a shared call with no wizard argument, so it depends on the wizard
            ' from the Using block still being open when it runs.
            Dim relative As String = BinderUIUtils.ConvertFullPathToLayoutRelativePath(Path.Combine(folder, "Images", "logo.gif"))
            Assert.Equal(Path.Combine("Images", "logo.gif"), relative)
        End Using
    End Sub

    <Fact>
    Public Sub LayoutNamesMustBeIdentifiers()
        Assert.True(BindingWizard.LayoutNameIsValid("/Shop/Orders/OrdersTable.html"))
        ' A name that starts with a digit is refused, and so are names with a space or a hyphen,
        ' whether the path uses slashes or backslashes.
        Assert.False(BindingWizard.LayoutNameIsValid("/Shop/Orders/2Orders.html"))
        Assert.False(BindingWizard.LayoutNameIsValid("C:\Shop\Order Table.html"))
        Assert.False(BindingWizard.LayoutNameIsValid("C:\Shop\Order-Table.html"))
    End Sub

    <Fact>
    Public Sub ALayoutNamedAfterAReservedWordIsRefused()
        Assert.False(BindingWizard.LayoutNameIsValid("/Shop/Orders/Class.html"))
        ' Only the exact reserved word is refused; a longer name that begins with it passes.
        Assert.True(BindingWizard.LayoutNameIsValid("/Shop/Orders/Classes.html"))
    End Sub

    <Fact>
    Public Sub WizardDialogHostsTheWizardAndIsTheOpenInstanceUntilClosed()
        Dim wizard As New Form()
        ' Constructing the dialog registers it as the shared Instance at once, before Show is
        ' called.
        Dim dialog As New PageBuilderWizardDialog(wizard, PageBuilderWizardDialog.WizardType.Table, Nothing)
        Assert.Same(dialog, PageBuilderWizardDialog.Instance)
        Assert.Same(wizard, dialog.Controls(0))
        ' The hosted form is turned into a non-top-level form, which WinForms requires before a
        ' Form can sit inside another control.
        Assert.False(wizard.TopLevel)
        dialog.Show()
        dialog.Close()
        ' Closing the dialog clears the shared Instance again.
        Assert.Null(PageBuilderWizardDialog.Instance)
    End Sub

    <Fact>
    Public Sub FinishingTheWizardEndsTheDialogUnlessTheWizardKeepsItOpen()
        Dim wizard As New Form()
        Dim finish As New Button() With {.DialogResult = DialogResult.OK}
        Dim keepOpen As Boolean = True
        ' The handler reaches the dialog through the shared Instance, as a hosted wizard would.
        ' Setting DialogResult back to None cancels the close that the OK button's own
        ' DialogResult starts.
        AddHandler finish.Click, Sub()
                                     If keepOpen Then PageBuilderWizardDialog.Instance.DialogResult = DialogResult.None
                                 End Sub
        wizard.Controls.Add(finish)
        Using dialog As New PageBuilderWizardDialog(wizard, PageBuilderWizardDialog.WizardType.Table, Nothing)
            dialog.Show()
            ' The first click runs with keepOpen still True, so the handler resets the result and
            ' the dialog stays open.
            finish.PerformClick()
            Assert.Equal(DialogResult.None, dialog.DialogResult)
            keepOpen = False
            ' With keepOpen now False, the button's OK result stands and ends the dialog.
            finish.PerformClick()
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using
    End Sub

    ''' <summary>
    ''' Record handed to a Record-type dialog. Its Name and its Fields list are the state that
    ''' RestoreRecordInfo is expected to put back.
    ''' </summary>
    Private Class PanelRecord
        Public Fields As New ArrayList
        Public Name As String
    End Class

    <Fact>
    Public Sub RestoreRecordInfoPutsTheRecordBackAsItWasWhenTheDialogOpened()
        Dim record As New PanelRecord With {.Name = "OrdersTable"}
        record.Fields.Add("OrderID")
        Using dialog As New PageBuilderWizardDialog(New Form(), PageBuilderWizardDialog.WizardType.Record, record)
            ' The plain field and the list's contents both change after the dialog opened. The
            ' later assert holds only if the dialog kept its own copy of the list's contents when
            ' it opened.
            record.Name = "Changed"
            record.Fields.Add("ShipCity")
            dialog.RestoreRecordInfo()
        End Using
        Assert.Equal("OrdersTable", record.Name)
        Assert.Equal(New Object() {"OrderID"}, record.Fields.ToArray())
    End Sub

    <Fact>
    Public Sub RemoveAllBlocksRemovesEveryBlockAndAnUnclosedOneToTheEnd()
        Dim buffer As String = "a<script>x</SCRIPT>b<SCRIPT>y</script>c<SCRIPT>z"
        ' The opening tag matches regardless of case, so the lower-case "<script>x</SCRIPT>" and
        ' "<SCRIPT>y</script>" both go. The unclosed "<SCRIPT>z" is removed to the end of the
        ' text. That leaves "abc" in the buffer the call rewrites.
        PagePropertiesPageUtils.RemoveAllBlocks(buffer, "<SCRIPT", "</SCRIPT>")
        Assert.Equal("abc", buffer)
    End Sub

    <Fact>
    Public Sub CheckingAMenuRowRaisesRowGotSelectedAndShowingAnotherEntryUnchecksIt()
        Dim row As New MenuItemRow(New MenuProperties("Orders", "../Orders/ShowOrdersTable.aspx"), 3)
        Dim selected As MenuItemRow = Nothing
        AddHandler row.RowGotSelected, Sub(r) selected = r
        ' Setting Selected to True raises RowGotSelected and passes the row itself.
        row.Selected = True
        Assert.Same(row, selected)
        ' Re-initialising the row with another entry clears its check and replaces MenuProps.
        row.InitializeUI(New MenuProperties("Customers", "../Customers/ShowCustomersTable.aspx"))
        Assert.False(row.Selected)
        Assert.Equal("Customers", row.MenuProps.MenuText)
    End Sub

End Class
