Namespace DesignerUI
Partial Friend Class CookieSettingsForm

    ''' <summary>
    ''' Fills the choices of the role manager cookie settings and shows the ASP.NET defaults of the
    ''' roleManager element: .ASPXROLES, 30 minutes, path /, protection All, sliding expiration,
    ''' no SSL, no persistent cookie, roles not cached in the cookie, 25 cached roles.
    ''' </summary>
    Private Sub InitializeDialog()
        For Each box As ComboBox In New ComboBox() {cbxCookieRequireSSL, cbxCookieSlidingExpiration, cbxCreatePersistentCookie, cbxCacheRolesInCookie}
            box.DropDownStyle = ComboBoxStyle.DropDownList
            box.Items.Clear()
            box.Items.AddRange(New Object() {TrueText, FalseText})
        Next
        cbxCookieProtection.DropDownStyle = ComboBoxStyle.DropDownList
        cbxCookieProtection.Items.Clear()
        cbxCookieProtection.Items.AddRange(New Object() {"All", "Encryption", "Validation", "None"})

        tbxCookieName.Text = ".ASPXROLES"
        tbxCookieTimeout.Text = "30"
        tbxCookiePath.Text = "/"
        tbxDomain.Text = ""
        tbxMaxCachedResults.Text = "25"
        cbxCookieProtection.SelectedItem = "All"
        cbxCookieSlidingExpiration.SelectedItem = TrueText
        cbxCookieRequireSSL.SelectedItem = FalseText
        cbxCreatePersistentCookie.SelectedItem = FalseText
        cbxCacheRolesInCookie.SelectedItem = FalseText
        IsLoaded = True
    End Sub

End Class
End Namespace
