' Shared launcher for designer help, product web pages and a few setup tasks. Most Open* methods
' follow one pattern: swap in the wait cursor, build a URL (often with the version from
' SharedUtils.GetVersionMajorMinorBuild as a path segment), pass it to WebBrowserUtils.Browse, log
' a tracing tag and restore the cursor. Topic help goes through HelpMap.xml, which is loaded once
' into HelpTopicUrls and read by GetHelpUrl and ShowHelpTopic. ShowHelpTopic opens a local CHM
' when one exists and web help otherwise. RegisterAspNet runs the aspnet_regiis steps chosen by
' the shared flags and sets CompletionSignal when it ends.
Imports System.Threading
Imports System.ComponentModel
Imports System.Xml
Imports GalvaVik.Designer

Namespace DesignerUI
    Partial Friend Class HelpLauncher
        ''' <summary>
        ''' Lazily resolved local CHM paths. Nothing means the path has not been resolved yet; the
        ''' first read of DesignerHelpFileName or DesignerCodingExamplesFileName fills it and keeps
        ''' it.
        ''' </summary>
        Friend Shared CachedHelpFilePath As String
        Friend Shared CachedCodingExamplesPath As String

        ''' <summary>
        ''' These three flags select which registration steps RegisterAspNet performs, so they must
        ''' be set before it runs. Any combination is allowed, including none.
        ''' </summary>
        Friend Shared UninstallIisRegistration As Boolean
        Friend Shared RegisterIisOnly As Boolean
        Friend Shared InstallClientScripts As Boolean
        ''' <summary>
        ''' RegisterAspNet sets this in its Finally block, so a waiting thread is released on
        ''' success, on failure and on an exception. It must be assigned before RegisterAspNet runs,
        ''' or that Set call throws NullReferenceException.
        ''' </summary>
        Friend Shared CompletionSignal As AutoResetEvent

        ''' <summary>
        ''' Message fragments joined by LicenseConflictExitText and LicenseConflictText; editing one
        ''' changes both messages.
        ''' </summary>
        Friend Shared ReadOnly LicenseInUseMessage As String = "Your GalvaVik Designer license appears to be in use on another machine.  "
        Friend Shared ReadOnly LicenseErrorContactMessage As String = "  -  If you feel this is an error, please email a screen shot of this "
        Friend Shared ReadOnly LicenseErrorEmailMessage As String = "     error message to GalvaVik at service@galvavik.example.  "
        Friend Shared ReadOnly LicenseContactInfoMessage As String = "     Include your contact information so we may reply promptly."
        Friend Shared ReadOnly PurchaseLicensesMessage As String = "  -  You may purchase additional product licenses at www.galvavik.example/buy."
        Friend Shared ReadOnly ExitOnOkMessage As String = "GalvaVik Designer will exit when you press 'OK'."
        Friend Shared ReadOnly ProductNamePrefix As String = "GalvaVik Designer "
        Friend Shared ReadOnly EditionSuffix As String = " Edition V"
        ''' <summary>
        ''' Used as the relative folder passed to GetDesignerPath for both CHM files. It is not
        ''' ReadOnly, so changing it only has an effect before the first cached lookup.
        ''' </summary>
        Friend Shared HelpKeyword As String = "Help"

        ''' <summary>
        ''' Online help URLs are built once on first read. The version inside them is fixed for the
        ''' rest of the process.
        ''' </summary>
        Friend Shared OnlineHelpUrlCache As String = Nothing ' WebHelp Online
        Friend Shared OnlineExamplesUrlCache As String = Nothing ' Coding Examples WebHelp Online
        Friend Shared BlankText As String = ""

        ''' <summary>
        ''' Full license-conflict text including the line saying the designer will exit.
        ''' LicenseConflictText builds the same text without that line.
        ''' </summary>
        Private Shared ReadOnly Property LicenseConflictExitText() As String
            Get
                Dim text As String = ""
                ' A double NewLine separates paragraphs, while a single NewLine keeps the three
                ' contact lines together as one block.
                text &= HelpLauncher.LicenseInUseMessage & ControlChars.NewLine & ControlChars.NewLine
                text &= HelpLauncher.LicenseErrorContactMessage & ControlChars.NewLine
                text &= HelpLauncher.LicenseErrorEmailMessage & ControlChars.NewLine
                text &= HelpLauncher.LicenseContactInfoMessage & ControlChars.NewLine & ControlChars.NewLine
                text &= HelpLauncher.PurchaseLicensesMessage & ControlChars.NewLine & ControlChars.NewLine
                text &= HelpLauncher.ExitOnOkMessage & ControlChars.NewLine & ControlChars.NewLine
                ' The product line is built from its pieces; for example edition "Pro" and version
                ' "1.2.3" give "GalvaVik Designer Pro Edition V1.2.3".
                text &= HelpLauncher.ProductNamePrefix & EditionManager.GetEdition() & HelpLauncher.EditionSuffix & SharedUtils.GetVersionMajorMinorBuild() & ControlChars.NewLine

                ' The text ends with the value of FeatureChecker.W for a Nothing license, followed
                ' by the fixed suffix "-42".
                text &= GalvaVik.Tools.FeatureChecker.W(CType(Nothing, Xheo.Licensing.ExtendedLicense)) & "-42"

                Return text
            End Get
        End Property

        ''' <summary>
        ''' Matches LicenseConflictExitText except that the ExitOnOkMessage paragraph is left out;
        ''' keep the two in step when adding lines.
        ''' </summary>
        Friend Shared ReadOnly Property LicenseConflictText() As String
            Get
                Dim text As String = ""
                text &= HelpLauncher.LicenseInUseMessage & ControlChars.NewLine & ControlChars.NewLine
                text &= HelpLauncher.LicenseErrorContactMessage & ControlChars.NewLine
                text &= HelpLauncher.LicenseErrorEmailMessage & ControlChars.NewLine
                text &= HelpLauncher.LicenseContactInfoMessage & ControlChars.NewLine & ControlChars.NewLine
                text &= HelpLauncher.PurchaseLicensesMessage & ControlChars.NewLine & ControlChars.NewLine

                text &= HelpLauncher.ProductNamePrefix & EditionManager.GetEdition() & HelpLauncher.EditionSuffix & SharedUtils.GetVersionMajorMinorBuild() & ControlChars.NewLine

                text &= GalvaVik.Tools.FeatureChecker.W(CType(Nothing, Xheo.Licensing.ExtendedLicense)) & "-42"

                Return text
            End Get
        End Property

#Region "Designer Help"

        Friend Shared ReadOnly Property DesignerHelpFileName() As String
            Get
                ' Only Nothing triggers the lookup, so any other value returned by
                ' GetDesignerPath, an empty string included, is cached and reused.
                If Information.IsNothing(HelpLauncher.CachedHelpFilePath) Then
                    Dim relativeHelpFilePath As String = HelpLauncher.HelpKeyword
                    ' No existence check happens here; ShowHelpTopic tests File.Exists on this
                    ' path before choosing between the CHM and web help.
                    HelpLauncher.CachedHelpFilePath = SharedUtils.GetDesignerPath(relativeHelpFilePath, "GalvaVik_Designer_Help.chm")
                End If

                Return HelpLauncher.CachedHelpFilePath
            End Get
        End Property

        Friend Shared ReadOnly Property DesignerCodingExamplesFileName() As String
            Get
                If Information.IsNothing(HelpLauncher.CachedCodingExamplesPath) Then
                    Dim relativeHelpFilePath As String = HelpLauncher.HelpKeyword
                    HelpLauncher.CachedCodingExamplesPath = SharedUtils.GetDesignerPath(relativeHelpFilePath, "GalvaVik_Designer_Coding_Examples.chm")
                End If

                Return HelpLauncher.CachedCodingExamplesPath
            End Get
        End Property

        Friend Shared ReadOnly Property DesignerWebHelp() As String
            Get
                If Information.IsNothing(HelpLauncher.OnlineHelpUrlCache) Then
                    Dim versionStr As String = SharedUtils.GetVersionMajorMinorBuild()
                    ' The version string becomes a folder in the URL, so each release opens its
                    ' own copy of the web help.
                    HelpLauncher.OnlineHelpUrlCache = "http://www.galvavik.example/Designer/" & versionStr & "/WebHelp/GalvaVik_Designer_Help.htm"
                End If

                Return HelpLauncher.OnlineHelpUrlCache
            End Get
        End Property

        Friend Shared ReadOnly Property DesignerCodingExamplesWebHelp() As String
            Get
                If Information.IsNothing(HelpLauncher.OnlineExamplesUrlCache) Then
                    Dim versionStr As String = SharedUtils.GetVersionMajorMinorBuild()
                    HelpLauncher.OnlineExamplesUrlCache = "http://www.galvavik.example/Designer/" & versionStr & "/CodingExamples/GalvaVik_Designer_Coding_Examples.htm"
                End If

                Return HelpLauncher.OnlineExamplesUrlCache
            End Get
        End Property

#End Region

        ''' <summary>
        ''' The local variable named Cursor hides the Cursor type inside this method, so the shared
        ''' Current property has to be reached through the fully qualified
        ''' System.Windows.Forms.Cursor.
        ''' </summary>
        Friend Shared Sub OpenKnowledgeBase()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim url As String = "http://www.galvavik.example/kb"
            WebBrowserUtils.Browse(url)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

        Friend Shared Sub OpenBaseClassesDoc()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' GetDesignerPath returns the BaseClassesDoc folder and index.html is appended with a
            ' backslash. The local copy is preferred, and the versioned online copy is used only
            ' when that file is missing.
            Dim filePath As String = SharedUtils.GetDesignerPath("Help", "BaseClassesDoc") & "\index.html"
            If System.IO.File.Exists(filePath) Then
                WebBrowserUtils.Browse(filePath)
            Else
                Dim url As String
                Dim versionStr As String = SharedUtils.GetVersionMajorMinorBuild()

                url = "http://www.galvavik.example/Designer/" & versionStr & "/BaseClassesDoc/Index.html"
                WebBrowserUtils.Browse(url)
            End If

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

        Friend Shared Sub OpenDeveloperGuide()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim versionStr As String = SharedUtils.GetVersionMajorMinorBuild()
            Dim url As String = "http://www.galvavik.example/Designer/" & versionStr & "/pdf/GalvaVik%20Designer%20Application%20Developers%20Guide.pdf"
            WebBrowserUtils.Browse(url)

            ' The tracing tag is logged after the browser launch, and the cursor is restored last.
            GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Help:ADG", False)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

        Friend Shared Sub OpenInstallationGuide()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim versionStr As String = SharedUtils.GetVersionMajorMinorBuild()
            Dim url As String = "http://www.galvavik.example/Designer/" & versionStr & "/pdf/GalvaVik%20Designer%20Installation%20Guide.pdf"
            WebBrowserUtils.Browse(url)

            GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Help:InstallationGuide", False)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

        ''' <summary>
        ''' The version is embedded in the page name; for example version 1.2.3 gives
        ''' Videos.V1.2.3.aspx. Unlike the other launchers, this method does not change the cursor
        ''' or log a tracing tag.
        ''' </summary>
        Friend Shared Sub OpenVideos(ByVal section As String)
            Dim versionStr As String = SharedUtils.GetVersionMajorMinorBuild()
            Dim url As String = ("http://www.galvavik.example/products/Videos.V" & versionStr & ".aspx")
            WebBrowserUtils.Browse(url)
        End Sub

        Friend Shared Sub OpenMyAccount()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim url As String = "http://www.galvavik.example/MyAccount"
            WebBrowserUtils.Browse(url)

            GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Help:MyAccount", False)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

        Friend Shared Sub OpenTechnicalSupport()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim url As String = "http://www.galvavik.example/support"
            WebBrowserUtils.Browse(url)

            GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Help:TechnicalSupport", False)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

        Friend Shared Sub OpenPrivacyPolicy()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim url As String = "http://www.galvavik.example/privacy"
            WebBrowserUtils.Browse(url)

            GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Help:PrivacyPolicy", False)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

        Friend Shared Sub OpenCodeCustomizationTutorial()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim versionStr As String = SharedUtils.GetVersionMajorMinorBuild()
            ' The URL comes from the help-map entry named OnlineCodeCustomizationTutorial. If
            ' HelpMap.xml has no such entry, GetHelpUrl returns Nothing and Nothing is what
            ' reaches Browse.
            Dim url As String = GetHelpUrl("OnlineCodeCustomizationTutorial", True)
            WebBrowserUtils.Browse(url)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub


        Friend Shared Sub OpenCodeCustomizationExamples()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim versionStr As String = SharedUtils.GetVersionMajorMinorBuild()
            ' Looked up the same way as the tutorial, so a missing map entry here also sends
            ' Nothing to Browse.
            Dim url As String = GetHelpUrl("OnlineCodeCustomizationExamples", True)
            WebBrowserUtils.Browse(url)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

        ''' <summary>
        ''' Always opens the online base-classes documentation for this version, without the
        ''' local-file check that OpenBaseClassesDoc makes.
        ''' </summary>
        Friend Shared Sub OpenOnlineBaseClassesDoc()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim versionStr As String = SharedUtils.GetVersionMajorMinorBuild()
            Dim url As String = "http://www.galvavik.example/Designer/" & versionStr & "/BaseClassesDoc/Index.html"
            WebBrowserUtils.Browse(url)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

        Friend Shared Sub OpenUserForum()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim url As String = "http://www.galvavik.example/forums"
            WebBrowserUtils.Browse(url)

            GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Help:UserForum", False)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

        ''' <summary>
        ''' Runs up to four aspnet_regiis steps in a fixed order: uninstall, register only, client
        ''' scripts, then script maps. Each call reports a code through errOccurred, and any nonzero
        ''' code marks the whole run as failed.
        ''' </summary>
        Private Shared Sub RegisterAspNet()

            Dim er As DesignerSettings.WhichFrameworkVersion = DesignerSettings.WhichFrameworkVersion.Framework11
            Dim errOccurred As Integer
            Dim failed As Boolean = False

            Try
                ' The check for the registration tool happens before any step, but its result only
                ' gates the script-map step.
                Dim isRegIisLocation As Boolean = DesignerMode.IsAspNetRegIisPresent()

                If (UninstallIisRegistration = True) Then
                    DesignerMode.RegisterASPNET(DesignerMode.AspNetRegIISOption.Uninstall, Nothing, True, errOccurred, False)
                    ' OrElse makes failed sticky, so a later step that succeeds cannot clear an
                    ' earlier failure.
                    failed = failed OrElse errOccurred <> 0
                End If

                If (RegisterIisOnly = True) Then
                    DesignerMode.RegisterASPNET(DesignerMode.AspNetRegIISOption.InstallRegisterOnly, Nothing, True, errOccurred, False)
                    failed = failed OrElse errOccurred <> 0
                End If

                If (InstallClientScripts = True) Then
                    DesignerMode.RegisterASPNET(DesignerMode.AspNetRegIISOption.InstallClientScripts, Nothing, True, errOccurred, False)
                    failed = failed OrElse errOccurred <> 0
                End If

                If (isRegIisLocation = True) Then
                    ' Script maps are installed only when the tool is present and an install
                    ' option was chosen; a run that only uninstalls never reaches this step.
                    If (RegisterIisOnly = True OrElse InstallClientScripts = True) Then
                        ' -s W3SVC/1/ROOT: Checks that the metabase path exists, installs the script map there, 
                        ' then recursively checks all children of the metabase path and installs the script maps
                        ' wherever there is an existing script map, but doesn't add anything anew beneath the IIS root. For each script map installed beneath the root path, the script map is checked for validity, and if the script map points to an earlier version of ASP.NET or contains a reference to aspx.dll, it is updated to reference aspnet_isapi.dll of the current version of ASP.NET.
                        DesignerMode.RegisterASPNET(DesignerMode.AspNetRegIISOption.InstallScriptmaps, "W3SVC/1/ROOT", True, errOccurred, False)
                        failed = failed OrElse errOccurred <> 0
                    End If
                End If

                ' Reached only if no step threw; "Finished." only when every step succeeded.
                If failed Then
                    MessageHub.PostMessage(MessageHub.MessageLevel.Warning, "ASP.NET was not registered with IIS: aspnet_regiis did not complete.", MessageHub.MessagePriority.High, False)
                Else
                    MessageHub.PostMessage(MessageHub.MessageLevel.Success, "Finished.", MessageHub.MessagePriority.High, False)
                End If

            Catch ex As Exception
                ' An exception from any step skips the remaining steps and both result messages.
                ' Only its text is reported, as a warning.
                MessageHub.PostMessage(MessageHub.MessageLevel.Warning, "ASP.NET was not registered with IIS: " & ex.Message, MessageHub.MessagePriority.High, False)
            Finally
                ' CompletionSignal is an AutoResetEvent, so this Set releases one waiting thread
                ' and then resets.
                HelpLauncher.CompletionSignal.[Set]()
            End Try

        End Sub


        ''' <summary>
        ''' The words are escaped as in a form-encoded query: spaces become '+' and other reserved
        ''' characters %XX; for example "C# & VB" is searched as "C%23+%26+VB".
        ''' </summary>
        Friend Shared Sub SearchUserForum(ByVal m_versionDesc As String)
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' Only the keywords change between searches; the remaining query parameters are fixed
            ' search options.
            Dim url As String = "http://sjc.galvavik.example/tool/mb?keywords=" & System.Web.HttpUtility.UrlEncode(m_versionDesc) & "&searchin=message&replies=atleast&numreplies=0&Search=Search&username=galvavik&action=doSearch"
            WebBrowserUtils.Browse(url)

            ' This logs the same tag as OpenUserForum, so searches and plain forum visits look the
            ' same in the trace.
            GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Help:UserForum", False)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

        Friend Shared Sub OpenDownloadLatest()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim url As String = "http://www.galvavik.example/download"
            WebBrowserUtils.Browse(url)

            GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Help:DownloadLatest", False)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

        Friend Shared Sub OpenSampleApplicationsDownload()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim versionStr As String = SharedUtils.GetVersionMajorMinorBuild()
            ' The download is a versioned installer on the site. Browse hands the URL to the
            ' browser, which handles the download.
            Dim url As String = "http://www.galvavik.example/Designer/" & versionStr & "/GalvaVik_Designer_Sample_Applications.exe"
            WebBrowserUtils.Browse(url)

            GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Help:DownloadSamples", False)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub


        Friend Shared Sub OpenOnlineHelpDownload()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim versionStr As String = SharedUtils.GetVersionMajorMinorBuild()
            Dim url As String = "http://www.galvavik.example/Designer/" & versionStr & "/GalvaVik_Designer_Online_Help.exe"
            WebBrowserUtils.Browse(url)

            GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Help:DownloadHelp", False)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

        Friend Shared Sub OpenBuyPage()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim url As String = "http://www.galvavik.example/buy"
            WebBrowserUtils.Browse(url)

            GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Help:Buy", False)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

        ''' <summary>
        ''' Shows the activation dialog modally and acts on its result. Ignore shows the
        ''' trial-expired notice, and Cancel does nothing. Any other result refreshes the menus and,
        ''' if the edition offers additional page styles that are not all loaded, asks whether to
        ''' download them now. The wait cursor stays set until every dialog has closed.
        ''' </summary>
        Friend Shared Sub CheckEvaluationStatus()
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim frm As New Main.ProductActivationForm()
            Dim result As DialogResult = frm.ShowDialog()
            If (result = DialogResult.Ignore) Then
                Dim msg As String = "Thanks for your continued interest in GalvaVik Designer!  Your available " _
                       & "trial evaluation time has expired.  We welcome you to use our Free Edition or purchase " _
                       & "GalvaVik Designer online at www.galvavik.example/buy.  We encourage you to email sales@galvavik.example " _
                       & "to review product options that best fit your development needs."

                System.Windows.Forms.MessageBox.Show(msg, "Evaluation period is over", _
                 System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)


            ElseIf (result = DialogResult.Cancel) Then
                'User wants to continue

            Else
                ' The menu state is refreshed before the edition feature check that decides
                ' whether to offer page styles.
                MenuStateManager.RefreshMenuState()
                If (EditionManager.IsFeatureAvailable(EditionManager.Features.AdditionalPageStyles) = True) Then
                    'screen user as to whether additional page styles are desired
                    If (SharedUtils.AreAllThemesLoaded() = False) Then
                        Dim details As String
                        Dim token As String = EditionManager.GetEdition()
                        ' The prompt names the current edition; for example edition "Pro" gives
                        ' "GalvaVik Designer Pro Edition supports additional page styles."
                        details = "GalvaVik Designer " & token & " Edition supports additional page styles. " & ControlChars.NewLine & ControlChars.NewLine
                        details &= "Select 'Yes' to download and install these additional page styles now." & ControlChars.NewLine & ControlChars.NewLine
                        details &= "Select 'No' to install them later." & ControlChars.NewLine & ControlChars.NewLine
                        details &= "Go to Help, Download Additional Page Styles... to download them at any time."
                        Dim msg As DialogResult = System.Windows.Forms.MessageBox.Show(details, "Additional Page Styles Available", MessageBoxButtons.YesNo, _
        MessageBoxIcon.Question)
                        If (msg = DialogResult.Yes) Then
                            DownloadAdditionalPageStyles()
                        End If
                    End If
                End If
            End If

            System.Windows.Forms.Cursor.Current = Cursor

        End Sub

        ''' <summary>
        ''' HelpTopicUrls maps upper-cased topic names to the url values from HelpMap.xml.
        ''' ShowHelpTopic consults CodingExampleTopics only after HelpTopicUrls has no match.
        ''' </summary>
        Friend Shared HelpTopicUrls As New Hashtable
        Friend Shared CodingExampleTopics As New Hashtable
        ''' <summary>
        ''' LoadHelpMap sets this to True even when HelpMap.xml is missing, so a missing map is not
        ''' looked for again during this run.
        ''' </summary>
        Friend Shared HelpMapLoaded As Boolean = False

        ''' <summary>
        ''' Lookup is case-insensitive because both stored and requested keys are upper-cased. For
        ''' example, an entry named "Tutorial" with url "tut.htm" makes GetHelpUrl("tutorial")
        ''' return the versioned WebHelp folder plus "tut.htm" when online is True, or just
        ''' "tut.htm" when it is False. An unknown topic returns Nothing.
        ''' </summary>
        Friend Shared Function GetHelpUrl(ByVal topic As String, Optional ByVal online As Boolean = True) As String

            If (HelpMapLoaded = False) Then
                LoadHelpMap()
            End If

            Dim key As String = BaseClasses.Utils.StringUtils.InvariantUCase(topic)
            If (HelpTopicUrls.ContainsKey(key)) Then
                Dim helpFileStr As String = CType(HelpTopicUrls(key), String)

                Dim url As String
                Dim versionStr As String = SharedUtils.GetVersionMajorMinorBuild()

                If online = True Then
                    url = "http://www.galvavik.example/Designer/" & versionStr & "/WebHelp/" & helpFileStr
                Else
                    url = helpFileStr
                End If

                Return url
            End If

            Return Nothing

        End Function

        ''' <summary>
        ''' The map is read from HelpMap.xml in the designer root folder. It expects a root help
        ''' element whose children each hold name and url elements; for example,
        ''' &lt;help&gt;&lt;topic&gt;&lt;name&gt;X&lt;/name&gt;&lt;url&gt;x.htm&lt;/url&gt;&lt;/topic&gt;&lt;/help&gt;
        ''' adds key "X". The element name of each entry is not checked.
        ''' </summary>
        Friend Shared Sub LoadHelpMap()
            Dim line As String = "/help"
            Dim docPath As String = SharedUtils.GetDesignerPath("", "")
            Dim filePath As String = docPath & "\HelpMap.xml"

            If (System.IO.File.Exists(filePath) = True) Then
                Dim doc As New XmlDocument
                ' With XmlResolver set to Nothing, Load does not fetch any external DTD or entity
                ' that the file refers to.
                doc.XmlResolver = Nothing
                doc.Load(filePath)
                Dim node As XmlNode = doc.SelectSingleNode(line)
                If (Not Information.IsNothing(node)) Then
                    Dim nodes As XmlNodeList = node.ChildNodes
                    For Each entry As XmlNode In nodes
                        Dim key As String = BaseClasses.Utils.StringUtils.InvariantUCase(GetHelpNodeName(entry))
                        Dim value As String = GetHelpNodeUrl(entry)
                        ' Hashtable.Add throws ArgumentException on a duplicate key, and names
                        ' that differ only by case become duplicates after upper-casing. When that
                        ' happens HelpMapLoaded stays False, and the next lookup reloads the file
                        ' and meets the same duplicate.
                        HelpTopicUrls.Add(key, value)
                    Next
                End If
            End If
            HelpMapLoaded = True
        End Sub


        ''' <summary>
        ''' Returns the InnerText of the first direct child named exactly "name", compared
        ''' case-sensitively. An entry with no such child gives Nothing.
        ''' </summary>
        Friend Shared Function GetHelpNodeName(ByVal entry As XmlNode) As String
            Dim result As String = Nothing
            If entry.HasChildNodes Then
                Dim nodes As XmlNodeList = entry.ChildNodes
                For Each child As XmlNode In nodes
                    If child.Name.Equals("name") Then
                        result = child.InnerText
                        Exit For
                    End If
                Next
            End If
            Return result

        End Function

        ''' <summary>
        ''' Works the same way as GetHelpNodeName, but for the first direct child named exactly
        ''' "url".
        ''' </summary>
        Friend Shared Function GetHelpNodeUrl(ByVal entry As XmlNode) As String
            Dim result As String = Nothing
            If entry.HasChildNodes Then
                Dim nodes As XmlNodeList = entry.ChildNodes
                For Each child As XmlNode In nodes
                    If child.Name.Equals("url") Then
                        result = child.InnerText
                        Exit For
                    End If
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' Resolves a topic to a help source and an identifier, checking HelpTopicUrls first and
        ''' CodingExampleTopics second. It opens the local CHM at that topic when the file exists
        ''' and the matching web help otherwise. An unknown topic shows a message box and returns
        ''' without logging.
        ''' </summary>
        Friend Shared Sub ShowHelpTopic(ByVal owner As Control, ByVal topic As String)
            Dim Cursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            If (HelpMapLoaded = False) Then
                LoadHelpMap()
            End If

            Dim helpFileStr As String
            Dim key As String = BaseClasses.Utils.StringUtils.InvariantUCase(topic)
            Dim helpFileUrl As String
            Dim topicId As String

            If (HelpTopicUrls.ContainsKey(key)) Then
                helpFileStr = DesignerHelpFileName
                helpFileUrl = DesignerWebHelp
                topicId = CType(HelpTopicUrls(key), String)

            ElseIf (CodingExampleTopics.ContainsKey(key)) Then
                helpFileStr = DesignerCodingExamplesFileName
                helpFileUrl = DesignerCodingExamplesWebHelp
                topicId = CType(CodingExampleTopics(key), String)

            Else
                System.Windows.Forms.MessageBox.Show("No help available for topic " & topic, "No Help Available", MessageBoxButtons.OK)
                ' The cursor is restored here because Exit Sub skips the restore at the end of the
                ' method.
                System.Windows.Forms.Cursor.Current = Cursor
                Exit Sub
            End If

            If (System.IO.File.Exists(helpFileStr) = True) Then
                ' HelpNavigator.Topic opens the CHM at the topicId taken from the map, with owner
                ' as the parent window.
                Help.ShowHelp(owner, helpFileStr, HelpNavigator.Topic, topicId)
            Else
                ' The web help opens at the topic's page, url#topic, as Help.ShowHelp hands it on
                ' (Mono's Help.ShowHelp does nothing).
                WebBrowserUtils.Browse(helpFileUrl & "#" & topicId)
            End If

            ' The tracing tag uses the topic exactly as the caller passed it, not the upper-cased
            ' key.
            GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage("Help:" & topic, False)

            System.Windows.Forms.Cursor.Current = Cursor
        End Sub

    End Class
End Namespace
