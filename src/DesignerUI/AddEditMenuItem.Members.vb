Namespace DesignerUI
Partial Friend Class MenuItemForm

    ''' <summary>
    ''' OK is offered only while the menu item has a name.
    ''' </summary>
    Private Sub MenuNameTextBox_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        OkButton.Enabled = MenuNameTextBox.Text.Trim() <> ""
    End Sub

    ''' <summary>
    ''' Picking a page file fills the redirect URL with its path in the tree, and a still empty
    ''' menu name with the text MakeMenuTextFromUrl makes of the file name.
    ''' </summary>
    Private Sub UserFilesTree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        If e.Node Is Nothing OrElse e.Node.Nodes.Count > 0 Then Return
        RedirectUrlTextBox.Text = e.Node.FullPath.Replace(UserFilesTree.PathSeparator, "/")
        If MenuNameTextBox.Text.Trim() = "" Then MenuNameTextBox.Text = MakeMenuTextFromUrl(e.Node.Text)
        OkButton.Enabled = MenuNameTextBox.Text.Trim() <> ""
    End Sub

    ''' <summary>
    ''' A double-click on a page file takes it and confirms the dialog.
    ''' </summary>
    Private Sub UserFilesTree_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim node As TreeNode = UserFilesTree.SelectedNode
        If node IsNot Nothing AndAlso node.Nodes.Count = 0 AndAlso OkButton.Enabled Then OkButton_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Writes the name and redirect URL into MenuEntry, creating the entry for a new menu item.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If MenuEntry Is Nothing Then
            MenuEntry = New PageMenuEntry(MenuNameTextBox.Text.Trim(), RedirectUrlTextBox.Text.Trim(), "")
        Else
            MenuEntry.PageName = MenuNameTextBox.Text.Trim()
            MenuEntry.PageRedirectUrl = RedirectUrlTextBox.Text.Trim()
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
