Namespace CSharpUtilities.MenuManagers

    ''' <summary>
    ''' Runs the standard items of the main window's Edit menu (Undo, Redo, Cut, Copy, Paste,
    ''' Delete, Select All) on the text box that has the focus, and Find, Find Next, Replace and
    ''' Go To on the code editor that has it: Edit_Popup enables each item as the
    ''' focused box allows it, Menu_Click carries the clicked item out. Items are recognised by
    ''' their text; other items are left alone.
    ''' </summary>
    Friend Class EditMenuManager

        Private ReadOnly _editMenu As Menu
        Private ReadOnly _owner As Form

        Friend Sub New(ByVal editMenu As Genghis.Windows.Forms.CoolMenuItem, ByVal owner As Form)
            _editMenu = editMenu
            _owner = owner
        End Sub

        ''' <summary>
        ''' The command an item stands for: its text without accelerator marks, dots and spaces,
        ''' e.g. "Select &amp;All" gives "SELECTALL".
        ''' </summary>
        Friend Shared Function CommandOf(ByVal item As MenuItem) As String
            If item Is Nothing OrElse item.Text Is Nothing Then Return ""
            Return item.Text.Replace("&", "").Replace(".", "").Replace(" ", "").ToUpperInvariant()
        End Function

        Private Function FocusedTextBox() As TextBoxBase
            Dim current As Control = _owner
            Dim container As ContainerControl = TryCast(current, ContainerControl)
            While container IsNot Nothing AndAlso container.ActiveControl IsNot Nothing
                current = container.ActiveControl
                container = TryCast(current, ContainerControl)
            End While
            Return TryCast(current, TextBoxBase)
        End Function

        Friend Sub Edit_Popup(ByVal sender As Object, ByVal e As EventArgs)
            Dim box As TextBoxBase = FocusedTextBox()
            Dim rich As RichTextBox = TryCast(box, RichTextBox)
            For Each item As MenuItem In _editMenu.MenuItems
                Select Case CommandOf(item)
                    Case "UNDO"
                        If CodeViewOf(box) IsNot Nothing Then
                            item.Enabled = CodeViewOf(box).CanUndo
                        Else
                            item.Enabled = box IsNot Nothing AndAlso box.CanUndo
                        End If
                    Case "REDO"
                        If CodeViewOf(box) IsNot Nothing Then
                            item.Enabled = CodeViewOf(box).CanRedo
                        Else
                            item.Enabled = rich IsNot Nothing AndAlso rich.CanRedo
                        End If
                    Case "CUT", "DELETE"
                        item.Enabled = box IsNot Nothing AndAlso Not box.ReadOnly AndAlso box.SelectionLength > 0
                    Case "COPY"
                        item.Enabled = box IsNot Nothing AndAlso box.SelectionLength > 0
                    Case "PASTE"
                        item.Enabled = box IsNot Nothing AndAlso Not box.ReadOnly AndAlso ClipboardHasText()
                    Case "SELECTALL"
                        item.Enabled = box IsNot Nothing AndAlso box.TextLength > 0
                    Case "FIND", "FINDNEXT", "GOTO"
                        item.Enabled = CodeViewOf(box) IsNot Nothing
                    Case "REPLACE"
                        item.Enabled = CodeViewOf(box) IsNot Nothing AndAlso Not box.ReadOnly
                End Select
            Next
        End Sub

        ' The code editor whose text view is the box, or Nothing for any other box.
        Private Shared Function CodeViewOf(ByVal box As TextBoxBase) As Compona.Windows.Forms.SyntaxBoxControl
            If box Is Nothing Then Return Nothing
            Return TryCast(box.Parent, Compona.Windows.Forms.SyntaxBoxControl)
        End Function

        Friend Sub Menu_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim box As TextBoxBase = FocusedTextBox()
            If box Is Nothing Then Return
            Select Case CommandOf(TryCast(sender, MenuItem))
                Case "UNDO"
                    If CodeViewOf(box) IsNot Nothing Then
                        CodeViewOf(box).Undo()
                    Else
                        box.Undo()
                    End If
                Case "REDO"
                    Dim rich As RichTextBox = TryCast(box, RichTextBox)
                    If CodeViewOf(box) IsNot Nothing Then
                        CodeViewOf(box).Redo()
                    ElseIf rich IsNot Nothing Then
                        rich.Redo()
                    End If
                Case "CUT"
                    box.Cut()
                Case "COPY"
                    box.Copy()
                Case "PASTE"
                    box.Paste()
                Case "DELETE"
                    If Not box.ReadOnly Then box.SelectedText = ""
                Case "SELECTALL"
                    box.SelectAll()
                Case "FIND"
                    If CodeViewOf(box) IsNot Nothing Then CodeViewOf(box).ShowFind()
                Case "FINDNEXT"
                    If CodeViewOf(box) IsNot Nothing Then CodeViewOf(box).FindNext()
                Case "REPLACE"
                    If CodeViewOf(box) IsNot Nothing AndAlso Not box.ReadOnly Then CodeViewOf(box).ShowReplace()
                Case "GOTO"
                    If CodeViewOf(box) IsNot Nothing Then CodeViewOf(box).ShowGotoLine()
            End Select
        End Sub

        Private Shared Function ClipboardHasText() As Boolean
            Try
                Return Clipboard.ContainsText()
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
