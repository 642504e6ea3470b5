Namespace DesignerUI
Partial Friend Class MenuItemForm

    ''' <summary>
    ''' The add/edit menu item dialog of the menu step: menuProps is the item being edited, or
    ''' Nothing for a new one; callingItem is the menu item it was opened from, if any.
    ''' </summary>
    Friend Sub New(ByVal menuProps As Designer.MenuProperties, ByVal callingItem As Dialogs.MenuItemModel)
        Me.New()
        CallingMenuItem = callingItem
        If menuProps IsNot Nothing Then
            MenuEntry = New PageMenuEntry(menuProps.MenuText, menuProps.RedirectURL, "")
            MenuNameTextBox.Text = menuProps.MenuText
            RedirectUrlTextBox.Text = menuProps.RedirectURL
        End If
        OkButton.Enabled = MenuNameTextBox.Text.Trim() <> ""
    End Sub

    ''' <summary>The menu item as the dialog left it; Nothing until it has an entry.</summary>
    Friend ReadOnly Property MenuProps() As Designer.MenuProperties
        Get
            If MenuEntry Is Nothing Then Return Nothing
            Return New Designer.MenuProperties(MenuEntry.PageName, MenuEntry.PageRedirectUrl)
        End Get
    End Property

End Class
End Namespace
