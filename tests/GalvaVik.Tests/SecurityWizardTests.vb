Imports System.IO
Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI

Public Class SecurityWizardTests

    Private Shared Function TempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "rbs-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ' The "Grant access to" panel of the page security step gives the code the wizard writes into
    ' each selected page's LoginRequired attribute, and reads it back from a page layout.
    <Fact>
    Public Sub GrantAccessPanelGivesThePermissionCodeOfTheChoice()
        Using panel As New SecuritySettings()
            panel.InitializeRadioButtons()
            Assert.Equal("", panel.GetRequiredRolesFromUI())
            panel.rbtnSignedIn.Checked = True
            Assert.Equal("NOT_ANONYMOUS", panel.GetRequiredRolesFromUI())
            panel.rbtnSpecificRoles.Checked = True
            Assert.Equal("NO_ACCESS", panel.GetRequiredRolesFromUI())
            panel.lbxRoles.Items.AddRange(New Object() {"Admin", "Guest", "Sales"})
            panel.lbxRoles.SetItemChecked(0, True)
            panel.lbxRoles.SetItemChecked(2, True)
            Assert.Equal("Admin;Sales", panel.GetRequiredRolesFromUI())
            Assert.Equal("Admin;Sales", panel.ResolveValue("<html><BaseClasses:BasePageSettings runat=""server"" LoginRequired=""Admin;Sales"" /></html>"))
        End Using
    End Sub

    ' The sign-in step reads the stored page back into folder and name, finds its menu text in the
    ' menu's site map and accepts only folders inside the application.
    <Fact>
    Public Sub SignInPageIsFoundInTheApplicationAndItsMenu()
        Dim app As String = TempFolder()
        Directory.CreateDirectory(Path.Combine(app, "Security"))
        File.WriteAllText(Path.Combine(app, "Menu.sitemap"), "<siteMap><siteMapNode title=""Home"" url=""Default.aspx""><siteMapNode title=""Log In"" url=""../Security/SignIn.aspx"" /></siteMapNode></siteMap>")
        SessionState.Item("AppDirectory") = app
        Try
            AppInfoSettings.Current.SetOptionValue("DefaultMenuLocation", "Menu.html", Nothing)
            Dim folder As String = Nothing
            Dim name As String = Nothing
            RoleBasedSecurityWizardUtils.InferPageProperties("Security/SignIn.aspx", folder, name)
            Assert.Equal(Path.Combine(app, "Security"), folder)
            Assert.Equal("SignIn", name)
            Assert.Equal("Log In", RoleBasedSecurityWizardUtils.GetMenuText(Path.Combine(folder, name) & ".aspx"))
            Assert.Null(RoleBasedSecurityWizardUtils.GetMenuText(Path.Combine(app, "Other.aspx")))
            Assert.True(RoleBasedSecurityWizardUtils.ValidateTargetFolder(folder))
            Assert.False(RoleBasedSecurityWizardUtils.ValidateTargetFolder(Path.GetTempPath()))
            Assert.False(RoleBasedSecurityWizardUtils.ValidateTargetFolder(Path.Combine(app, "Missing")))
        Finally
            SessionState.Remove("AppDirectory")
        End Try
    End Sub

    ' The user table step guesses the user name, password and user ID fields of a new table and
    ' reads each back as the ListItem it stores.
    <Fact>
    Public Sub UserTableFieldsAreGuessedFromTheirNames()
        Dim fields As New ArrayList(New String() {"Pwd", "EMail", "ID", "UserID", "Created"})
        Using userName As New ComboBox(), password As New ComboBox(), userId As New ComboBox()
            RoleBasedSecurityWizardUtils.PopulateFieldList(fields, userName, True, True)
            RoleBasedSecurityWizardUtils.PopulateFieldList(fields, password, True, True)
            RoleBasedSecurityWizardUtils.PopulateFieldList(fields, userId, False, True)
            RoleBasedSecurityWizardUtils.FindLikelyUserNameField(userName)
            RoleBasedSecurityWizardUtils.FindLikelyPasswordField(password)
            RoleBasedSecurityWizardUtils.FindLikelyUserIDField(userId)
            Assert.Equal("EMail", CType(userName.SelectedItem, System.Web.UI.WebControls.ListItem).Value)
            Assert.Equal("Pwd", CType(password.SelectedItem, System.Web.UI.WebControls.ListItem).Value)
            Assert.Equal("UserID", CType(userId.SelectedItem, System.Web.UI.WebControls.ListItem).Value)
        End Using
    End Sub

    ' A page permission is kept tagged by role store (<AM> AzMan, <WUG> Windows groups); each
    ' permission panel reads only the roles of its own store.
    <Fact>
    Public Sub EachPermissionPanelReadsTheRolesOfItsOwnStore()
        Dim routes As IronSecurityPermissionsBase = New IronRoutePermissions()
        Dim dataAccess As IronSecurityPermissionsBase = New IronDataAccessPermissions()
        Assert.Equal("Admin;Sales", routes.ExtractRoles("<AM>Admin;Sales</AM>"))
        Assert.Equal("", dataAccess.ExtractRoles("<AM>Admin;Sales</AM>"))
        Assert.Equal("SHOP\Staff", dataAccess.ExtractRoles("<WUG>SHOP\Staff</WUG>"))
        Assert.Equal("", routes.ExtractRoles("<WUG>SHOP\Staff</WUG>"))
    End Sub

End Class
