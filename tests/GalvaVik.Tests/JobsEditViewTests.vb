Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main

' The Edit and View menus on a code file of the open application, as the main window's handlers
' call them. Needs a display (xvfb-run).
Public Class JobsEditViewTests
    Implements IDisposable

    Private ReadOnly _form As MainForm
    Private ReadOnly _codeFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "jobsedit_" & Guid.NewGuid().ToString("N") & ".vb")
    Private ReadOnly _appExplorer As Boolean = DesignerSettings.Current.ViewAppExplorer

    Public Sub New()
        _form = New MainForm(New String() {})
        _form.Show()
        Application.DoEvents()
        ' As a licensed start with no application open leaves the window.
        ContextManager.SetNoOpenApplication()
        IO.File.WriteAllText(_codeFile, "Public Class Customers" & vbCrLf & "End Class" & vbCrLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        WorkAreaManager.ClearWorkArea()
        DesignerSettings.Current.ViewAppExplorer = _appExplorer
        _form.Dispose()
        IO.File.Delete(_codeFile)
    End Sub

    ' Selecting a code file shows it in the code view and lets View > Line Numbers act on it.
    Private Function ShowCodeFile() As Compona.Windows.Forms.SyntaxBox.EditViewControl
        Dim node As New TypedTreeNode("Customers.vb", 16, 16, TypedTreeNode.TreeNodeType.VisualBasicClass, TypedTreeNode.TreeNodeStatusType.Active)
        node.Tag = _codeFile
        WorkAreaManager.SetDesignerTreeNodeSelected(node, True)
        Assert.True(_form.miView_LineNumbers.Enabled)
        Dim view As Compona.Windows.Forms.SyntaxBox.EditViewControl = FindViews(_form.objPagePropertiesTabControl.tabpageSource).OfType(Of Compona.Windows.Forms.SyntaxBox.EditViewControl)().First()
        _form.ActiveControl = view
        Return view
    End Function

    Private Shared Function FindViews(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) (New Control() {c}).Concat(FindViews(c)))
    End Function

    ' Job: Edit > Undo and Redo on the code view take an edit back and do it again; the menu
    ' offers them only when there is an edit to act on.
    <Fact>
    Public Sub EditUndoAndRedoActOnTheCodeView()
        Dim view As Compona.Windows.Forms.SyntaxBox.EditViewControl = ShowCodeFile()
        Dim original As String = view.Text
        view.SelectionStart = 0
        view.SelectedText = "' Orders" & vbLf

        EditMenuHandler.Edit_Popup(_form.miEdit, EventArgs.Empty)
        Assert.True(_form.miEdit_Undo.Enabled)
        Assert.False(_form.miEdit_Redo.Enabled)
        Assert.True(_form.miEdit_Find.Enabled)

        EditMenuHandler.Edit_Click(_form.miEdit_Undo, EventArgs.Empty)
        Assert.Equal(original, view.Text)

        EditMenuHandler.Edit_Popup(_form.miEdit, EventArgs.Empty)
        Assert.True(_form.miEdit_Redo.Enabled)
        EditMenuHandler.Edit_Click(_form.miEdit_Redo, EventArgs.Empty)
        Assert.StartsWith("' Orders", view.Text)
    End Sub

    ' Fault mended: a shortcut key (here Del) runs its Edit item on the code view though the item
    ' was left disabled by the last time the menu opened; the toolbar's Redo follows an Undo.
    <Fact>
    Public Sub EditShortcutAndToolbarFollowTheCodeView()
        Dim view As Compona.Windows.Forms.SyntaxBox.EditViewControl = ShowCodeFile()
        _form.miEdit_Delete.Enabled = False
        view.Select(0, "Public ".Length)
        Dim key As Message = Message.Create(view.Handle, &H100, New IntPtr(Keys.Delete), IntPtr.Zero)
        view.PreProcessMessage(key)
        Assert.StartsWith("Class Customers", view.Text)

        _form.tbbUndo.PerformClick()
        Assert.StartsWith("Public Class", view.Text)
        Assert.True(_form.tbbRedo.Enabled)
    End Sub

    ' Fault mended: selecting another file in the Application Explorer saves the edit of the code
    ' view first instead of dropping it.
    <Fact>
    Public Sub AnEditIsSavedWhenTheExplorerShowsAnotherFile()
        Dim codeNode As New TypedTreeNode("Customers.vb", 16, 16, TypedTreeNode.TreeNodeType.VisualBasicClass, TypedTreeNode.TreeNodeStatusType.Active)
        codeNode.Tag = _codeFile
        Dim otherNode As New TypedTreeNode("Web.config", 20, 20, TypedTreeNode.TreeNodeType.Config, TypedTreeNode.TreeNodeStatusType.Active)
        otherNode.Tag = _codeFile & ".config"
        _form.objTreeView.Nodes.AddRange(New TreeNode() {codeNode, otherNode})
        _form.objTreeView.SelectedNode = codeNode
        Dim view As Compona.Windows.Forms.SyntaxBox.EditViewControl = FindViews(_form.objPagePropertiesTabControl.tabpageSource).OfType(Of Compona.Windows.Forms.SyntaxBox.EditViewControl)().First()
        view.SelectionStart = 0
        view.SelectedText = "' Orders" & vbLf

        _form.objTreeView.SelectedNode = otherNode

        Assert.StartsWith("' Orders", IO.File.ReadAllText(_codeFile))
    End Sub

    ' Job: View > Line Numbers shows or hides the numbers beside the code view, as remembered.
    <Fact>
    Public Sub LineNumbersShowOrHideTheNumbersOfTheCodeView()
        Dim remembered As Boolean = DesignerSettings.Current.ShowLineNumbers
        ShowCodeFile()
        Dim code As Compona.Windows.Forms.SyntaxBoxControl = FindViews(_form.objPagePropertiesTabControl.tabpageSource).OfType(Of Compona.Windows.Forms.SyntaxBoxControl)().First()
        Dim shown As Boolean = code.ShowLineNumbers
        _form.miView_LineNumbers.Checked = shown
        _form.miView_LineNumbers.PerformClick()
        Assert.Equal(Not shown, code.ShowLineNumbers)
        Assert.Equal(Not shown, DesignerSettings.Current.ShowLineNumbers)
        DesignerSettings.Current.ShowLineNumbers = remembered
    End Sub

    ' Job: opening an application shows the Application Explorer again as View checks it, after
    ' the no-application state hid it.
    <Fact>
    Public Sub OpeningAnApplicationShowsTheCheckedExplorer()
        _form.miView_ApplicationExplorer.Checked = True
        ContextManager.SetNoOpenApplication()
        Assert.False(_form.objTreeView.Visible)

        ContextManager.SetOpenApplication(True)

        Assert.True(_form.objTreeView.Visible)
    End Sub

    ' Job: View > Safe Source Files Only leaves a generated base class out of the explorer, where
    ' View > All Source Files shows it.
    <Fact>
    Public Sub SafeSourceFilesOnlyHidesTheGeneratedBaseClass()
        Dim baseFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(_codeFile), "Base" & IO.Path.GetFileName(_codeFile))
        IO.File.WriteAllText(baseFile, "Public Class BaseCustomers" & vbCrLf & "End Class" & vbCrLf)
        Try
            _form.miView_SafeCodeFilesOnly.PerformClick()
            Assert.False(_form.objTreeView.ShowsFile(New IO.FileInfo(baseFile)))
            Assert.True(_form.objTreeView.ShowsFile(New IO.FileInfo(_codeFile)))

            _form.miView_AllCodeFiles.PerformClick()
            Assert.True(_form.objTreeView.ShowsFile(New IO.FileInfo(baseFile)))
        Finally
            IO.File.Delete(baseFile)
        End Try
    End Sub

    ' Job: an edit in the code view enables File > Save, which writes it to the file.
    <Fact>
    Public Sub SaveWritesTheEditOfTheCodeView()
        Dim view As Compona.Windows.Forms.SyntaxBox.EditViewControl = ShowCodeFile()
        view.SelectionStart = 0
        view.SelectedText = "' Orders" & vbLf
        Assert.True(_form.miFile_Save.Enabled)

        _form.miFile_Save.PerformClick()

        Assert.StartsWith("' Orders", IO.File.ReadAllText(_codeFile))
        Assert.False(_form.miFile_Save.Enabled)
    End Sub

End Class
