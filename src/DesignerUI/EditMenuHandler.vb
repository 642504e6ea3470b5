' Drives the designer's Edit menu and the delete actions behind it, reading all state from the
' single MainForm.Instance. Edit_Popup runs as the menu opens. It sets each item's enabled state
' and the Delete caption from where focus lies: the design tab, the project tree, or a source
' editor. Edit_Click then sends the chosen item to the same target, or to the shared editManager.
' Tree deletions go to DeletePage, DeleteFolder or TableHandler, and the two page-style deletions
' save first and raise entity-change events. Refresh saves, locks the UI behind a status dialog,
' broadcasts a change to all entities and flushes caches.
Imports Microsoft.VisualBasic
Imports System.IO
Imports Compona.Windows.Forms.SyntaxBox
Imports GalvaVik.CSharpUtilities.MenuManagers
Imports GalvaVik.Designer

Namespace DesignerUI

Public Class EditMenuHandler

    ''' <summary>
    ''' Most branches reset the Delete caption to "&amp;Delete". In the tree branch it only changes
    ''' for the node types listed, so any other node type, or a folder CanDeleteFolder refuses,
    ''' keeps the caption left over from the last opening.
    ''' </summary>
    Public Shared Sub Edit_Popup(ByVal sender As Object, ByVal e As EventArgs)
        Dim frmMain As Main.MainForm = Main.MainForm.Instance
        Dim wndTemp As Control
        Dim currentTreeNode As TypedTreeNode
        Dim hFocus As IntPtr

        ' While Build Cancel is enabled, every item is left exactly as it was.
        If (frmMain.miBuild_Cancel.Enabled) Then
            Exit Sub
        End If

        frmMain.miEdit_Redo.Visible = True
        frmMain.miEdit_Undo.Visible = True

        If (TabInterface.IsDesignTabSelected()) Then
            ' Everything is switched off before the editor or editManager below gets its turn, so
            ' no item stays enabled from whatever was focused before.
            frmMain.miEdit_Redo.Enabled = False
            frmMain.miEdit_Undo.Enabled = False
            frmMain.miEdit_Cut.Enabled = False
            frmMain.miEdit_Copy.Enabled = False
            frmMain.miEdit_Paste.Enabled = False
            frmMain.miEdit_Delete.Text = "&Delete"
            frmMain.EnableOrDisableDeleteButton(False)
            frmMain.miEdit_SelectAll.Enabled = False
            frmMain.miEdit_Find.Enabled = False
            frmMain.miEdit_FindNext.Enabled = False
            frmMain.miEdit_Replace.Enabled = False
            frmMain.miEdit_GoTo.Enabled = False

            ' Let the editor update the toolbar state if it is open
            If (Not IsNothing(frmMain.objWebBrowserControl.Editor)) Then
                frmMain.objWebBrowserControl.Editor.UpdateToolbarEnableState()
            Else
                frmMain.editManager.Edit_Popup(sender, e)
            End If
        Else
            ' The captions here name what Delete will remove. Edit_Click picks its delete routine
            ' from the same NodeType cases, so the two Select Case blocks must be kept in step.
            If (frmMain.objTreeView.ContainsFocus) Then
                currentTreeNode = frmMain.objTreeView.SelectedNode

                ' A node whose label is being edited gets the generic caption, which matches
                ' Edit_Click skipping tree deletion for it.
                If (Not IsNothing(currentTreeNode)) AndAlso (Not currentTreeNode.IsEditing) Then
                    Select Case currentTreeNode.NodeType
                        Case TypedTreeNode.TreeNodeType.Ascx
                            frmMain.miEdit_Delete.Text = "&Delete User Control"

                        Case TypedTreeNode.TreeNodeType.Aspx, _
                            TypedTreeNode.TreeNodeType.CSharpCodeBehind, _
                            TypedTreeNode.TreeNodeType.Html, _
                            TypedTreeNode.TreeNodeType.VisualBasicCodeBehind
                            frmMain.miEdit_Delete.Text = "&Delete Page"

                        Case TypedTreeNode.TreeNodeType.Folder
                            If (frmMain.objTreeView.CanDeleteFolder(currentTreeNode)) Then
                                frmMain.miEdit_Delete.Text = "&Delete Folder"
                            End If

                        Case TypedTreeNode.TreeNodeType.DatabaseQuery
                            frmMain.miEdit_Delete.Text = "&Delete Custom Query"

                        Case TypedTreeNode.TreeNodeType.DatabaseConnection
                            frmMain.miEdit_Delete.Text = "&Remove DB Connection"
                    End Select

                    ' Mark the tree node as selected
                    ContextManager.SetDesignerTreeNodeSelected(currentTreeNode, False)
                Else
                    frmMain.miEdit_Delete.Text = "&Delete"
                End If

            Else
                frmMain.miEdit_Delete.Text = "&Delete"
                ' The native focus handle is mapped back to a managed Control so that its type can
                ' be tested.
                hFocus = Win32API.GetFocus()
                wndTemp = Win32API.GetFrameworkControl(hFocus)

                ' Check if focus is on a source edit control; if so, set undo/redo
                If (GetType(EditViewControl).IsInstanceOfType(wndTemp)) Then
                    Dim ctrl As EditViewControl = CType(wndTemp, EditViewControl)
                    ' Undo and Redo mirror the focused source editor's CanUndo and CanRedo. For
                    ' any other focused control they are not touched here before editManager runs.
                    frmMain.EnableOrDisableUndoButton(ctrl.CanUndo)
                    frmMain.EnableOrDisableRedoButton(ctrl.CanRedo)
                End If

                frmMain.editManager.Edit_Popup(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Items are told apart by object identity with the form's own MenuItem fields. An
    ''' editor-handled click still continues to editManager.Menu_Click, while a handled tree
    ''' deletion exits early.
    ''' </summary>
    Public Shared Sub Edit_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim frmMain As Main.MainForm
        Dim miTemp As MenuItem
        Dim currentTreeNode As TypedTreeNode

        frmMain = Main.MainForm.Instance

        ' Check Popup menu item pressed
        If Not IsNothing(frmMain.objWebBrowserControl) AndAlso _
            Not IsNothing(frmMain.objWebBrowserControl.Editor) AndAlso _
            frmMain.objPagePropertiesTabControl.tabpageDesign.Enabled AndAlso _
            frmMain.objPagePropertiesTabControl.tabpageDesign.Visible Then
            ' Check whether the editor is editable
            If (frmMain.objWebBrowserControl.Editor.IsEditable = True) Then
                ' The HTML editor acts only if it exists, the design tab page is both enabled and
                ' visible, and the editor reports IsEditable. Any item not matched below gets no
                ' editor call.
                miTemp = CType(sender, MenuItem)

                If miTemp Is frmMain.miEdit_Redo Then
                    frmMain.objWebBrowserControl.Editor.Redo()
                ElseIf miTemp Is frmMain.miEdit_Undo Then
                    frmMain.objWebBrowserControl.Editor.Undo()
                ElseIf miTemp Is frmMain.miEdit_Cut Then
                    frmMain.objWebBrowserControl.Editor.Cut()
                ElseIf miTemp Is frmMain.miEdit_Copy Then
                    frmMain.objWebBrowserControl.Editor.Copy()
                ElseIf miTemp Is frmMain.miEdit_Paste Then
                    frmMain.objWebBrowserControl.Editor.Paste()
                ElseIf miTemp Is frmMain.miEdit_Delete Then
                    frmMain.objWebBrowserControl.Editor.Delete()
                End If
            End If

        ElseIf Not IsNothing(frmMain.objTreeView) AndAlso frmMain.objTreeView.ContainsFocus Then
            currentTreeNode = frmMain.objTreeView.SelectedNode

            If (Not IsNothing(currentTreeNode)) AndAlso (Not currentTreeNode.IsEditing) Then
                 ' Only Delete is intercepted in the tree. Each handled node type returns at once
                 ' so editManager never also sees the click; other node types fall through to it.
                 If (CType(sender, MenuItem) Is frmMain.miEdit_Delete) Then
                    Select Case currentTreeNode.NodeType
                        Case TypedTreeNode.TreeNodeType.Ascx, _
                            TypedTreeNode.TreeNodeType.Aspx, _
                            TypedTreeNode.TreeNodeType.CSharpCodeBehind, _
                            TypedTreeNode.TreeNodeType.Html, _
                            TypedTreeNode.TreeNodeType.VisualBasicCodeBehind

                            DeletePage()
                            Exit Sub

                        Case TypedTreeNode.TreeNodeType.Folder
                            DeleteFolder()
                            Exit Sub

                        Case TypedTreeNode.TreeNodeType.DatabaseQuery
                            TableHandler.DeleteQuery()
                            Exit Sub

                        Case TypedTreeNode.TreeNodeType.DatabaseConnection
                            TableHandler.DeleteDatabaseConnection()
                            Exit Sub
                    End Select
                End If
            End If
        End If

        ' Call menumgr to handle the menu item
        If Not IsNothing(sender) Then
            ' Reached for every click except a tree deletion handled above.
            frmMain.editManager.Menu_Click(sender, e)
        End If

        ' Update the toolbar state of the editor
        If frmMain.objPagePropertiesTabControl.tabpageDesign.Visible AndAlso _
            frmMain.objPagePropertiesTabControl.tabpageDesign.Enabled AndAlso _
            Not IsNothing(frmMain.objWebBrowserControl.Editor) Then
            ' The same editor conditions are checked again after the click, so the editor's
            ' toolbar reflects whatever the click changed.
            If (frmMain.objWebBrowserControl.Editor.IsEditable = True) Then
                frmMain.objWebBrowserControl.Editor.UpdateToolbarEnableState()
            End If
        End If
    End Sub

    Public Shared Sub EditApplication()
        Dim frmMain As Main.MainForm = Main.MainForm.Instance
        frmMain.objMainTabControl.EditApplication()
    End Sub

    Public Shared Function DeleteClasses() As Boolean
        Dim classPath As String
        Dim result As Boolean = False

        Const WizardName As String = "Delete Class"
        Const iDelete As MessageBoxButtons = MessageBoxButtons.YesNo

        Dim frmMain As Main.MainForm = Main.MainForm.Instance

        Try
            ' The file path comes from the node's Tag. If no node is selected, an exception is
            ' thrown here, caught by the outer Catch and reported, and False is returned.
            Dim currentTreeNode As TypedTreeNode = frmMain.objTreeView.SelectedNode
            classPath = currentTreeNode.Tag
            Dim response As Integer = MessageBox.Show("Are you sure you want to delete " & currentTreeNode.Text & "?", _
               WizardName, iDelete, MessageBoxIcon.Question)

            If response = DialogResult.Yes Then
                Dim defaultCursor As Cursor = Cursor.Current
                Cursor.Current = Cursors.WaitCursor

                Try
                    FileMenuHandler.Save()
                    System.IO.File.Delete(classPath)

                    ' The result is True only when both the save and File.Delete complete.
                    result = True

                Catch ex As Exception
                    DesignerUtilities2.ShowMessage(frmMain, WizardName, " Failed to delete. " + ex.Message)

                    Return result

                Finally
                    ' These events are raised in Finally, so they fire on success and also after a
                    ' failed delete, even when the Catch has already chosen to return False. The
                    ' first passes True as its last argument and the second passes False.
                    If Not frmMain Is Nothing Then
                        Dim args As New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.PageLayout, EntityChangeEventArgs.EntityAction.Deleted, classPath, True)
                        frmMain.MainEntityChangeHandler.RaiseEntityChangeEvent(frmMain, args)

                        args = New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.PageBindings, EntityChangeEventArgs.EntityAction.Deleted, classPath, False)
                        frmMain.MainEntityChangeHandler.RaiseEntityChangeEvent(frmMain, args)
                    End If
                End Try

                Cursor.Current = defaultCursor
            End If

        Catch ex As Exception
            DesignerUtilities2.ShowMessage(frmMain, WizardName, " Failed to delete. " + ex.Message)

            Return result
        End Try

        Return result
    End Function

    ''' <summary>
    ''' The supporting paths are worked out only to list the existing ones in the confirmation. The
    ''' deletion itself is left to FileManager.DeletePage with the layout path.
    ''' </summary>
    Public Shared Function DeletePage() As Boolean
        Dim layoutPath As String
        Dim bindingsPath As String
        Dim designerPath As String
        Dim inproucePath As String
        Dim cbfLayoutPath As String
        Dim controlsPath As String
        Dim frmMain As Main.MainForm = Main.MainForm.Instance
        Dim currentTreeNode As TypedTreeNode = frmMain.objTreeView.SelectedNode
        Dim result As Boolean = False
        Dim codeLanguageExtension As String
        Dim prefix As String
        Dim pagePath As String
        Dim Helperfilename As String
        Dim interfacePath As String
        Dim messageLabel As String

        ' With no selected node nothing is shown and False is returned.
        If Not IsNothing(currentTreeNode) Then
            layoutPath = currentTreeNode.LayoutFile

            ' get the paths of the supporting files
            bindingsPath = FileManager.GetCBFFilePath(layoutPath)
            designerPath = FileManager.GetGenFilePath(layoutPath)
            ' Unassigned String locals are Nothing in VB. Without a generated file, every path
            ' below stays Nothing, and the list skips it.
            If Not IsNothing(designerPath) Then
                codeLanguageExtension = DesignerUtilities.GetCodeLanguageExtension(ApplicationFunctions.GetApplicationCodeLanguage)
                pagePath = Path.GetDirectoryName(designerPath)
                ' For example, a pagePath of C:\site\Orders has "App_Code\" inserted after its
                ' last backslash, giving C:\site\App_Code\Orders.
                controlsPath = pagePath.Insert(pagePath.LastIndexOf("\") + 1, "App_Code\")
                prefix = Path.GetFileNameWithoutExtension(designerPath)
                ' Only .aspx and .ascx files get the two code-behind paths. For any other
                ' generated file both stay Nothing and drop out of the list.
                If designerPath.IndexOf(".aspx") > 0 Then
                    inproucePath = pagePath + "\" + NamingPolicy.GetGenCodeBehindClassName(prefix) + "." + codeLanguageExtension
                    cbfLayoutPath = pagePath + "\" + NamingPolicy.GetSafeCodeBehindClassName(prefix) + ".aspx." + codeLanguageExtension
                ElseIf designerPath.IndexOf(".ascx") > 0 Then
                    inproucePath = pagePath + "\" + NamingPolicy.GetGenCodeBehindClassName(prefix) + "." + codeLanguageExtension
                    cbfLayoutPath = pagePath + "\" + NamingPolicy.GetSafeCodeBehindClassName(prefix) + ".ascx." + codeLanguageExtension
                End If

                Helperfilename = controlsPath + "\" + NamingPolicy.GetSafeCodeBehindClassName(prefix) + ".controls." + codeLanguageExtension

                interfacePath = controlsPath + "\I" + NamingPolicy.GetSafeCodeBehindClassName(prefix) + "." + codeLanguageExtension
            End If

            ' format the files list in the confirm dialog
            Dim sb As New System.Text.StringBuilder
            ' The layout file is always listed, even if it is absent. Every other path appears
            ' only when it is set and the file exists on disk.
            sb.Append("- " & layoutPath & "   (page layout)")

            If (Not IsNothing(bindingsPath) AndAlso File.Exists(bindingsPath)) Then
                sb.Append(Constants.vbCrLf)
                sb.Append("- " & bindingsPath & "   (page properties)")
            End If

            If (Not IsNothing(designerPath) AndAlso File.Exists(designerPath)) Then
                sb.Append(Constants.vbCrLf)
                sb.Append("- " & designerPath & "   (page)")
            End If

            If (Not IsNothing(inproucePath) AndAlso File.Exists(inproucePath)) Then
                sb.Append(Constants.vbCrLf)
                sb.Append("- " & inproucePath & "   (page codebehind)")
            End If

            If (Not IsNothing(cbfLayoutPath) AndAlso File.Exists(cbfLayoutPath)) Then
                sb.Append(Constants.vbCrLf)
                sb.Append("- " & cbfLayoutPath & "   (page safe codebehind)")
            End If

            If (Not IsNothing(Helperfilename) AndAlso File.Exists(Helperfilename)) Then
                sb.Append(Constants.vbCrLf)
                sb.Append("- " & Helperfilename & " (controls)")
            End If

            If (Not IsNothing(interfacePath) AndAlso File.Exists(interfacePath)) Then
                sb.Append(Constants.vbCrLf)
                sb.Append("- " & interfacePath & " (interface)")
            End If
            ' Set the messagebox title
            If currentTreeNode.NodeType = TypedTreeNode.TreeNodeType.Ascx Then
                ' This title is also used for the failure message below.
                messageLabel = "Delete User Control"
            Else
                messageLabel = "Delete Page"
            End If
            ' display the confirm dialog
            Dim response As Integer = MessageBox.Show("Are you sure you want to delete " & currentTreeNode.Text & "?  The following files will be deleted:" & Constants.vbCrLf & Constants.vbCrLf + sb.ToString(), _
                   messageLabel, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If response = DialogResult.Yes Then
                Dim defaultCursor As Cursor = Cursor.Current
                Cursor.Current = Cursors.WaitCursor

                Try
                    FileMenuHandler.Save()
                    ' Pending edits are saved first, and FileManager.DeletePage is given only the
                    ' layout path.
                    FileManager.DeletePage(layoutPath)

                    result = True

                Catch ex As Exception
                    DesignerUtilities2.ShowMessage(frmMain, messageLabel, " Failed to delete. " + ex.Message)

                    Return result

                Finally
                    If Not frmMain Is Nothing Then
                        ' As in DeleteClasses, these events run in Finally, so they are raised
                        ' whether or not the delete succeeded.
                        Dim args As New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.PageLayout, EntityChangeEventArgs.EntityAction.Deleted, layoutPath, True)
                        frmMain.MainEntityChangeHandler.RaiseEntityChangeEvent(frmMain, args)

                        args = New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.PageBindings, EntityChangeEventArgs.EntityAction.Deleted, layoutPath, False)
                        frmMain.MainEntityChangeHandler.RaiseEntityChangeEvent(frmMain, args)
                    End If
                End Try

                Cursor.Current = defaultCursor
            End If
        End If

        Return result
    End Function

    Public Shared Function DeleteFolder() As Boolean
        Dim result As Boolean = False

        Dim frmMain As Main.MainForm = Main.MainForm.Instance
        Dim currentTreeNode As TypedTreeNode = frmMain.objTreeView.SelectedNode


        ' Only folder nodes are handled, and the folder path comes from the node's Tag.
        If Not IsNothing(currentTreeNode) AndAlso _
        (currentTreeNode.NodeType = TypedTreeNode.TreeNodeType.Folder) Then

            Dim response As Integer = MessageBox.Show("Are you sure you want to delete the " & currentTreeNode.Text & " folder and all its contents?", _
            "Delete Folder", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If response = DialogResult.Yes Then
                ' DeleteFolderContents reports and swallows its own errors, so the result is True
                ' once the user confirms, even if some files remained.
                DeleteFolderContents(currentTreeNode.Tag)
                ' Refresh runs however much was deleted. If it exits early because the database
                ' can't be reached or the save fails, the result is still True.
                Refresh()
                result = True
            End If

        End If

        Return result
    End Function

    Private Shared Sub DeleteFolderContents(ByVal folderPath As String)
        ' A folder that doesn't exist is a silent no-op; this also ends the recursion for a
        ' vanished subfolder.
        If Directory.Exists(folderPath) = False Then
            Return
        End If


        Try
            Dim fileName As String
            Dim dirs() As String
            Dim files() As String


            'delete rolepage files first
            files = Directory.GetFiles(folderPath, "*.html")
            ' The .html pages go through FileManager.DeletePage rather than File.Delete. The rest
            ' of the folder is listed again afterwards, so files those calls removed are not
            ' visited twice.
            For Each fileName In files
                ' Each name is rechecked so a page already gone by the time the loop reaches it is
                ' skipped.
                If File.Exists(fileName) Then
                    FileManager.DeletePage(fileName)
                End If
            Next


            'delete the rest of the files
            files = Directory.GetFiles(folderPath)
            For Each fileName In files
                File.Delete(fileName)
            Next

            'recur on subfolders
            dirs = Directory.GetDirectories(folderPath)
            Dim subFolder As String
            ' Subfolders are emptied and removed before this folder, because Directory.Delete
            ' without the recursive flag needs an empty directory.
            For Each subFolder In dirs
                DeleteFolderContents(subFolder)
            Next

            'delete self
            Directory.Delete(folderPath)

        Catch ex As Exception
            ' Errors are handled per level and nothing is rethrown. A failure in a subfolder shows
            ' its own warning and the parent carries on; the parent's Directory.Delete then fails
            ' on the leftover folder and warns as well.
            MessageBox.Show("Error while deleting folder " + folderPath + ". " & ex.Message, _
             "Error Deleting Folder", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub


    Public Shared Sub Refresh()

        Dim frmMain As Main.MainForm = Main.MainForm.Instance
        Dim currentLocale As String

        ' Both guards run before the lock is taken, so an early exit leaves the UI unlocked and
        ' unchanged.
        If Not frmMain.CanConnectToDesignerDatabse() Then
            Exit Sub
        End If

        If Not FileMenuHandler.Save() Then
            Exit Sub
        End If


        Dim statusResult As New StatusDialog

        Try    'Try...Finally block for issuing skinny client unblocking event
            ' From here the UI is locked behind the status dialog, and the Finally below unlocks
            ' it even if a step throws.
            ContextManager.LockDesignerUI(statusResult)

            If Not frmMain Is Nothing Then
                frmMain.objOutputArea.Clear()
            End If
            WebBrowserControl.CleanupTempFiles()

            'remember the current designer locale
            currentLocale = CStr(Designer.SessionState.Item("DesignerUICulture"))

            'clear the schema lookup sessions
            SchemaLookup.RefreshDatabaseConnections()

            'delete all existing open selections and close all open traces
            If Not frmMain Is Nothing Then
                ' A single event of type All with action Added and an empty path is raised,
                ' covering every entity kind at once.
                Dim evArgs As New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.All, EntityChangeEventArgs.EntityAction.Added, "", False)
                frmMain.objMainStatusBar.Text = "Refreshing..."
                frmMain.MainEntityChangeHandler.RaiseEntityChangeEvent(frmMain, evArgs)
                ' The status text is cleared only if no handler replaced it during the event, so a
                ' message set by a handler stays visible.
                If frmMain.objMainStatusBar.Text = "Refreshing..." Then
                    frmMain.objMainStatusBar.Text = ""
                End If

                'clear the application wizard if open
                frmMain.ClearAppWizard()


                'refresh "Insert Standard UI" context menu
                frmMain.RefreshTemplateUiItems()

                'refresh reserved words
                ReservedWords.Instance.RefreshList()
            End If


            ' clean out file cache
            CacheUtils.Flush()


            ' force garbage collection
            System.GC.Collect()

        Finally
            ContextManager.UnLockDesignerUI()
        End Try

    End Sub

End Class
End Namespace
