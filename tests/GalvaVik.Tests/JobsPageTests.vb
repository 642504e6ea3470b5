Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main

' The page group's jobs on the main window, as its menus and toolbar call them (MainForm.Jobs.vb).
' Needs a display (xvfb-run). The no-licence state disables the items; a test enables the one it
' clicks, as a licensed designer would have it.
Public Class JobsPageTests
    Implements IDisposable

    Private ReadOnly _form As MainForm
    Private ReadOnly _livePreview As Boolean = DesignerSettings.Current.ViewLivePreview
    Private ReadOnly _appExplorer As Boolean = DesignerSettings.Current.ViewAppExplorer

    Public Sub New()
        _form = New MainForm(New String() {})
        _form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        DesignerSettings.Current.ViewLivePreview = _livePreview
        DesignerSettings.Current.ViewAppExplorer = _appExplorer
        _form.Dispose()
    End Sub

    ' Job 9: with a page open on its Design tab but no page editor, Edit > Select All goes to the
    ' edit manager, which works on the focused text box.
    <Fact>
    Public Sub EditSelectAllWithAPageOpenSelectsTheTextOfTheFocusedBox()
        Dim pageFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "jobspage_" & Guid.NewGuid().ToString("N") & ".aspx")
        IO.File.WriteAllText(pageFile, "<html></html>")
        Dim pageNode As New TypedTreeNode("Orders.aspx", 0, 0, TypedTreeNode.TreeNodeType.Aspx, TypedTreeNode.TreeNodeStatusType.Active)
        pageNode.Tag = pageFile
        Try
            WorkAreaManager.SetDesignerTreeNodeSelected(pageNode, True)
            _form.tbxSearchString.Text = "grid panel"
            _form.ActiveControl = _form.tbxSearchString
            _form.tbxSearchString.SelectionLength = 0

            EditMenuHandler.Edit_Click(_form.miEdit_SelectAll, EventArgs.Empty)

            Assert.Equal("grid panel", _form.tbxSearchString.SelectedText)
        Finally
            WorkAreaManager.ClearWorkArea()
            IO.File.Delete(pageFile)
        End Try
    End Sub

    ' Job 11: View > Application Explorer unchecked hides the tree's pane and is remembered;
    ' View > Output hides the output area and clears its check mark.
    <Fact>
    Public Sub ViewItemsHideTheirPanes()
        _form.miView_ApplicationExplorer.Checked = True
        ContextManager.ShowMainTreeView(True)
        ContextManager.ShowOutputArea(True)

        _form.miView_ApplicationExplorer.PerformClick()
        _form.miView_Output.PerformClick()

        Assert.False(_form.objTreeView.Visible)
        Assert.False(DesignerSettings.Current.ViewAppExplorer)
        Assert.False(_form.miView_Output.Checked)
    End Sub

    ' Job 12: Live Preview and Design Mode are an exclusive pair, and the choice is what the next
    ' main window's View menu starts with.
    <Fact>
    Public Sub LivePreviewIsKeptForTheNextWindow()
        _form.miView_LivePreview.PerformClick()
        Assert.False(_form.miView_DesignMode.Checked)
        _form.Dispose()

        Using nextForm As New MainForm(New String() {})
            Assert.True(nextForm.miView_LivePreview.Checked)
            Assert.False(nextForm.miView_DesignMode.Checked)
        End Using
    End Sub

    ' Job 13: File > New > Page opens the page creation wizard on its introduction; on its
    ' location step, choosing a user control gives the page name the .ascx extension.
    <Fact>
    Public Sub PageCreationWizardNamesAUserControlAscx()
        Using dialog As New PageCreationDialog()
            dialog.Show()
            Application.DoEvents()
            Dim wizard As PageCreationWizard = dialog.WizardController
            Assert.Same(wizard.IntroductionStep, wizard.CurrentStep)
            Assert.True(wizard.NextEnabled)

            wizard.JumpToStep(PageCreationWizard.LocationStepName)
            wizard.LocationStep.PageNameBoxField.Text = "Orders.aspx"
            wizard.LocationStep.AscxRadioButton.Checked = True

            Assert.Equal("Orders.ascx", wizard.LocationStep.PageNameBoxField.Text)

            ' The wizard's Cancel ends the dialog that hosts it.
            CType(wizard.Controls.Find("cancel", True)(0), Button).PerformClick()
            Assert.True(dialog.IsDisposed)
        End Using
    End Sub

    ' Job 14: File > New > Panel opens the add panel wizard (ShowWizard, shown modeless here) for
    ' the selected page's definition, on its introduction, from which Next leads on to the panel
    ' selection.
    <Fact>
    Public Sub AddPanelWizardOpensOnItsIntroduction()
        Dim pageFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "jobspage_" & Guid.NewGuid().ToString("N") & ".aspx")
        Dim compDef As ComponentDefinitions.ComponentDefinition = ComponentDefinitionCache.GetComponentDefinition(FileManager.GetCBFFilePath(PageFileOperations.GetLayoutFilePath(pageFile)), False)
        Using dialog As New AddPanelWizardDialog(_form.objTreeView, compDef, AddPanelWizardDialog.InsertPanelPosition.None, "")
            dialog.Show()
            Application.DoEvents()
            Dim wizard As AddPanelWizard = dialog.Controller
            Assert.Same(compDef, wizard.ComponentDef)
            Assert.Same(wizard.IntroductionStep, wizard.CurrentStep)
            Assert.True(wizard.NextEnabled)
            Assert.Same(wizard.SelectionStep, wizard.GetStep(wizard.IntroductionStep.NextStep))
        End Using
    End Sub

    ' Job 44: the New button's arrow opens the drop-down with the File > New items.
    <Fact>
    Public Sub NewDropDownOffersTheNewItems()
        _form.tbbNewMenu.Enabled = True
        _form.tbbNewMenu.PerformClick()
        Application.DoEvents()

        Assert.True(_form.tbbNewMenu.DropDown.Visible)
        Assert.Contains(_form.miFile_New_Page2a, _form.tbbNewMenu.DropDownItems.Cast(Of ToolStripItem)())
        _form.tbbNewMenu.HideDropDown()
    End Sub

End Class
