' Stands in for BaseClasses.Web.UI.WebControls of the outside BaseClasses runtime library: the page
' settings control a generated page carries (<BaseClasses:BasePageSettings LoginRequired="..." />),
' which lets through only the users its permission code allows.
Imports System.Security.Principal
Imports System.Web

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

End Namespace
