' Hosts the designer's start page: a user control whose constructor builds the layout, fills the
' title, recent-application links and embedded browser, then wires the click handlers. The shared
' browser first shows a local fallback page and can later be navigated once, on a worker thread,
' to a remote start page whose query string carries the version, edition and an encrypted license
' string. Recent-application links resolve their targets through LinkTargets, keyed by the link's
' visible text. The other buttons and links hand off to help, video and external-browser helpers.
#Region "Imports Statements"

Imports Genghis.Windows.Forms
Imports System
Imports System.Collections
Imports System.IO
Imports System.Resources
Imports System.xml
Imports System.Web
Imports System.Threading
Imports System.Diagnostics
Imports GalvaVik.Designer

Imports FW = GalvaVik.Tools.FeatureChecker

#End Region

Namespace DesignerUI
Partial Friend Class StartPageControl

    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Maps a recent-app link's displayed text to the application path opened on click. Because
    ''' lookup is by text, two entries with the same text share one key.
    ''' </summary>
    Friend LinkTargets As New Hashtable
    Friend _initAttempts As Integer = 0

    ''' <summary>
    ''' Default ctor.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub New()

        MyBase.New()

        Try
            ' A failure here is only logged as a warning and construction continues, so the Init
            ' calls and handler wiring below still run.
            Me.InitializeComponent()

            If DesignerSettings.Current.TraceGenerations = "0" AndAlso _
                DesignerSettings.Current.LastOpenApplication = "" Then
            End If
        Catch ex As Exception
            DesignerUtilities.WriteEventLog("Error initializing Start Page ", ex.Message, "InitializeComponent", ex, EventLogEntryType.Warning)
        End Try
        InitTitle()
        InitRecentApps()
        InitBrowser()

        ' These handlers are attached by code, while the later recent-app links use Handles
        ' clauses, so a handler must not also be given a Handles clause for these controls or it
        ' would run twice.
        AddHandler _newApplicationButton.Click, AddressOf btnNewApplication_Click
        AddHandler _recentApp1Link.LinkClicked, AddressOf lblRecent1_LinkClicked
        AddHandler _recentApp2Link.LinkClicked, AddressOf lblRecent2_LinkClicked
        AddHandler _tryEnterpriseRadio.MouseClick, AddressOf rbtnTryEnterprise_MouseClick
        AddHandler _tryProfessionalRadio.MouseClick, AddressOf rbtnTryProfessional_MouseClick
        AddHandler _tryFreeRadio.MouseClick, AddressOf rbtnTryFree_MouseClick
    End Sub 'New

#Region "New 5.1.1 UI"

    '3rd party registration - only in public build
    Friend Shared _browser As System.Windows.Forms.WebBrowser = Nothing
    Friend Shared _startPageUrl As String = "http://www.vendor.example/StartPage"
    Friend Shared _isNavigated As Boolean = False

    Private Sub HandleCreatedForNoPage(ByVal sender As Object, ByVal e As System.EventArgs)
        StartPageControl._browser.AllowDrop = False ' because of bug in WebBrowser (msdn)
        Dim file As String = SharedUtils.GetCombinedPath("Main", "bin", "nopage.html")
        ' Shows the local fallback page as soon as the browser control has a window handle, before
        ' any remote page is loaded.
        StartPageControl._browser.Navigate(file)

        ' The handler detaches itself, so only the first handle creation loads the fallback page
        ' and a recreated handle keeps whatever page is showing.
        RemoveHandler _browser.HandleCreated, AddressOf HandleCreatedForNoPage

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reads two hidden fields from the loaded page and, for event codes below 100, copies the
    ''' state text to the workspace status bar.
    ''' </summary>
    Private Sub HandleNavigateForClickOneTime(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs)
        Dim doc As HtmlDocument = _browser.Document
        Dim pageEvent As HtmlElement = doc.GetElementById("__PAGEEVENT")
        Dim pageState As HtmlElement = doc.GetElementById("__PAGESTATE")
        Dim page_event As String = pageEvent.GetAttribute("value")
        Dim page_state As String = pageState.GetAttribute("value")
        ' Val reads the leading number from the text: "42" gives 42 and updates the status, "150"
        ' gives 150 and does not, and non-numeric text gives 0 and does update it.
        If Val(page_event) < 100 Then
            DesignWorkspace.PrimaryStatus = page_state
        End If
    End Sub

    Private Sub HandleDocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        ' Both the browser's and the control's cursors go back to the default once the document
        ' finishes loading.
        StartPageControl._browser.Cursor = Cursors.Default
        Me.Cursor = Cursors.Default

        Dim str As String = _browser.DocumentText
    End Sub

    '3rd party registration - for the Public build only
    Private Function getRegistrationOfflineUrl() As String
        Return New Uri(SharedUtils.GetDesignerPath("Help", "StartPageOffline.html")).AbsoluteUri
    End Function

    'this is called from worker thread, so needs to be shared and static
    Private Shared Sub RegisterIsxEditorTrialInternal()
        ' The flag is shared, so at most one successful navigation happens per process no matter
        ' how many controls or calls there are.
        If _isNavigated = True Then Exit Sub

        Dim productKeyString As String = EditionManager.GetEdition()
        Dim lic As String = FW.GetLicenseKey(Nothing)

        ' With no edition, or an edition that is only whitespace, nothing is sent and the flag
        ' stays false, so a later call can try again.
        If IsNothing(productKeyString) Then
            Exit Sub
        ElseIf productKeyString.Trim.Length = 0 Then
            Exit Sub
        End If


        Dim licenseNumber As String

        'Add the Product ID
        If IsNothing(lic) Then
            Exit Sub
        ElseIf lic.Trim.Length = 0 Then
            Exit Sub
        Else

            Dim url As String = _startPageUrl
            Dim ip As String = HostInfo.GetIPAddress()
            Dim domain As String = Environment.UserDomainName
            Dim username As String = Environment.UserName
            ' Joins the fields with commas, e.g. serial S, key K, address A, domain D and user U
            ' give "S,K,A,D\U".
            licenseNumber = Tools.Activation.GetSerialNumber() & "," & lic & "," & ip & "," & domain & "\" & username
            ' The encrypted text is URL-encoded because it may contain characters that are
            ' reserved in a query string.
            url += "?v=" + SharedUtils.GetVersionMajorMinorBuild() + "&e=" + productKeyString + "&l=" + HttpUtility.UrlEncode(FW.Encrypt(licenseNumber))

            If Not IsNothing(_browser) Then
                Try
                    _browser.Navigate(url)
                    ' Set only after Navigate returns normally; an exception is swallowed and
                    ' leaves the flag false so registration can be retried.
                    _isNavigated = True
                Catch ex As Exception
                End Try
            End If
        End If

    End Sub

    'this is static to be able to call it from worker thread
    Private Shared Sub RegisterIsxEditorTrial()

        'Registration is done on a worker thread so that errors (server down, etc.) that look like a hang do not stall the application

        Dim meDelegate As ThreadStart = New ThreadStart(AddressOf RegisterIsxEditorTrialInternal)
        ' Uses only shared members, so it needs no instance and can run as a plain ThreadStart
        ' delegate handed to TimeoutRunner.
        Dim t As TimeoutRunner = New TimeoutRunner
        t.Start(meDelegate, 30, ThreadPriority.Normal)
    End Sub

    Private Sub btnViewTrainingVideo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles _trainingVideoButton.Click

        HelpLauncher.OpenVideos("Video:5MinuteVideo")


    End Sub

    Private Sub btnSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles _supportButton.Click

        HelpLauncher.OpenTechnicalSupport()

    End Sub

    Private Sub lnkMoreVideos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
      Handles _moreVideosLink.Click
        ' The videos page address includes the major.minor.build version, so each release opens
        ' its own page.
        WebBrowserUtils.Browse("http://www.vendor.example/products/Videos.V" + SharedUtils.GetVersionMajorMinorBuild + ".aspx")
    End Sub

    Private Sub lnkDownloadSampleApps_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
        Handles _downloadSampleAppsLink.LinkClicked

        HelpLauncher.OpenSampleApplicationsDownload()

    End Sub


    Private Sub lnkKnowledgeBase_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
        Handles _knowledgeBaseLink.LinkClicked

        WebBrowserUtils.Browse("http://www.vendor.example/kb")

    End Sub

    Private Sub lnkTechnicalForums_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
    Handles _technicalForumsLink.LinkClicked

        WebBrowserUtils.Browse("http://www.vendor.example/forum")

    End Sub

    Private Sub lnkCodeCustomizations_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
    Handles _codeCustomizationsLink.LinkClicked

        WebBrowserUtils.Browse("http://www.vendor.example/cc")

    End Sub

    Private Sub lnkOnlineHelp_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
    Handles _onlineHelpLink.LinkClicked

        WebBrowserUtils.Browse("http://www.vendor.example/help")

    End Sub


    Private Sub lnkDownloadHelp_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
       Handles _downloadHelpLink.LinkClicked

        HelpLauncher.OpenOnlineHelpDownload()

    End Sub

    Private Sub lblRecent3_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _recentApp3Link.LinkClicked
        ' CStr of a missing key gives Nothing, and that is what gets passed on when the link text
        ' was never registered in LinkTargets.
        Dim dbPath As String = CStr(LinkTargets(_recentApp3Link.Text))
        ApplicationFolderHelper.OpenApplication(dbPath, False)
    End Sub

    Private Sub lblRecent4_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _recentApp4Link.LinkClicked
        Dim dbPath As String = CStr(LinkTargets(_recentApp4Link.Text))
        ApplicationFolderHelper.OpenApplication(dbPath, False)
    End Sub

    Private Sub lblRecent5_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _recentApp5Link.LinkClicked
        Dim dbPath As String = CStr(LinkTargets(_recentApp5Link.Text))
        ApplicationFolderHelper.OpenApplication(dbPath, False)
    End Sub

    Private Sub pbxHelpEditions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpEditionsPicture.Click
        ' Saves the current cursor so the wait cursor shown while the external browser starts can
        ' be replaced with it afterwards.
        Dim oldCursor As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        WebBrowserUtils.Browse("http://www.vendor.example/products/Features.aspx")

        Cursor.Current = oldCursor
    End Sub

#End Region

End Class
End Namespace
