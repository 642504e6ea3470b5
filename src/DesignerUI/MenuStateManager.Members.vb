Namespace DesignerUI

Partial Friend Class MenuStateManager

    Private Shared WaitDialogValue As ProgressDialog

    ''' <summary>
    ''' The six application items of the main window follow enable; without a main window only the
    ''' caller's choice is lost.
    ''' </summary>
    Friend Shared Sub EnableApplicationMenus(ByVal enable As Boolean)
        If Main.MainForm.Instance Is Nothing Then Return
        If enable Then
            EnableMenuItems(Main.MainForm.Instance)
        Else
            DisableMenuItems(Main.MainForm.Instance)
        End If
    End Sub

    Friend Shared Sub DisableApplicationMenus()
        EnableApplicationMenus(False)
    End Sub

    Friend Shared Sub SetEditLockState(ByVal locked As Boolean)
        MenuLockFlag = locked
    End Sub

    Friend Shared Sub ClearSaveState()
        SaveStateValue = SaveState.Disabled
    End Sub

    ''' <summary>
    ''' Shows a wait dialog (a new one when dialog is Nothing) with the wait cursor until
    ''' WaitClose. dialog is set to the dialog shown.
    ''' </summary>
    Friend Shared Sub WaitOpen(ByRef dialog As ProgressDialog)
        If dialog Is Nothing Then dialog = New ProgressDialog()
        WaitDialogValue = dialog
        Cursor.Current = Cursors.WaitCursor
        dialog.Show()
        Application.DoEvents()
    End Sub

    Friend Shared Sub WaitClose()
        If WaitDialogValue IsNot Nothing Then
            WaitDialogValue.Close()
            WaitDialogValue = Nothing
        End If
        Cursor.Current = Cursors.Default
    End Sub

End Class

End Namespace
