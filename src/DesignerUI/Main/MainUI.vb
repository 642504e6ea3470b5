' Loads help pages into an embedded browser. Non-HTTP targets are navigated directly, while web
' pages are probed for reachability (directly, or through a custom or system proxy), downloaded,
' rewritten and shown from a local temp file. If that fails the live URL is opened, and if the
' probe fails a bundled offline page is opened. FetchPageHtml downloads and cleans the text
' through CreatePageRequest, and WriteTempAndOpen and NavigateToHtml pass it through
' StripPageChrome before saving it to one shared TestWrite.html under the designer folder. The
' same partial form also declares delegates, a flag holder, enums and toolbar handlers.
' StartupChecks tests file permissions and installed components before the designer starts.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main
Imports GalvaVik.Tools
Imports System.Threading

Namespace DesignerUI.Main

Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Primary Browser"

    ''' <summary>
    ''' Returns True once some page has been navigated to, and False only when an exception escapes
    ''' the outer Try. A False from WriteTempAndOpen still ends in navigating the URL itself.
    ''' </summary>
    Friend Shared Function LoadHelpPage(ByVal browser As WebBrowserControl, ByVal url As String) As Boolean
        Try
            ' Case-insensitive prefix test. Local paths and other non-web targets go straight to
            ' the browser, while both http and https URLs continue to the download path.
            If Not BaseClasses.Utils.StringUtils.InvariantUCase(url).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase("HTTP")) Then
                browser.Navigate(url)
                Return True
            End If
            Dim usedCustomProxy As Boolean
            Dim isMsdnPage As Boolean = False
            ' isMsdnPage depends only on the text "microsoft.com/" appearing anywhere in the URL,
            ' and it turns on every site-specific rewrite below.
            If url.IndexOf("microsoft.com/") >= 0 Then
                isMsdnPage = True
            End If
            If isMsdnPage Then
                ' Drops the redirector part and asks for the frameless view. For example
                ' ".../a.asp" becomes ".../a.asp?frame=false" and ".../a.asp?x=1" becomes
                ' ".../a.asp?x=1&frame=false"; a URL already holding "?frame=false" in any case is
                ' left unchanged.
                url = url.Replace("default.asp?url=/library/", "")
                If BaseClasses.Utils.StringUtils.InvariantUCase(url).IndexOf(BaseClasses.Utils.StringUtils.InvariantUCase("?frame=false")) < 0 Then
                    If url.IndexOf("?") >= 0 Then
                        url &= "&frame=false"
                    Else
                        url &= "?frame=false"
                    End If
                End If
            End If
            Dim urlReachable As Boolean
            Dim proxy As WebProxy
            Dim timeout As Integer
            Dim html As String
            Dim loaded As Boolean = False
            ' The same timeout and user agent are used for both the reachability probe and the
            ' download.
            timeout = GetRequestTimeout()
            html = ""
            urlReachable = False
            Dim hasProxy As Boolean
            Dim userAgent As String = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1; .NET CLR 1.1.4322)"
            usedCustomProxy = False
            proxy = Nothing
            hasProxy = False
            ' Picks the proxy: the custom proxy with custom credentials when configured, otherwise
            ' the system-wide proxy with the logged-on user's default credentials. Any failure
            ' here, such as the system proxy not being a WebProxy, leaves hasProxy False so the
            ' request goes direct.
            Try
                If useCustomProxyCredentials() Then
                    proxy = GetCustomProxyObject()
                    proxy.Credentials = CType(GetCustomProxyCredentials(), ICredentials)
                    usedCustomProxy = True
                Else
                    proxy = CType(GlobalProxySelection.Select, WebProxy)
                    proxy.Credentials = CredentialCache.DefaultCredentials
                End If
                ' A proxy object without an Address counts as no proxy.
                If Not IsNothing(proxy) AndAlso Not IsNothing(proxy.Address) Then
                    hasProxy = True
                Else
                    hasProxy = False
                End If
            Catch ex As Exception
                hasProxy = False
            End Try
            ' Three probe paths: direct, system proxy through FindOutIfDefaultCredentialNeeded
            ' (which is handed urlReachable along with the proxy), or custom proxy through
            ' TestUrl.
            If Not hasProxy Then
                urlReachable = BaseClasses.Utils.NetUtils.TestUrl(url, True, timeout, userAgent, Nothing)
            ElseIf Not usedCustomProxy Then
                FindOutIfDefaultCredentialNeeded(urlReachable, url, True, timeout, userAgent, proxy)
            Else
                urlReachable = BaseClasses.Utils.NetUtils.TestUrl(url, True, timeout, userAgent, proxy)
            End If
            Dim baseUrl As String
            Dim baseRegex As Regex
            Dim searchText As String
            Dim slashIndex, buttonIndex As Integer
            Dim content As String
            Dim snippetLength As Integer
            Dim snippet As String
            If urlReachable Then
                ' Any exception during the fetch or the rewrite is swallowed. loaded stays False,
                ' so the live URL is navigated below instead.
                Try
                    ' Whenever hasProxy is set, the download uses the same proxy as the probe,
                    ' whether custom or system.
                    If Not hasProxy Then
                        html = FetchPageHtml(url, True, timeout, userAgent, Nothing)
                    Else
                        html = FetchPageHtml(url, True, timeout, userAgent, proxy)
                    End If
                    ' Empty HTML skips the rewrite and leaves loaded False, so the live URL is
                    ' navigated instead.
                    If Not BaseClasses.Utils.StringUtils.InvariantUCase(html).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("")) Then
                        content = ""
                        content = html
                        If isMsdnPage Then
                            ' Turns each "location =" into "// location =", so any script
                            ' assignment written that way becomes a line comment and cannot move
                            ' the browser off the copy.
                            content = content.Replace("location =", "// location =")
                        End If
                        baseUrl = url
                        slashIndex = baseUrl.LastIndexOf("/")
                        If slashIndex >= 0 Then
                            baseUrl = baseUrl.Substring(0, slashIndex + 1)
                        End If
                        baseRegex = New Regex("")
                        ' The copy is opened from a local file, so a base tag pointing at the
                        ' original folder is needed for relative images, styles and scripts to
                        ' resolve. Only a lowercase "<head>" is matched.
                        content = content.Replace("<head>", "<head><base href=""" & baseUrl & """>")
                        ' Rewrites self-closing base tags whose href holds only word characters,
                        ' ":", "/", "." and "-" so they point at the same folder and do not
                        ' override the inserted tag.
                        content = Regex.Replace(content, "<base\s*href\s*=\s*(\""|\')(\w|\:|/|\.|\-)*(\""|\')\s*/>", "<base href=""" & baseUrl & """/>")
                        ' Breaking each "<a" or "<A" followed by whitespace or ">", and every
                        ' "</a>" or "</A>", into "<!" markup disables links in the shown copy, so
                        ' clicks cannot leave the rewritten page.
                        content = Regex.Replace(content, "<a(?=[\s>])", "<!a")
                        content = Regex.Replace(content, "<A(?=[\s>])", "<!A")
                        content = content.Replace("</a>", "<!/a>")
                        content = content.Replace("</A>", "<!/A>")
                        ' Blanks out fixed navigation link texts and separators, and removes the
                        ' "eyebrow" text, so only the topic body stays prominent.
                        If isMsdnPage Then
                            content = content.Replace(">MSDN Home<", "><")
                            content = content.Replace(">MSDN Library<", "><")
                            content = content.Replace(">.NET Development<", "><")
                            content = content.Replace(">.NET Framework SDK<", "><")
                            content = content.Replace(">.NET Framework<", "><")
                            content = content.Replace(">Reference<", "><")
                            content = content.Replace(">Class Library<", "><")
                            content = content.Replace(">System.Web.UI<", "><")
                            content = content.Replace(">System.Web.UI.WebControls<", "><")
                            content = content.Replace(">Control Class<", "><")
                            content = content.Replace(">Button Class<", "><")
                            content = content.Replace(">Events<", "><")
                            content = content.Replace(">Methods<", "><")
                            content = content.Replace("&nbsp;>&nbsp;", "")
                            content = content.Replace("eyebrow", "")
                            content = content.Replace("CELLPADDING='15'", "CELLPADDING='0'")
                            ' Every "<TABLE BORDER=" opens an HTML comment that the next "<TABLE
                            ' STYLE" closes, hiding the markup between them.
                            content = content.Replace("<TABLE BORDER=", "<!-- <TABLE BORDER=")
                            content = content.Replace("<TABLE STYLE", "--> <TABLE STYLE")
                        End If
                        ' Finds the first "addButton(" in any case and removes every occurrence of
                        ' the 59 characters starting there. A match at index 0 is skipped. If
                        ' fewer than 59 characters remain, Substring throws, the catch below
                        ' swallows it, and the live URL is shown.
                        searchText = BaseClasses.Utils.StringUtils.InvariantUCase("addButton(")
                        buttonIndex = BaseClasses.Utils.StringUtils.InvariantUCase(content).IndexOf(searchText)
                        snippetLength = 59
                        If buttonIndex > 0 AndAlso snippetLength < content.Length Then
                            snippet = content.Substring(buttonIndex, snippetLength)
                            content = content.Replace(snippet, "")
                        End If
                        ' A False here leaves loaded False, so the live URL is navigated below.
                        loaded = WriteTempAndOpen(browser, content)
                    End If
                Catch ex As Exception
                End Try
            Else
                ' Unreachable URLs are replaced by the bundled offline page. For example, a
                ' designer path "C:\D" gives "C:\D\DesignerUI\CodeTelescope\Html\Offline.htm".
                Dim htmlFolder As String = "\DesignerUI\CodeTelescope\Html\"
                Dim designerPath As String = SharedUtils.GetDesignerPath("", "")
                Dim offlinePage As String = designerPath & htmlFolder & "Offline.htm"
                url = offlinePage
            End If
            If Not loaded Then
                browser.Navigate(url)
                loaded = True
            End If
            Return loaded
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A request for url with the redirect rule, timeout, user agent and proxy FetchPageHtml was given.
    ''' </summary>
    Private Shared Function CreatePageRequest(ByVal url As String, ByVal allowAutoRedirect As Boolean, ByVal timeout As Integer, ByVal userAgent As String, ByVal proxy As WebProxy) As HttpWebRequest
        Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
        request.AllowAutoRedirect = allowAutoRedirect
        request.Timeout = timeout
        ' An empty user agent leaves the request's default header.
        If userAgent <> "" Then
            request.UserAgent = userAgent
        End If
        ' Nothing keeps the request's default proxy setting rather than forcing a direct
        ' connection.
        If Not IsNothing(proxy) Then
            request.Proxy = proxy
        End If
        Return request
    End Function

    ''' <summary>
    ''' Returns the cleaned page text for a 200 response. Every other outcome, including transport
    ''' errors and non-OK statuses, leaves as an Exception whose message starts "Unable to execute
    ''' URL." and whose inner exception holds the cause.
    ''' </summary>
    Private Shared Function FetchPageHtml(ByVal url As String, ByVal allowAutoRedirect As Boolean, ByVal timeout As Integer, Optional ByVal userAgent As String = "", Optional ByVal proxy As WebProxy = Nothing) As String
        Dim response As HttpWebResponse = Nothing
        Dim request As HttpWebRequest
        Dim copyImage As String
        Dim readAgain As Boolean
        Dim linkRegex As Regex
        Dim content As String
        Dim textEncoding As Encoding
        Dim responseStream As Stream
        Dim reader As StreamReader
        Dim metaIndex, metaLength As Integer
        Dim metaTag As String
        Try
            request = CreatePageRequest(url, allowAutoRedirect, timeout, userAgent, proxy)
            Try
                response = CType(request.GetResponse(), HttpWebResponse)
                Select Case response.StatusCode
                    Case HttpStatusCode.OK
                        responseStream = response.GetResponseStream()
                        readAgain = True
                        content = ""
                        ' A header charset of "utf-8" is decoded as UTF-8. Any other value is
                        ' first read with the system default code page and may be corrected by the
                        ' loop below.
                        If response.CharacterSet.ToLower() = "utf-8" Then
                            textEncoding = Encoding.UTF8
                        Else
                            textEncoding = Encoding.Default
                        End If
                        ' Runs at most twice. After a switch to UTF8 the encoding test fails, so
                        ' the second read ends the loop.
                        Do While readAgain
                            reader = New StreamReader(responseStream, textEncoding)
                            content = reader.ReadToEnd()
                            If textEncoding Is Encoding.Default AndAlso content.ToLower(Globalization.CultureInfo.InvariantCulture).IndexOf("<meta http-equiv=""content-type"" content=""text/html; charset=utf-8"">", StringComparison.InvariantCulture) > 1 Then
                                textEncoding = Encoding.UTF8
                                ' The stream is already consumed, so the page is requested again
                                ' and re-read as UTF-8. The first response is closed first so its
                                ' connection is released.
                                response.Close()
                                response = Nothing
                                request = CreatePageRequest(url, allowAutoRedirect, timeout, userAgent, proxy)
                                response = CType(request.GetResponse(), HttpWebResponse)
                                responseStream = response.GetResponseStream()
                            Else
                                readAgain = False
                            End If
                        Loop
                        ' Adds a fixed base href just before the title tag.
                        content = content.Replace("<title", "<base href='http://msdn2.microsoft.com/en-us'/><title")
                        content = content.Replace("(printer)", "")
                        ' Removes bracketed text that starts with "http:" followed by letters,
                        ' digits, dots, spaces and URL punctuation, such as printed link
                        ' footnotes.
                        linkRegex = New Regex("\[(\s)*http\:[[\w|\.|\s|\d|\?|\=|\/|\-]*\]")
                        content = linkRegex.Replace(content, "")
                        ' The copy-icon markup and the "Copy Code" caption are removed together,
                        ' and only when the icon is present.
                        copyImage = "<img border=""0"" height=""9px"" align=""middle"" src=""/Platform/Controls/CodeSnippet/resources/copy_off.gif"" />"
                        If content.Contains(copyImage) Then
                            content = content.Replace(copyImage, "")
                            content = content.Replace("Copy Code", "")
                        End If
                        ' When the text was decoded with the default code page, the declared UTF-8
                        ' meta tag is swapped for an iso-8859-1 one so the browser matches the
                        ' saved text.
                        If textEncoding Is Encoding.Default AndAlso content.ToLower(Globalization.CultureInfo.InvariantCulture).IndexOf("<meta http-equiv=""content-type"" content=""text/html; charset=utf-8"">", StringComparison.InvariantCulture) > 1 Then
                            metaIndex = content.ToLower(Globalization.CultureInfo.InvariantCulture).IndexOf("<meta http-equiv=""content-type"" content=""text/html; charset=utf-8"">", StringComparison.InvariantCulture)
                            metaLength = "<meta http-equiv=""content-type"" content=""text/html; charset=utf-8"">".Length
                            metaTag = content.Substring(metaIndex, metaLength)
                            content = content.Replace(metaTag, "<META http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1"">")
                        End If
                        Return content
                    ' These statuses and all others below are turned into exceptions instead of
                    ' returning partial content.
                    Case HttpStatusCode.Found, HttpStatusCode.MovedPermanently
                        Throw New Exception(String.Format("Unable to read response content.  URL has moved. StatusCode={0}.", response.StatusCode))
                    Case HttpStatusCode.NotFound
                        Throw New Exception(String.Format("Unable to read response content. URL not found. StatusCode={0}.", response.StatusCode))
                    Case Else
                        Throw New Exception(String.Format("Unable to read response content. StatusCode={0}.", response.StatusCode))
                End Select
            Catch ex As WebException
                Throw New Exception("Unable to execute URL. " & ex.Message, ex)
            Finally
                ' Closes whichever response is current, including the re-requested one, on success
                ' and on failure alike.
                If Not IsNothing(response) Then
                    response.Close()
                End If
            End Try
        Catch ex As Exception
            Throw New Exception("Unable to execute URL. " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Navigates to a blank page first, so the browser no longer shows the temp file while it is
    ''' deleted and rewritten. It shares TestWrite.html with WriteTempAndOpen, so a later call from
    ''' either method replaces the page the other shows.
    ''' </summary>
    Friend Shared Function NavigateToHtml(ByVal browser As AxSHDocVw.AxWebBrowser, ByVal html As String) As Boolean
        Try
            browser.Navigate(GetBlankPageUrl())
            Dim tempFile As String = SharedUtils.GetDesignerPath("", "") & "\DesignerUI\CodeTelescope\Html\TestWrite.html"
            ' Deleting first makes the new file start empty even when the new HTML is shorter than
            ' the old file.
            If File.Exists(tempFile) Then
                File.Delete(tempFile)
            End If
            Dim writer As StreamWriter = New StreamWriter(tempFile, False, Encoding.UTF8)
            html = StripPageChrome(html)
            writer.Write(html)
            writer.Flush()
            writer.Close()
            writer = Nothing
            browser.Navigate(tempFile)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same save-and-open steps as NavigateToHtml but for WebBrowserControl, without the blank-page
    ''' step. Returns False on any file or navigation exception.
    ''' </summary>
    Friend Shared Function WriteTempAndOpen(ByVal browser As WebBrowserControl, ByVal html As String) As Boolean
        Try
            Dim tempFile As String = SharedUtils.GetDesignerPath("", "") & "\DesignerUI\CodeTelescope\Html\TestWrite.html"
            If File.Exists(tempFile) Then
                File.Delete(tempFile)
            End If
            Dim writer As StreamWriter = New StreamWriter(tempFile, False, Encoding.UTF8)
            html = StripPageChrome(html)
            writer.Write(html)
            writer.Flush()
            writer.Close()
            browser.Navigate(tempFile)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes the "Copy Code" icon and caption inside a link while keeping its closing
    ''' "&lt;/a&gt;", and removes a deferred script that calls window.print(), so the saved page
    ''' neither shows copy buttons nor opens a print dialog.
    ''' </summary>
    Friend Shared Function StripPageChrome(ByVal html As String) As String
        Dim copyLink As String
        Dim printScript As String = "<script defer=""defer"" type=""text/javascript"">window.print();</script>"
        copyLink = "<img border=""0"" height=""9px"" align=""middle"" src=""/msdn/Controls/CodeSnippet/en-us/copy_off.gif"" /> Copy Code</a>"
        html = html.Replace(copyLink, "</a>")
        Return html.Replace(printScript, "")
    End Function

    ''' <summary>
    ''' Exposes ActiveCallback typed as EventHandlerB, whose parameter list matches
    ''' ForwardOpenResult.
    ''' </summary>
    Friend ReadOnly Property OpenResultCallback() As EventHandlerB
        Get
            Return ActiveCallback
        End Get
    End Property

    ''' <summary>
    ''' Forwards every argument except newApp to ApplicationFolderHelper.OpenApplicationCompleted.
    ''' </summary>
    Private Sub ForwardOpenResult(ByVal success As Boolean, ByVal openApplicationEx As Exception, ByVal enableMenus As Boolean, ByVal openApplicationTab As Boolean, ByVal clearAppWizard As Boolean, ByVal usedFolderSelectionDialog As Boolean, ByVal newApp As Boolean)
        ApplicationFolderHelper.OpenApplicationCompleted(success, openApplicationEx, enableMenus, openApplicationTab, clearAppWizard, usedFolderSelectionDialog)
    End Sub

#End Region

#Region "Utility Delegates"

    Public Delegate Sub CompletedCallback()

    Public Delegate Sub MenuHandlerD()

    Public Delegate Sub MenuHandlerE()

    Public Delegate Sub ExportServiceType()

    ''' <summary>
    ''' The wait handle, owner form and progress dialog are passed ByRef, so a target can replace
    ''' the caller's references.
    ''' </summary>
    Public Delegate Sub BuildStartHandler( _
            ByRef done As System.Threading.AutoResetEvent, _
            ByRef owner As System.Windows.Forms.Form, _
            ByRef buildDlg As BuildProgressForm)

    Public Delegate Sub BuildFinished()

    Public Delegate Sub BuildWaitHandler( _
            ByRef buildDlg As BuildProgressForm, _
            ByVal appwiz As AppWizard, _
            ByVal wait As System.Threading.AutoResetEvent)

    Friend Delegate Sub ActionRaisedHandler(ByVal sender As Object, ByVal args As DesignerFileOperations)

    Friend Delegate Sub LoadCompletedHandler()

    Friend Delegate Sub ProcessingFinishedHandler()

    Public Delegate Sub ActionHandler(ByVal sender As Object, ByVal args As DesignerFileOperations)

    Public Delegate Sub Opened()

    Public Delegate Sub Closed()

    Public Delegate Sub DesignerArgsHandler(ByVal args As StatusMessageEventArgs)

    Private Delegate Sub PrivateCallback()

    Friend Delegate Sub EventHandlerW( _
            ByVal msgLevel As MessageHub.MessageLevel, _
            ByVal msg As String, _
            ByVal msgPriority As MessageHub.MessagePriority, _
            ByVal wrap As Boolean)

    Public Delegate Sub Started()

    Public Delegate Sub BuildDialogHandler( _
            ByVal buildDlg As BuildProgressForm)

    ''' <summary>
    ''' Carries change, rename and delete flags together with a wait handle passed ByRef.
    ''' </summary>
    Public Delegate Sub ApplicationChangedHandler( _
            ByVal changed As Boolean, _
            ByVal renamed As Boolean, _
            ByVal deleted As Boolean, _
            ByRef done As System.Threading.AutoResetEvent)

    ''' <summary>
    ''' Same signature as ForwardOpenResult, so that method can be bound to this delegate.
    ''' </summary>
    Friend Delegate Sub EventHandlerB( _
            ByVal success As Boolean, _
            ByVal openApplicationEx As Exception, _
            ByVal enableMenus As Boolean, _
            ByVal openApplicationTab As Boolean, _
            ByVal clearAppWizard As Boolean, _
            ByVal usedFolderSelectionDialog As Boolean, _
            ByVal newApp As Boolean)

    ''' <summary>
    ''' Holds seventeen independent Boolean fields, all False when a new instance is created.
    ''' </summary>
    Friend Class ViewFlags
        Friend Flag1 As Boolean
        Friend Flag2 As Boolean
        Friend Flag3 As Boolean
        Friend Flag4 As Boolean
        Friend Flag5 As Boolean
        Friend Flag6 As Boolean
        Friend Flag7 As Boolean
        Friend Flag8 As Boolean
        Friend Flag9 As Boolean
        Friend Flag10 As Boolean
        Friend Flag11 As Boolean
        Friend Flag12 As Boolean
        Friend Flag13 As Boolean
        Friend Flag14 As Boolean
        Friend Flag15 As Boolean
        Friend Flag16 As Boolean
        Friend Flag17 As Boolean
    End Class

#End Region

#Region "Utils"

    ''' <summary>
    ''' Members are numbered 0 to 6 in declaration order, starting from OnlineHelp = 0.
    ''' </summary>
    Friend Enum ToolBarSearchItem
        OnlineHelp = 0
        OnlineForum
        CodingExamples
        TrainingVideos
        SampleApplications
        BaseClassesDocumentation
        TroubleshootingTips
    End Enum

    ''' <summary>
    ''' Values follow the Win32 ShowWindow command constants. Several names share a value (1, 3 and
    ''' 11), so converting a number back to a name cannot tell which name was meant.
    ''' </summary>
    Friend Enum ShowWindowConstants
        SW_HIDE = 0
        SW_NORMAL = 1
        SW_SHOWNORMAL = 1
        SW_SHOWMINIMIZED = 2
        SW_MAXIMIZE = 3
        SW_SHOWMAXIMIZED = 3
        SW_SHOWNOACTIVATE = 4
        SW_SHOW = 5
        SW_MINIMIZE = 6
        SW_SHOWMINNOACTIVE = 7
        SW_SHOWNA = 8
        SW_RESTORE = 9
        SW_SHOWDEFAULT = 10
        SW_FORCEMINIMIZE = 11
        SW_MAX = 11
    End Enum

#End Region

#Region "Quick Code Menu Event Handlers"
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can attach to these controls.
    ''' </summary>
    Friend WithEvents OnlineCodeCustomizationExamplesButton As Button
    Friend WithEvents OnlineCodeCustomizationTutorialButton As Button
    Friend WithEvents ToolbarSearch As ContextMenu

    Private Sub OnOnlineExamplesClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles OnlineCodeCustomizationExamplesButton.Click
        HelpLauncher.ShowHelpTopic(Me, "OnlineCodeCustomizationExamples")
    End Sub

	Private Sub OnOnlineTutorialClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles OnlineCodeCustomizationTutorialButton.Click
		HelpLauncher.ShowHelpTopic(Me, "OnlineCodeCustomizationTutorial")
	End Sub

	''' <summary>
	''' Runs on the ToolbarSearch menu's Popup event, so SearchOnline is called each time that menu
	''' opens.
	''' </summary>
	Private Sub OnAboutClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ToolbarSearch.Popup
		Me.SearchOnline()
	End Sub

#End Region


End Class

#Region "Launch Code"

''' <summary>
''' Startup checks run before the designer opens. VerifyPermissions throws with a user-facing
''' message on failure, while CheckEnvironment reports through warning boxes.
''' </summary>
Friend Class StartupChecks

#Region "Check Permissions"

    ''' <summary>
    ''' Order: the installation check, then write access to the config file, then creation of a temp
    ''' file. The first failure stops the remaining steps.
    ''' </summary>
    Friend Shared Sub VerifyPermissions()
        FeatureChecker.VerifyInstallation()
        Dim configFile As String = SharedUtils.GetDesignerPath("", "Designer.config")
        ' A missing config file skips this step.
        If File.Exists(configFile) Then
            Try
                ' Setting the attributes to Normal clears read-only. If that throws, it is taken
                ' as missing write rights to the file.
                File.SetAttributes(configFile, FileAttributes.Normal)
            Catch ex As Exception
                Dim message As String = "Insufficient privileges to run GalvaVik Designer.  If your Windows login account is not the same as the one used to install GalvaVik Designer, you may not have sufficient privileges.  Please make sure you are logged in as a user with read/write access to " & configFile & "."
                Throw New Exception(message)
            End Try
        End If
        ' Writes a throwaway file in the user's temp folder and deletes it, to prove temp files
        ' can be created.
        Try
            Dim tempFile As String = Path.GetTempFileName()
            SharedUtils.WriteTextFile(tempFile, "Testing permissions", False, True)
            File.Delete(tempFile)
        Catch ex As Exception
            Dim message As String = "Unable to initialize GalvaVik Designer.  Insufficient privileges for creating temporary files.  If your Windows login account is not the same as the one used to install GalvaVik Designer, you may not have sufficient privileges.  Please make sure you are logged in as a user with write access to " & Path.GetTempPath() & "."
            Throw New Exception(message)
        End Try
    End Sub

#End Region

#Region "Version Checks"
    Friend Shared RequiredXheoVersion As System.Version = New System.Version("2.1.5000.30")

    Friend Shared Sub CheckEnvironment()
        Dim errMsg As String = ""

        If Not IsIisInstalled() Then
            errMsg = "GalvaVik Designer has detected that Microsoft Internet Information Server (IIS)is not installed on this machine. Please verify the system requirements at http://www.vendor.example/products/SystemRequirements.aspx"
            MessageBox.Show(errMsg, "IIS Installation Check", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        ' Builds a Version from the licensing library's file version string.
        Dim xheoVersion As Version = New Version(GetXheoVersion())

        If xheoVersion < RequiredXheoVersion Then
            errMsg = "An incorrect version of the Xheo .dll has been loaded for this program.  " & _
            "This program requires version: " & RequiredXheoVersion.ToString & ", but it is using version: " & xheoVersion.ToString & _
            ". If you have problems with license activation, please see the Online help at " & _
            "http://www.vendor.example/products/OnlineHelp.aspx in section IX. Reference, Troubleshooting."

            MessageBox.Show(errMsg, "Xheo .dll Check", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the InetStp key opens under HKLM and reading both version values does not
    ''' throw. A missing value reads as Nothing, which CStr turns into an empty string.
    ''' </summary>
    Private Shared Function IsIisInstalled() As Boolean

        Try
            'try to find inet reg key
            Dim ipKey As Microsoft.Win32.RegistryKey
            Dim infoPath As String = "Software\Microsoft\InetStp"
            ipKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(infoPath, False)

            If IsNothing(ipKey) Then
                Return False
            End If

            Dim IISmajorVersion As String = CStr(ipKey.GetValue("MajorVersion"))
            Dim IISminorVersion As String = CStr(ipKey.GetValue("MinorVersion"))

        Catch ex As Exception

            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Looks only at assemblies already loaded into the current AppDomain, matched by a substring
    ''' of their file path. The licensing library is loaded first, as the start has not used it yet.
    ''' </summary>
    Private Shared Function GetXheoVersion() As String

        Dim licensing As System.Reflection.Assembly = GetType(Xheo.Licensing.ExtendedLicense).Assembly
        Dim currentDomain As System.AppDomain = System.Threading.Thread.GetDomain()
        Dim assemblies As System.Reflection.Assembly() = currentDomain.GetAssemblies
        Dim asm As System.Reflection.Assembly
        For Each asm In assemblies
            ' The match is a case-sensitive substring test on the file path, and the first
            ' matching assembly wins. Its file version resource is returned, not its assembly
            ' version.
            If asm.Location.Contains("Xheo.Licensing.dll") Then
                Dim info As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(asm.Location)
                Return info.FileVersion
            End If
        Next

        Return ""

    End Function

#End Region


End Class
#End Region

End Namespace
