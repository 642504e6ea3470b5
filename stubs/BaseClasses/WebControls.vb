' Stands in for BaseClasses.Web.UI.WebControls of the outside BaseClasses runtime library: the page
' settings control a generated page carries (<BaseClasses:BasePageSettings LoginRequired="..." />),
' which lets through only the users its permission code allows, and the signed-in user that a
' generated Sign In page signs in against the application's user table and a Sign Out page signs out
' (its user ID a table page's WHERE clause may compare with),
' and the number validator of a table page's page size box (written asp:NumberValidator).
Imports System.Security.Principal
Imports System.Web
Imports System.Web.Security

Namespace BaseClasses.Web.UI.WebControls

    ''' <summary>The controls generated pages carry, such as the page settings control.</summary>
    Friend NotInheritable Class NamespaceDoc
    End Class

    ''' <summary>
    ''' The page's permission: LoginRequired holds "" (everyone), NOT_ANONYMOUS (signed-in users),
    ''' ANONYMOUS (users not signed in), NO_ACCESS (no one) or role names, separated by ";". A user
    ''' not let through is sent to the application's sign-in page when not signed in, else refused.
    ''' </summary>
    Public Class BasePageSettings
        Inherits System.Web.UI.Control

        Public Property LoginRequired As String = ""

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            SignedInUser.Restore(Context)
            If IsAllowed(Context.User) Then Return
            Dim signIn As String = Configuration.ApplicationSettings.Current.SignInPageUrl
            If Not Context.Request.IsAuthenticated AndAlso signIn <> "" Then
                Context.Response.Redirect(ResolveUrl("~/" & signIn.TrimStart("~"c, "/"c)) & "?ReturnUrl=" & HttpUtility.UrlEncode(Context.Request.RawUrl), True)
            Else
                Throw New HttpException(403, "You are not allowed to open this page.")
            End If
        End Sub

        ''' <summary>Whether the permission code lets the user open the page.</summary>
        Friend Function IsAllowed(ByVal user As IPrincipal) As Boolean
            Dim signedIn As Boolean = user IsNot Nothing AndAlso user.Identity IsNot Nothing AndAlso user.Identity.IsAuthenticated
            For Each code As String In If(LoginRequired, "").Split(";"c)
                Select Case code.Trim()
                    Case "" : Return True
                    Case "NOT_ANONYMOUS" : If signedIn Then Return True
                    Case "ANONYMOUS" : If Not signedIn Then Return True
                    Case "NO_ACCESS"
                    Case Else : If signedIn AndAlso user.IsInRole(code.Trim()) Then Return True
                End Select
            Next
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Lets through a number of at least MinValue with at most MaxDecimalPlaces decimals (a
    ''' page's page size box); an empty box is left to its required field validator.
    ''' </summary>
    Public Class NumberValidator
        Inherits System.Web.UI.WebControls.BaseValidator

        Public Property MaxDecimalPlaces As Integer = 28
        Public Property MinValue As Decimal = Decimal.MinValue

        Protected Overrides Function EvaluateIsValid() As Boolean
            Dim text As String = GetControlValidationValue(ControlToValidate).Trim()
            Dim value As Decimal
            If text = "" Then Return True
            Return Decimal.TryParse(text, value) AndAlso value >= MinValue AndAlso Math.Round(value, MaxDecimalPlaces) = value
        End Function
    End Class

    ''' <summary>
    ''' The user signed in: the user table (the application's UserIdentityTableClassName setting)
    ''' holds the user's name and password in the columns the security wizard marked, and the roles
    ''' table the user's roles. A user signed in carries the name and roles in the sign-in cookie (a
    ''' forms authentication ticket), from which each page's settings control takes the user.
    ''' </summary>
    Public NotInheritable Class SignedInUser

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Signs the user in when the user table has userName with password; the user's roles are
        ''' the values of the role column in the rows of rolesTable (Nothing: none) holding the
        ''' user's ID. False, signing no one in, when the name or password is not the user's.
        ''' </summary>
        Public Shared Function SignIn(ByVal userName As String, ByVal password As String, ByVal rolesTable As GalvaVik.Base.Data.PhysicalTableAccess) As Boolean
            Dim users As GalvaVik.Base.Data.PhysicalTableAccess = TableAccess(Configuration.ApplicationSettings.Current.UserIdentityTableClassName)
            Dim table As GalvaVik.Base.Data.TableDefinition = users.TableDefinition
            Dim userId As Object = Nothing
            For Each row As Object() In users.DataAdapter.SelectValues(table, {table.UserIdColumn, table.UserPasswordColumn}, table.UserNameColumn, userName)
                If String.Equals(Convert.ToString(row(1)), password, StringComparison.Ordinal) Then userId = row(0)
            Next
            If userId Is Nothing Then Return False
            Dim roles As New List(Of String)
            If rolesTable IsNot Nothing Then
                Dim roleTable As GalvaVik.Base.Data.TableDefinition = rolesTable.TableDefinition
                For Each row As Object() In rolesTable.DataAdapter.SelectValues(roleTable, {roleTable.RoleColumn}, roleTable.RoleUserIdColumn, userId)
                    roles.Add(Convert.ToString(row(0), System.Globalization.CultureInfo.InvariantCulture))
                Next
            End If
            Dim ticket As New FormsAuthenticationTicket(1, userName, DateTime.Now, DateTime.Now.AddMinutes(30), False, String.Join(";", roles))
            HttpContext.Current.Response.Cookies.Add(New HttpCookie(FormsAuthentication.FormsCookieName, FormsAuthentication.Encrypt(ticket)))
            Return True
        End Function

        ''' <summary>The user ID (in the user table) of the user signed in; Nothing when no one is.</summary>
        Public Shared Function UserId() As Object
            Restore(HttpContext.Current)
            If Not HttpContext.Current.Request.IsAuthenticated Then Return Nothing
            Dim users As GalvaVik.Base.Data.PhysicalTableAccess = TableAccess(Configuration.ApplicationSettings.Current.UserIdentityTableClassName)
            Dim table As GalvaVik.Base.Data.TableDefinition = users.TableDefinition
            Return users.DataAdapter.SelectValues(table, {table.UserIdColumn}, table.UserNameColumn, HttpContext.Current.User.Identity.Name).Select(Function(row) row(0)).FirstOrDefault()
        End Function

        ''' <summary>Signs the user out: the sign-in cookie is removed.</summary>
        Public Shared Sub SignOut()
            FormsAuthentication.SignOut()
        End Sub

        ''' <summary>Goes to the page the address's ReturnUrl names (one of this site), else to the application's start page.</summary>
        Public Shared Sub ReturnToPage()
            Dim context As HttpContext = HttpContext.Current
            Dim url As String = context.Request.QueryString("ReturnUrl")
            If url Is Nothing OrElse Not url.StartsWith("/") OrElse url.StartsWith("//") Then
                url = VirtualPathUtility.ToAbsolute("~/" & Configuration.ApplicationSettings.Current.StartPageUrl.TrimStart("~"c, "/"c))
            End If
            context.Response.Redirect(url, True)
        End Sub

        ''' <summary>Makes the user of the request's sign-in cookie, with the roles it carries, the request's user.</summary>
        Friend Shared Sub Restore(ByVal context As HttpContext)
            Dim cookie As HttpCookie = context.Request.Cookies(FormsAuthentication.FormsCookieName)
            If cookie Is Nothing OrElse String.IsNullOrEmpty(cookie.Value) Then Return
            Dim ticket As FormsAuthenticationTicket
            Try
                ticket = FormsAuthentication.Decrypt(cookie.Value)
            Catch ex As Exception
                Return
            End Try
            If ticket Is Nothing OrElse ticket.Expired Then Return
            context.User = New GenericPrincipal(New FormsIdentity(ticket), ticket.UserData.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries))
        End Sub

        ''' <summary>The single instance of the table access class "Namespace.Class,Assembly" names.</summary>
        Private Shared Function TableAccess(ByVal className As String) As GalvaVik.Base.Data.PhysicalTableAccess
            Dim t As Type = GalvaVik.Base.Data.PhysicalTableAccess.FindType(className)
            Return CType(t.GetProperty("Instance", Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.FlattenHierarchy).GetValue(Nothing, Nothing), GalvaVik.Base.Data.PhysicalTableAccess)
        End Function
    End Class

End Namespace
