Imports System.IO
Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI

''' <summary>
''' End-to-end tests drive the security wizard inside the designer's main form against fresh test
''' databases. The remaining tests check the wizard's helpers one by one.
''' </summary>
Public Class SecurityWizardTests

    Private Shared Function TempFolder() As String
        ' Each call returns a new, empty folder with a GUID in its name.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "rbs-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ' Tools > Role-Based Security (MainForm.ShowSecurityWizard) on an application with a MariaDB
    ' connection: the wizard starts at the security type; a database table of users leads
    ' through User, Roles, Pages, Sign In and Sign Out, and Finish writes the security settings
    ' into Web.config and the Sign In and Sign Out pages from the theme's templates. The Pages
    ' step lists a page not built yet (its layout) and the roles of the roles table; the page
    ' permission set there is written into the page; the wizard opened again shows the roles table.
    <Fact>
    Public Sub SecurityWizardWalkedToFinishWritesWebConfigAndSignInPages()
        ' A Users table and a UserRoles table keyed to it. One user holds roles 7 and 9, and the
        ' Pages step is expected to list exactly those roles.
        Dim database As String = NewDatabase("CREATE TABLE Users (UserID INT PRIMARY KEY, UserName VARCHAR(50), Password VARCHAR(50), Email VARCHAR(100))",
                                             "CREATE TABLE UserRoles (UserID INT, RoleID INT, PRIMARY KEY (UserID, RoleID), FOREIGN KEY (UserID) REFERENCES Users(UserID))",
                                             "INSERT INTO Users VALUES (1, 'ann', 'pw', 'ann@shop.org')",
                                             "INSERT INTO UserRoles VALUES (1, 7), (1, 9)")
        Dim app As String = TempFolder()
        Dim messages As New List(Of String)
        Dim connection As BaseClasses.Configuration.DatabaseConnection = TestDatabases.MySqlConnection("DatabaseShop", database)
        ' The layout returned here is the unbuilt page. The last assert reads it to find the
        ' permission that Finish wrote.
        Dim layout As String = ShopWithUnbuiltPage(app, connection)
        Dim pages As New List(Of String)
        Dim roles As New List(Of String)
        Dim reopenedRolesTable As String = Nothing
        Dim stepNames As New List(Of String)
        ' The walk runs on timer ticks. It catches any exception into failure, and the asserts run
        ' after the form is gone, so a failed step shows up with its full stack in Assert.True's
        ' message.
        Dim failure As String = Nothing
        Using form As New Main.MainForm(New String() {})
            ' The application is opened before the form is shown and its tree refreshed.
            Assert.True(DesignerContext.OpenApplicationDirectory(app, Nothing))
            form.Show()
            form.objTreeView.RefreshRoot("")
            ' The same walk runs twice. A non-empty stepNames marks the second run, in which the
            ' first run's choices must still be there.
            Dim walk As Action(Of RoleBasedSecurityWizard) = Sub(wizard)
                                        Try
                                            If stepNames.Count > 0 Then
                                                ' Opened again: the security type and user table are kept; the roles step shows its table.
                                                CType(wizard.WizardNextButton, Button).PerformClick()
                                                ' Two Nexts go from the security type, past the kept
                                                ' user table, to the roles step, with nothing chosen
                                                ' on the way.
                                                CType(wizard.WizardNextButton, Button).PerformClick()
                                                Dim reopenedStep As RolesTableStep = TryCast(wizard.GetCurrentStep(), RolesTableStep)
                                                ' If the step reached is not the roles step,
                                                ' reopenedRolesTable stays Nothing and the final
                                                ' assert reports it.
                                                If reopenedStep IsNot Nothing Then reopenedRolesTable = reopenedStep.tblDBGroup.cmbTable.Text
                                                Return
                                            End If
                                            Dim securityStep As SecurityModeStep = CType(wizard.GetCurrentStep(), SecurityModeStep)
                                            ' Role-based security with roles of the application's
                                            ' own, which is what leads through the user and roles
                                            ' table steps.
                                            securityStep.rbtnRoleBasedSecurity.Checked = True
                                            securityStep.rbtnProprietoryRoles.Checked = True
                                            Dim nextButton As Button = CType(wizard.WizardNextButton, Button)
                                            ' Each pass records the step's name, picks the tables
                                            ' if the step asks for them, and sets permissions on
                                            ' the Pages step. It then moves on while Next is
                                            ' enabled. The bound of nine names stops the loop if
                                            ' Next never turns off; in the expected run it exits
                                            ' on Step6, where Next is disabled.
                                            Do
                                                stepNames.Add(wizard.GetCurrentStep().Name)
                                                ChooseUsersAndRolesTables(wizard)
                                                Dim pagesStep As PagesSecurityStep = TryCast(wizard.GetCurrentStep(), PagesSecurityStep)
                                                If pagesStep IsNot Nothing Then
                                                    ' Each row of the grid's view names one page, for
                                                    ' example ShowOrders.aspx.
                                                    For Each row As DataRowView In CType(pagesStep.dgPages.DataSource, DataView)
                                                        pages.Add(CStr(row("PageName")))
                                                    Next
                                                    For Each role As Object In pagesStep.SecuritySettings1.lbxRoles.Items
                                                        roles.Add(role.ToString())
                                                    Next
                                                    ' Selects all pages and chooses signed-in users. Set
                                                    ' then applies that permission to the selected rows.
                                                    pagesStep.chkSelectAll.Checked = True
                                                    pagesStep.SecuritySettings1.rbtnSignedIn.Checked = True
                                                    pagesStep.btnSet.PerformClick()
                                                End If
                                                If Not nextButton.Enabled Then Exit Do
                                                nextButton.PerformClick()
                                            Loop Until stepNames.Count > 8
                                            ' A Finish that failed leaves the dialog open (closed by WalkSecurityWizard); the asserts below tell why.
                                            CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                                        Catch ex As Exception
                                            failure = ex.ToString()
                                        End Try
                                    End Sub
            ' The first walk goes through Finish. The second walk reopens the wizard only to read
            ' the roles table it shows.
            WalkSecurityWizard(form, messages, walk)
            WalkSecurityWizard(form, messages, walk)
        End Using
        Try
            Assert.True(failure Is Nothing, failure)
            Assert.Empty(messages)
            Assert.Equal(New String() {"Step0", "Step1", "Step2", "Step3", "Step4", "Step5", "Step6"}, stepNames.ToArray())
            Dim settings As String = File.ReadAllText(Path.Combine(app, "Web.config"))
            Assert.Contains("key=""ProprietorySecurity"" value=""ProprietorySecurity""", settings)
            Assert.Contains("key=""ProprietoryRoles"" value=""ProprietoryRoles""", settings)
            ' The user table class is written as namespace, table class, then assembly, from
            ' AppInfo's Namespace Shop: "Shop.UsersTable,Shop".
            Assert.Contains("key=""UserIdentityTableClassName"" value=""Shop.UsersTable,Shop""", settings)
            ' The Login value is the sign-in page's path relative to the application, with a
            ' forward slash.
            Assert.Contains("key=""Login"" value=""Security/SignIn.aspx""", settings)
            Dim signIn As String = File.ReadAllText(Path.Combine(app, "Security", "SignIn.html"))
            Assert.Contains("<GEN:CONTROL NAME=""PageHeader"" />", signIn)
            Assert.Contains("<GEN:TEXTBOX NAME=""Password"" />", signIn)
            Assert.Contains("<GEN:PUSHBUTTON NAME=""OKButton"" />", File.ReadAllText(Path.Combine(app, "Security", "SignOut.html")))
            ' The roles table is kept in the designer's application settings, which is what the
            ' second run finds.
            Assert.Equal("UserRoles", DesignerApplicationSettings.Current.RolesTable)
            Assert.Equal(New String() {"ShowOrders.aspx"}, pages.ToArray())
            Assert.Equal(New String() {"7", "9"}, roles.ToArray())
            Assert.Equal("UserRoles", reopenedRolesTable)
            ' NOT_ANONYMOUS is the code the grant panel gives for signed-in users.
            Assert.Contains("LoginRequired=""NOT_ANONYMOUS""", File.ReadAllText(layout))
        Finally
            SessionState.Remove("AppDirectory")
            ' The database is dropped and the folder deleted in Finally, after the asserts, so a
            ' failing assert still cleans up.
            ExecuteSql(Nothing, "DROP DATABASE IF EXISTS " & database)
            Directory.Delete(app, True)
        End Try
    End Sub

    ' A database table of users and no roles: on the Pages step one click on a page's box ticks it,
    ' as a user clicks it (the mouse is on the box and the grid gets the button's down and up);
    ' "Signed-in users" can be clicked (the wizard has no roles table there); Set, pressed as a
    ' user presses it (the grid loses the focus), and Finish write it into that page.
    <Fact>
    Public Sub SignedInUsersCanBeChosenWithoutARolesTable()
        ' A users table only, with no roles table, in the new database.
        Dim database As String = NewDatabase("CREATE TABLE Users (UserID INT PRIMARY KEY, UserName VARCHAR(50), Password VARCHAR(50))")
        Dim app As String = TempFolder()
        Dim messages As New List(Of String)
        Dim connection As BaseClasses.Configuration.DatabaseConnection = TestDatabases.MySqlConnection("DatabaseShop", database)
        Dim layout As String = ShopWithUnbuiltPage(app, connection)
        ' A second page, listed first (EditOrders.aspx), so the box clicked is not the grid's current cell.
        File.Copy(layout, Path.Combine(app, "Orders", "EditOrders.html"))
        File.WriteAllText(Path.Combine(app, "Orders", "EditOrders.xml"), "<ComponentDefinition><Self GenerateDirectory=""Orders"" Name=""EditOrders"" Layout=""Orders\EditOrders.html"" Type=""Page"" /></ComponentDefinition>")
        Dim failure As String = Nothing
        ' WndProc is protected on Control. Reflection lets the test hand mouse messages straight
        ' to the grid and the button, as the message loop would.
        Dim wndProc As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim click As Action(Of Control, Drawing.Point) = Sub(target, point)
                                                              ' The cursor is moved onto the point, and pending
                                                              ' messages are run, before the click. Code that
                                                              ' reads the mouse position during the click then
                                                              ' finds it on the target.
                                                              Cursor.Position = target.PointToScreen(point)
                                                              Application.DoEvents()
                                                              ' The lParam packs the client point with Y in the
                                                              ' high 16 bits and X in the low 16. For example,
                                                              ' (40, 12) becomes 12 × 65536 + 40 = 786472.
                                                              Dim position As New IntPtr((point.Y << 16) Or point.X)
                                                              ' &H201 with wParam 1 (left button held) is followed
                                                              ' by &H202 with no buttons: the Win32 left-button
                                                              ' down and up messages.
                                                              wndProc.Invoke(target, New Object() {Message.Create(target.Handle, &H201, New IntPtr(1), position)})
                                                              wndProc.Invoke(target, New Object() {Message.Create(target.Handle, &H202, IntPtr.Zero, position)})
                                                              Application.DoEvents()
                                                          End Sub
        Using form As New Main.MainForm(New String() {})
            Assert.True(DesignerContext.OpenApplicationDirectory(app, Nothing))
            form.Show()
            form.objTreeView.RefreshRoot("")
            WalkSecurityWizard(form, messages, Sub(wizard)
                                                   Try
                                                       Dim securityStep As SecurityModeStep = CType(wizard.GetCurrentStep(), SecurityModeStep)
                                                       securityStep.rbtnRoleBasedSecurity.Checked = True
                                                       ' Role-based security with no roles, so the wizard
                                                       ' has no roles table to show.
                                                       securityStep.rbtnNoneRoles.Checked = True
                                                       Dim nextButton As Button = CType(wizard.WizardNextButton, Button)
                                                       Do
                                                           ChooseUsersAndRolesTables(wizard)
                                                           Dim pagesStep As PagesSecurityStep = TryCast(wizard.GetCurrentStep(), PagesSecurityStep)
                                                           If pagesStep IsNot Nothing Then
                                                               ' Bounds of column 1 in row 0, the first listed
                                                               ' page.
                                                               Dim box As Drawing.Rectangle = pagesStep.dgPages.GetCellBounds(1, 0)
                                                               ' Clicks the cell's centre. Integer division keeps
                                                               ' the point on whole pixels.
                                                               click(pagesStep.dgPages, New Drawing.Point(box.X + box.Width \ 2, box.Y + box.Height \ 2))
                                                               ' A greyed button is not taken (.NET's PerformClick asks CanSelect; Mono's does not).
                                                               If pagesStep.SecuritySettings1.rbtnSignedIn.CanSelect Then pagesStep.SecuritySettings1.rbtnSignedIn.PerformClick()
                                                               ' (5, 5) lies inside the Set button's client area.
                                                               click(pagesStep.btnSet, New Drawing.Point(5, 5))
                                                           End If
                                                           If Not nextButton.Enabled Then Exit Do
                                                           nextButton.PerformClick()
                                                       Loop Until TypeOf wizard.GetCurrentStep() Is RBSFinishStep
                                                       CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                                                   Catch ex As Exception
                                                       failure = ex.ToString()
                                                   End Try
                                               End Sub)
        End Using
        Try
            Assert.True(failure Is Nothing, failure)
            Assert.Empty(messages)
            Assert.Contains("LoginRequired=""NOT_ANONYMOUS""", File.ReadAllText(layout))
        Finally
            SessionState.Remove("AppDirectory")
            ExecuteSql(Nothing, "DROP DATABASE IF EXISTS " & database)
            Directory.Delete(app, True)
        End Try
    End Sub

    ' Windows sign-in, two folders each with a page ShowOrders not built yet: the Pages step lists
    ' both, and the permission Set for all pages and Finish are written into each.
    <Fact>
    Public Sub PagesOfOneNameInTwoFoldersAreBothListedAndSet()
        ' A database with no tables. Windows sign-in needs no user table, but the application
        ' still gets a connection.
        Dim database As String = NewDatabase()
        Dim app As String = TempFolder()
        Dim messages As New List(Of String)
        Dim layout As String = ShopWithUnbuiltPage(app, TestDatabases.MySqlConnection("DatabaseShop", database))
        ' A second ShowOrders in Archive, with its own definition pointing to the Archive folder,
        ' so two pages share one name.
        Dim archived As String = Path.Combine(app, "Archive", "ShowOrders.html")
        Directory.CreateDirectory(Path.GetDirectoryName(archived))
        File.Copy(layout, archived)
        File.WriteAllText(Path.ChangeExtension(archived, ".xml"), "<ComponentDefinition><Self GenerateDirectory=""Archive"" Name=""ShowOrders"" Layout=""Archive\ShowOrders.html"" Type=""Page"" /></ComponentDefinition>")
        Dim pages As New List(Of String)
        Dim failure As String = Nothing
        Using form As New Main.MainForm(New String() {})
            Assert.True(DesignerContext.OpenApplicationDirectory(app, Nothing))
            form.Show()
            form.objTreeView.RefreshRoot("")
            WalkSecurityWizard(form, messages, Sub(wizard)
                                                   Try
                                                       CType(wizard.GetCurrentStep(), SecurityModeStep).rbtnWindowsSecurity.Checked = True
                                                       ' With Windows security, a single Next leads from
                                                       ' the security type straight to the Pages step, as
                                                       ' the cast below expects.
                                                       CType(wizard.WizardNextButton, Button).PerformClick()
                                                       Dim pagesStep As PagesSecurityStep = CType(wizard.GetCurrentStep(), PagesSecurityStep)
                                                       For Each row As DataRowView In CType(pagesStep.dgPages.DataSource, DataView)
                                                           ' FolderName holds the page's path relative to the
                                                           ' application, such as Archive\ShowOrders.aspx,
                                                           ' which tells the two pages apart.
                                                           pages.Add(CStr(row("FolderName")))
                                                       Next
                                                       pagesStep.chkSelectAll.Checked = True
                                                       pagesStep.SecuritySettings1.rbtnSignedIn.Checked = True
                                                       pagesStep.btnSet.PerformClick()
                                                       ' One Next past the Pages step, then Finish.
                                                       CType(wizard.WizardNextButton, Button).PerformClick()
                                                       CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                                                   Catch ex As Exception
                                                       failure = ex.ToString()
                                                   End Try
                                               End Sub)
        End Using
        Try
            Assert.True(failure Is Nothing, failure)
            Assert.Empty(messages)
            Assert.Equal(2, pages.Count)
            Assert.Contains(Path.Combine("Archive", "ShowOrders.aspx"), pages)
            Assert.Contains("LoginRequired=""NOT_ANONYMOUS""", File.ReadAllText(layout))
            Assert.Contains("LoginRequired=""NOT_ANONYMOUS""", File.ReadAllText(archived))
        Finally
            SessionState.Remove("AppDirectory")
            ExecuteSql(Nothing, "DROP DATABASE IF EXISTS " & database)
            Directory.Delete(app, True)
        End Try
    End Sub

    ' A database table of users whose definition file was left empty (as a crash leaves it):
    ' Finish cannot mark the table as the user table, says so and stays open, and writes no user
    ' table into Web.config.
    <Fact>
    Public Sub FinishThatCannotMarkTheUserTableSaysSoAndWritesNoSettings()
        Dim database As String = NewDatabase("CREATE TABLE Users (UserID INT PRIMARY KEY, UserName VARCHAR(50), Password VARCHAR(50))")
        Dim app As String = TempFolder()
        Dim messages As New List(Of String)
        ShopWithUnbuiltPage(app, TestDatabases.MySqlConnection("DatabaseShop", database))
        Dim failure As String = Nothing
        Using form As New Main.MainForm(New String() {})
            Assert.True(DesignerContext.OpenApplicationDirectory(app, Nothing))
            ' Once the application is open, the file the designer keeps for the Users table is
            ' emptied, before the wizard runs.
            File.WriteAllText(DesignerUtilities.GetDataAccessPath("", NameFormatter.GetTableFileName("Users")), "")
            form.Show()
            form.objTreeView.RefreshRoot("")
            WalkSecurityWizard(form, messages, Sub(wizard)
                                                   Try
                                                       Dim securityStep As SecurityModeStep = CType(wizard.GetCurrentStep(), SecurityModeStep)
                                                       securityStep.rbtnRoleBasedSecurity.Checked = True
                                                       securityStep.rbtnNoneRoles.Checked = True
                                                       ' Here Next is clicked without checking whether it
                                                       ' is enabled, until the finish step is reached.
                                                       Do
                                                           ChooseUsersAndRolesTables(wizard)
                                                           CType(wizard.WizardNextButton, Button).PerformClick()
                                                       Loop Until TypeOf wizard.GetCurrentStep() Is RBSFinishStep
                                                       CType(wizard.Controls.Find("finish", True)(0), Button).PerformClick()
                                                   Catch ex As Exception
                                                       failure = ex.ToString()
                                                   End Try
                                               End Sub)
        End Using
        Try
            Assert.True(failure Is Nothing, failure)
            ' The watchdog noted exactly one message box during the walk, carrying this text.
            Assert.Equal(New String() {"Error Saving Configuration"}, messages.ToArray())
            ' The failed Finish leaves Web.config without the user table key.
            Assert.DoesNotContain("UserIdentityTableClassName", File.ReadAllText(Path.Combine(app, "Web.config")))
        Finally
            SessionState.Remove("AppDirectory")
            ExecuteSql(Nothing, "DROP DATABASE IF EXISTS " & database)
            Directory.Delete(app, True)
        End Try
    End Sub

    ' Users and roles chosen in one database and the Pages step shown, then from the breadcrumbs
    ' the User step's table changed to one in another database, not linked, and the Pages step
    ' shown again: it reads that user table from the User step's database.
    <Fact>
    Public Sub PagesStepReadsTheUserTableFromTheUserStepsDatabase()
        Dim shopDatabase As String = NewDatabase("CREATE TABLE Users (UserID INT PRIMARY KEY, UserName VARCHAR(50), Password VARCHAR(50))",
                                                 "CREATE TABLE UserRoles (UserID INT, RoleID INT, PRIMARY KEY (UserID, RoleID), FOREIGN KEY (UserID) REFERENCES Users(UserID))")
        Dim membersDatabase As String = NewDatabase("CREATE TABLE Members (MemberID INT PRIMARY KEY, Login VARCHAR(50), Password VARCHAR(50))")
        Dim app As String = TempFolder()
        Dim messages As New List(Of String)
        ShopWithUnbuiltPage(app, TestDatabases.MySqlConnection("DatabaseShop", shopDatabase))
        Dim config As String = Path.Combine(app, "Web.config")
        ' Inserts a second connection key, DatabaseMembers, into appSettings. The connection
        ' string is XML-escaped because it becomes an attribute value.
        File.WriteAllText(config, File.ReadAllText(config).Replace("</appSettings>", "<add key=""DatabaseMembers"" value=""" &
                          Security.SecurityElement.Escape(TestDatabases.MySqlConnection("DatabaseMembers", membersDatabase).ToConfigurationString()) & """ /></appSettings>"))
        Dim userTable As String = Nothing
        Dim failure As String = Nothing
        Using form As New Main.MainForm(New String() {})
            Assert.True(DesignerContext.OpenApplicationDirectory(app, Nothing))
            form.Show()
            form.objTreeView.RefreshRoot("")
            WalkSecurityWizard(form, messages, Sub(wizard)
                                                   Try
                                                       Dim securityStep As SecurityModeStep = CType(wizard.GetCurrentStep(), SecurityModeStep)
                                                       securityStep.rbtnRoleBasedSecurity.Checked = True
                                                       securityStep.rbtnProprietoryRoles.Checked = True
                                                       CType(wizard.WizardNextButton, Button).PerformClick()
                                                       Dim userStep As UserTableStep = CType(wizard.GetCurrentStep(), UserTableStep)
                                                       ' With two databases, the shop database is picked by
                                                       ' name rather than by index 0.
                                                       userStep.tblDBGroup.cmbServers.SelectedIndex = 0
                                                       userStep.tblDBGroup.cmbDatabase.SelectedIndex = userStep.tblDBGroup.cmbDatabase.FindStringExact(shopDatabase)
                                                       userStep.tblDBGroup.cmbTable.SelectedIndex = userStep.tblDBGroup.cmbTable.FindStringExact("Users")
                                                       CType(wizard.WizardNextButton, Button).PerformClick()
                                                       ChooseUsersAndRolesTables(wizard)
                                                       ' Next from the roles step reaches the Pages step,
                                                       ' which reads the user table for the first time.
                                                       CType(wizard.WizardNextButton, Button).PerformClick()
                                                       ' A breadcrumb jump back to the User step by its
                                                       ' name. The userStep reference still points at that
                                                       ' step's controls, which are edited after the jump.
                                                       wizard.JumpToStep("Step1")
                                                       userStep.tblDBGroup.cmbDatabase.SelectedIndex = userStep.tblDBGroup.cmbDatabase.FindStringExact(membersDatabase)
                                                       userStep.tblDBGroup.cmbTable.SelectedIndex = userStep.tblDBGroup.cmbTable.FindStringExact("Members")
                                                       ' Jumping straight to the Pages step, with no Next
                                                       ' on the way, means that step must read the changed
                                                       ' choice itself.
                                                       wizard.JumpToStep("Step3")
                                                       ' TableName of the user table definition that the
                                                       ' Pages step now holds.
                                                       userTable = CType(wizard.GetCurrentStep(), PagesSecurityStep).SecuritySettings1.UserTableDefn.GetMiscValue("TableName")
                                                   Catch ex As Exception
                                                       failure = ex.ToString()
                                                   End Try
                                               End Sub)
        End Using
        Try
            Assert.True(failure Is Nothing, failure)
            Assert.Empty(messages)
            Assert.Equal("Members", userTable)
        Finally
            SessionState.Remove("AppDirectory")
            ExecuteSql(Nothing, "DROP DATABASE IF EXISTS " & shopDatabase)
            ExecuteSql(Nothing, "DROP DATABASE IF EXISTS " & membersDatabase)
            Directory.Delete(app, True)
        End Try
    End Sub

    ' Users and roles chosen, the roles table not linked, and the Pages step opened from its
    ' breadcrumb (no Next on the Roles step): the Pages step lists the roles of that table.
    <Fact>
    Public Sub PagesStepFromItsBreadcrumbListsTheRolesOfTheChosenTable()
        Dim database As String = NewDatabase("CREATE TABLE Users (UserID INT PRIMARY KEY, UserName VARCHAR(50), Password VARCHAR(50))",
                                             "CREATE TABLE UserRoles (UserID INT, RoleID INT, PRIMARY KEY (UserID, RoleID), FOREIGN KEY (UserID) REFERENCES Users(UserID))",
                                             "INSERT INTO Users VALUES (1, 'ann', 'pw')",
                                             "INSERT INTO UserRoles VALUES (1, 7)")
        Dim app As String = TempFolder()
        Dim messages As New List(Of String)
        ShopWithUnbuiltPage(app, TestDatabases.MySqlConnection("DatabaseShop", database))
        Dim roles As New List(Of String)
        Dim failure As String = Nothing
        Using form As New Main.MainForm(New String() {})
            Assert.True(DesignerContext.OpenApplicationDirectory(app, Nothing))
            form.Show()
            form.objTreeView.RefreshRoot("")
            WalkSecurityWizard(form, messages, Sub(wizard)
                                                   Try
                                                       Dim securityStep As SecurityModeStep = CType(wizard.GetCurrentStep(), SecurityModeStep)
                                                       securityStep.rbtnRoleBasedSecurity.Checked = True
                                                       securityStep.rbtnProprietoryRoles.Checked = True
                                                       CType(wizard.WizardNextButton, Button).PerformClick()
                                                       ' Picks Users on the User step. After the Next, the
                                                       ' second call picks UserRoles on the Roles step.
                                                       ChooseUsersAndRolesTables(wizard)
                                                       CType(wizard.WizardNextButton, Button).PerformClick()
                                                       ChooseUsersAndRolesTables(wizard)
                                                       ' The jump leaves the Roles step without a Next, so
                                                       ' the roles listed must come from the table chosen
                                                       ' there.
                                                       wizard.JumpToStep("Step3")
                                                       For Each role As Object In CType(wizard.GetCurrentStep(), PagesSecurityStep).SecuritySettings1.lbxRoles.Items
                                                           roles.Add(role.ToString())
                                                       Next
                                                   Catch ex As Exception
                                                       failure = ex.ToString()
                                                   End Try
                                               End Sub)
        End Using
        Try
            Assert.True(failure Is Nothing, failure)
            Assert.Empty(messages)
            Assert.Equal(New String() {"7"}, roles.ToArray())
        Finally
            SessionState.Remove("AppDirectory")
            ExecuteSql(Nothing, "DROP DATABASE IF EXISTS " & database)
            Directory.Delete(app, True)
        End Try
    End Sub

    ' The application Shop in app on connection, with a page File > New > Page made on the
    ' theme's page layout, not built yet; returns that page's layout.
    Private Shared Function ShopWithUnbuiltPage(ByVal app As String, ByVal connection As BaseClasses.Configuration.DatabaseConnection) As String
        ' Web.config with a single connection key, DatabaseShop. The connection string is
        ' XML-escaped for the attribute.
        File.WriteAllText(Path.Combine(app, "Web.config"), "<configuration><appSettings><add key=""DatabaseShop"" value=""" &
                          Security.SecurityElement.Escape(connection.ToConfigurationString()) & """ /></appSettings></configuration>")
        ' AppInfo gives the application, its namespace, framework version and theme. The namespace
        ' is what Web.config's user table class uses.
        File.WriteAllText(Path.Combine(app, "AppInfo.xml"), "<AppInfo><Name>Shop</Name><Namespace>Shop</Namespace><FrameworkVersion>2.0</FrameworkVersion><Theme>Kilimanjaro</Theme></AppInfo>")
        Directory.CreateDirectory(Path.Combine(app, "App_Code", "Data Access Layer"))
        Dim layout As String = Path.Combine(app, "Orders", "ShowOrders.html")
        Directory.CreateDirectory(Path.GetDirectoryName(layout))
        ' The layout is the theme's Page.html, copied from the Designer folder of the test run's
        ' base directory, so the test output must include that theme.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Designer", "Design Themes", "Kilimanjaro", "Page.html"), layout)
        ' A page definition next to the layout, naming it ShowOrders of type Page in the Orders
        ' folder.
        File.WriteAllText(Path.ChangeExtension(layout, ".xml"), "<ComponentDefinition><Self GenerateDirectory=""Orders"" Name=""ShowOrders"" Layout=""Orders\ShowOrders.html"" Type=""Page"" /></ComponentDefinition>")
        Return layout
    End Function

    ' Tools > Application Security Wizard (MainForm.ShowSecurityWizard) on owner: once its dialog
    ' shows, walk works the wizard, and the dialog is closed if it is still open after; a message
    ' box the designer shows meanwhile is noted in messages and closed, so the test waits on none.
    Friend Shared Sub WalkSecurityWizard(ByVal owner As IWin32Window, ByVal messages As List(Of String), ByVal walk As Action(Of RoleBasedSecurityWizard))
        ' Both timers start before ShowSecurityWizard is called, so their ticks arrive on this
        ' thread from inside the dialog's message loop. That is how the walk acts while the call
        ' has not yet returned.
        Using walker As New Timer(), watchdog As New Timer()
            watchdog.Interval = 1000
            ' Every second, any open message box is recorded in messages and closed.
            AddHandler watchdog.Tick, Sub() TestWindows.CloseMessageBoxes(messages)
            watchdog.Start()
            walker.Interval = 500
            AddHandler walker.Tick, Sub()
                                        Dim dialog As WizardForm = WizardForm.CurrentForm
                                        ' Until the wizard's form exists and is visible, ticks do
                                        ' nothing.
                                        If dialog Is Nothing OrElse Not dialog.Visible Then Return
                                        ' Stopped before the walk, so a tick arriving while the
                                        ' walk clicks through the wizard cannot start it a second
                                        ' time.
                                        walker.Stop()
                                        Try
                                            walk(dialog.Wizard)
                                        Finally
                                            ' Closes the dialog if it is still open, after a
                                            ' failed Finish or a walk that stops early, so
                                            ' ShowSecurityWizard returns.
                                            If dialog.Visible Then dialog.Close()
                                        End Try
                                    End Sub
            walker.Start()
            Main.MainForm.ShowSecurityWizard(owner)
        End Using
    End Sub

    ' On the User step, the Users table of the first server and database; on the Roles step, UserRoles.
    Friend Shared Sub ChooseUsersAndRolesTables(ByVal wizard As RoleBasedSecurityWizard)
        Dim tableStep As UserTableStep = TryCast(wizard.GetCurrentStep(), UserTableStep)
        If tableStep IsNot Nothing Then
            ' Index 0 takes the first server and database. This fits tests with a single test
            ' database; the two-database test picks its own database by name.
            tableStep.tblDBGroup.cmbServers.SelectedIndex = 0
            tableStep.tblDBGroup.cmbDatabase.SelectedIndex = 0
            ' If no table is named Users, FindStringExact gives -1, which leaves the combo box
            ' with no selection.
            tableStep.tblDBGroup.cmbTable.SelectedIndex = tableStep.tblDBGroup.cmbTable.FindStringExact("Users")
        End If
        ' Both checks run, but the current step can match at most one. On any other step, nothing
        ' changes.
        Dim rolesStep As RolesTableStep = TryCast(wizard.GetCurrentStep(), RolesTableStep)
        If rolesStep IsNot Nothing Then
            rolesStep.tblDBGroup.cmbTable.SelectedIndex = rolesStep.tblDBGroup.cmbTable.FindStringExact("UserRoles")
        End If
    End Sub

    ' A new test database (gvtest_ and a random part) with those statements run in it; its name.
    Private Shared Function NewDatabase(ByVal ParamArray statements As String()) As String
        ' The name is "gvtest_" plus the first 10 hex digits of a GUID.
        Dim database As String = "gvtest_" & Guid.NewGuid().ToString("N").Substring(0, 10)
        ' CREATE runs with no database selected. The statements then run in the new database, each
        ' on its own connection.
        ExecuteSql(Nothing, "CREATE DATABASE " & database)
        For Each sql As String In statements
            ExecuteSql(database, sql)
        Next
        Return database
    End Function

    Private Shared Sub ExecuteSql(ByVal database As String, ByVal sql As String)
        ' With database Nothing, the connection string has no Database part, as CREATE DATABASE
        ' and DROP DATABASE need.
        Using connection As New MySql.Data.MySqlClient.MySqlConnection("Server=127.0.0.1;Uid=galvavik;Pwd=galvavik" & If(database Is Nothing, "", ";Database=" & database))
            connection.Open()
            Using command As New MySql.Data.MySqlClient.MySqlCommand(sql, connection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' The sign-in page the wizard's Finish builds (CreateSignInPage: a page of the Sign In kind in
    ' the Security folder) is the one the application sends users to: Web.config's Login names it,
    ' and Tools > Configure Start Page shows it as the Sign In page and its OK keeps it.
    <Fact>
    Public Sub SignInPageIsNamedInWebConfigAndConfigureStartPage()
        Dim app As String = TempFolder()
        ' appSettings starts empty. Making the sign-in page is expected to add the Login key.
        File.WriteAllText(Path.Combine(app, "Web.config"), "<configuration><appSettings /></configuration>")
        File.WriteAllText(Path.Combine(app, "AppInfo.xml"), "<AppInfo><Name>Shop</Name><FrameworkVersion>2.0</FrameworkVersion><Theme>Kilimanjaro</Theme></AppInfo>")
        SessionState.Item("AppDirectory") = app
        Try
            AppInfoSettings.GetApplicationSettings()
            MakeSignInPage(app)

            Assert.Contains("key=""Login"" value=""Security/SignIn.aspx""", File.ReadAllText(Path.Combine(app, "Web.config")))
            ' The start page settings form is shown so it loads the current values. OK then saves
            ' them back.
            Using form As New StartPageSettingsForm()
                form.Show()
                Assert.Equal("Security/SignIn.aspx", form._signInPageComboBox.Text)
                form._okButton.PerformClick()
            End Using
            ' After OK, the stored value and the one the application functions read both still
            ' name the sign-in page.
            Assert.Equal("Security/SignIn.aspx", DesignerContext.GetConfigValueKey6())
            Assert.Equal("Security/SignIn.aspx", ApplicationFunctions.GetSignInPage())
        Finally
            SessionState.Remove("AppDirectory")
            Directory.Delete(app, True)
        End Try
    End Sub

    ' The Sign In page of the application in app as the wizard's Finish makes it (CreateSignInPage):
    ' Security/SignIn, on the Kilimanjaro page style.
    Friend Shared Sub MakeSignInPage(ByVal app As String)
        Dim page As New PreDefinedPageProperties()
        ' The page goes to the Security folder of app, under the name SignIn.
        page.DestinationDirectory = "Security"
        page.ApplicationSourceDirectory = app
        page.DestinationLayoutPageName = "SignIn"
        ' The page panel uses the theme's blank application page template, and the inner panel
        ' uses the Sign In template by file name and panel type.
        page.PagePanelProps.PanelTemplateObj.FilePath = DesignTemplateHelper.GetBlankApplicationPageTemplate("Kilimanjaro").FilePath
        page.PanelProps.PanelTemplateObj.FilePath = "Sign In.html"
        page.PanelProps.PanelTemplateObj.PanelType = "Sign In"
        Call New PreDefinedPageBuilder(page, Nothing).Process()
    End Sub

    ' The "Grant access to" panel of the page security step gives the code the wizard writes into
    ' each selected page's LoginRequired attribute, and reads it back from a page layout.
    <Fact>
    Public Sub GrantAccessPanelGivesThePermissionCodeOfTheChoice()
        Using panel As New SecuritySettings()
            ' Before any choice is made, the code is empty.
            panel.InitializeRadioButtons()
            Assert.Equal("", panel.GetRequiredRolesFromUI())
            panel.rbtnSignedIn.Checked = True
            Assert.Equal("NOT_ANONYMOUS", panel.GetRequiredRolesFromUI())
            panel.rbtnSpecificRoles.Checked = True
            ' Specific roles with none ticked gives NO_ACCESS, so choosing that option alone
            ' grants nobody.
            Assert.Equal("NO_ACCESS", panel.GetRequiredRolesFromUI())
            panel.lbxRoles.Items.AddRange(New Object() {"Admin", "Guest", "Sales"})
            panel.lbxRoles.SetItemChecked(0, True)
            panel.lbxRoles.SetItemChecked(2, True)
            ' Ticked roles are joined with ";" in list order: items 0 and 2 give "Admin;Sales".
            Assert.Equal("Admin;Sales", panel.GetRequiredRolesFromUI())
            ' ResolveValue reads the LoginRequired attribute back out of a page's markup.
            Assert.Equal("Admin;Sales", panel.ResolveValue("<html><BaseClasses:BasePageSettings runat=""server"" LoginRequired=""Admin;Sales"" /></html>"))
        End Using
    End Sub

    ' The sign-in step reads the stored page back into folder and name, finds its menu text in the
    ' menu's site map and accepts only folders inside the application.
    <Fact>
    Public Sub SignInPageIsFoundInTheApplicationAndItsMenu()
        Dim app As String = TempFolder()
        Directory.CreateDirectory(Path.Combine(app, "Security"))
        ' A site map whose Log In entry has a URL relative to a sibling folder,
        ' ../Security/SignIn.aspx.
        File.WriteAllText(Path.Combine(app, "Menu.sitemap"), "<siteMap><siteMapNode title=""Home"" url=""Default.aspx""><siteMapNode title=""Log In"" url=""../Security/SignIn.aspx"" /></siteMapNode></siteMap>")
        SessionState.Item("AppDirectory") = app
        Try
            ' The default menu location is set before the menu text lookups run.
            AppInfoSettings.Current.SetOptionValue("DefaultMenuLocation", "Menu.html", Nothing)
            Dim folder As String = Nothing
            Dim name As String = Nothing
            ' The application-relative URL is split into the full folder path inside app and the
            ' page name without its extension.
            RoleBasedSecurityWizardUtils.InferPageProperties("Security/SignIn.aspx", folder, name)
            Assert.Equal(Path.Combine(app, "Security"), folder)
            Assert.Equal("SignIn", name)
            Assert.Equal("Log In", RoleBasedSecurityWizardUtils.GetMenuText(Path.Combine(folder, name) & ".aspx"))
            ' A page the site map does not list gives Nothing.
            Assert.Null(RoleBasedSecurityWizardUtils.GetMenuText(Path.Combine(app, "Other.aspx")))
            Assert.True(RoleBasedSecurityWizardUtils.ValidateTargetFolder(folder))
            ' The temp folder holds the app but is not inside it, so it fails. A folder inside the
            ' app that does not exist fails too.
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
        ' None of these names is a literal user name or password. The guesses must pick among
        ' EMail, Pwd, ID and UserID.
        Dim fields As New ArrayList(New String() {"Pwd", "EMail", "ID", "UserID", "Created"})
        Using userName As New ComboBox(), password As New ComboBox(), userId As New ComboBox()
            RoleBasedSecurityWizardUtils.PopulateFieldList(fields, userName, True, True)
            RoleBasedSecurityWizardUtils.PopulateFieldList(fields, password, True, True)
            RoleBasedSecurityWizardUtils.PopulateFieldList(fields, userId, False, True)
            RoleBasedSecurityWizardUtils.FindLikelyUserNameField(userName)
            RoleBasedSecurityWizardUtils.FindLikelyPasswordField(password)
            RoleBasedSecurityWizardUtils.FindLikelyUserIDField(userId)
            ' Each combo box item is a ListItem. EMail is taken as the user name, Pwd as the
            ' password, and UserID over ID as the user ID.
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
        ' Route permissions read the AzMan tag and data-access permissions read the Windows groups
        ' tag. A value tagged for the other store reads as "".
        Assert.Equal("Admin;Sales", routes.ExtractRoles("<AM>Admin;Sales</AM>"))
        Assert.Equal("", dataAccess.ExtractRoles("<AM>Admin;Sales</AM>"))
        Assert.Equal("SHOP\Staff", dataAccess.ExtractRoles("<WUG>SHOP\Staff</WUG>"))
        Assert.Equal("", routes.ExtractRoles("<WUG>SHOP\Staff</WUG>"))
    End Sub

End Class
