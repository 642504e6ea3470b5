' Keeps shared menu state and switches the application menus on or off depending on whether the
' designer context has an application short name.
Namespace DesignerUI

Partial Friend Class MenuStateManager

    Friend Shared MenuLockFlag As Boolean
    Friend Shared SaveStateValue As SaveState

    Friend Shared ReadOnly Property MenuLocked() As Boolean
        Get
            Return MenuLockFlag
        End Get
    End Property

    Friend Shared ReadOnly Property CurrentSaveState() As SaveState
        Get
            Return SaveStateValue
        End Get
    End Property

    ''' <summary>
    ''' The menus follow HasApplicationShortName at the moment of the call, so a later change shows
    ''' only after another refresh.
    ''' </summary>
    Friend Shared Sub RefreshMenuState()
        If Designer.DesignerContext.HasApplicationShortName() Then
            EnableApplicationMenus(True)
        Else
            DisableApplicationMenus()
        End If
    End Sub

    ''' <summary>
    ''' Turns off the same six MainForm items that EnableMenuItems turns on. Keep both lists
    ''' identical so disabling and enabling stay symmetric.
    ''' </summary>
    Private Shared Sub DisableMenuItems(ByVal designerForm As Main.MainForm)
        designerForm.ClickMenuItem21.Enabled = False
        designerForm.ClickMenuItem22.Enabled = False
        designerForm.ClickMenuItem23.Enabled = False
        designerForm.ClickMenuItem13.Enabled = False
        designerForm.ClickMenuItem15.Enabled = False
        designerForm.ClickMenuItem16.Enabled = False
    End Sub

    Private Shared Sub EnableMenuItems(ByVal designerForm As Main.MainForm)
        designerForm.ClickMenuItem21.Enabled = True
        designerForm.ClickMenuItem22.Enabled = True
        designerForm.ClickMenuItem23.Enabled = True
        designerForm.ClickMenuItem13.Enabled = True
        designerForm.ClickMenuItem15.Enabled = True
        designerForm.ClickMenuItem16.Enabled = True
    End Sub

    ''' <summary>
    ''' ClearEditLock and SetEditLock differ only in the value they pass to SetEditLockState.
    ''' </summary>
    Friend Shared Sub ClearEditLock()
        SetEditLockState(False)
    End Sub

    Friend Shared Sub SetEditLock()
        SetEditLockState(True)
    End Sub

    Friend Shared Sub ResetEditState()
        ClearSaveState()
    End Sub

    ''' <summary>
    ''' Disabled is 0, which is also the value of the uninitialised SaveStateValue field before
    ''' anything assigns it.
    ''' </summary>
    Friend Enum SaveState As Integer
        Disabled = 0
        FileEditInProgress = 1
        DatabaseEditInProgress = 2
    End Enum

End Class ' Class MenuStateManager

End Namespace
