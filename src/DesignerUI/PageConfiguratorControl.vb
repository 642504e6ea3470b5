' A Windows Forms user control that lists a designer page and its panels in a tree, opens
' configuration wizards on them, builds goto-code menus for the page's classes, and switches
' between a design view and a live browser preview. SourceFilePath is the state most members
' derive from: XmlFilePath, PageFilePath and HtmlFilePath swap its extension, and the XmlFilePath
' getter can rewrite it to the .xml sibling. OpenPage loads the definition into CurrentPage,
' ListPanels fills the tree, and tree selection then sets CurrentPanelIndex. When a wizard reports
' success, OpenPage runs again and ConfigurationChanged is raised. The live view starts the web
' server, writes a temp preview page from a template, and points the browser at it with the real
' page passed in the query string.
Imports System.IO
Imports System.Xml.Serialization
Imports BaseClasses.Utils
Imports GalvaVik.Designer
Imports GalvaVik.Tools

Namespace DesignerUI
Partial Friend Class PageConfiguratorControl
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"
    'Quick layout names
    Friend Const BelowLayout As String = "Below"
    ''' <summary>
    ''' Only BelowLayout and these layout names are declared here; nothing in this class reads them.
    ''' </summary>
    Friend Const OnSideLayout As String = "OnSide"
    Friend Const SameRowLayout As String = "SameRow"
    Friend Const AltRowLayout As String = "AltRow"
    Friend Const InColumnLayout As String = "InColumn"
    Friend Const RowHeight As Integer = 17
    Friend Const IconSize As Integer = 12

    ''' <summary>
    ''' Set by OnModeButtonMouseDown before the Edit or Live button's Click handler reads it, so it
    ''' holds True when the last mouse press was on EditButton.
    ''' </summary>
    Friend IsEditMode As Boolean
    Friend IsPreviewLoaded As Boolean
    ''' <summary>
    ''' ProcessPendingSave clears this flag before it checks whether saving is allowed. A refused
    ''' save is therefore dropped, not retried.
    ''' </summary>
    Friend IsSavePending As Boolean
    Friend PendingSaveState As Boolean
    Friend IsLivePreviewActive As Boolean
    Friend IsPreviewVisible As Boolean
    Friend CurrentPageName As String
    Friend CurrentPagePath As String
    Friend CurrentClassName As String
    Friend CurrentPageType As String
    ''' <summary>
    ''' Index into CurrentPage.Panels of the selected panel node; -1 means the page node, a
    ''' page-editor panel or nothing is selected.
    ''' </summary>
    Friend CurrentPanelIndex As Integer

    ''' <summary>
    ''' Set as the pointer enters the Code or Docs menu items; it holds GotoMenuType.None until one
    ''' of them is entered.
    ''' </summary>
    Friend GotoMenuMode As GotoMenuType

    'Sections of the page
    Friend Const HeaderSection As String = "Header"
    Friend Const MenuSection As String = "Menu"
    Friend Const SearchFilterSection As String = "SearchFilter"
    Friend Const FilterSection As String = "Filter"
    Friend Const ButtonsSection As String = "Buttons"
    Friend Const PageButtonsSection As String = "PageButtons"
    Friend Const TableRowButtonsSection As String = "TableRowButtons"
    Friend Const PanelControlSection As String = "PanelControl"
    Friend Const BlankPanelControlSection As String = "BlankPanelControl"
    Friend Const RecordPanelControlSection As String = "RecordPanelControl"
    Friend Const TablePanelControlSection As String = "TablePanelControl"
    Friend Const ThirdPartyControlSection As String = "ThirdPartyControl"
    Friend Const FooterSection As String = "Footer"
    Friend Const GlobalHeaderControlName As String = "Global header control"
    Friend Const GlobalMenuControlName As String = "Global menu control"
    Friend Const GlobalFooterControlName As String = "Global footer control"
    Friend Const NoObjectName As String = "NoObject"

    Friend AppVersion As Version

    Friend Const LivePreviewTitle As String = "Live Preview"
    Friend Const QuickLayoutTitle As String = "Quick Layout"
    Friend Const LivePreviewHelpText As String = "Drag and drop controls to customize page layout." & vbCrLf & _
        "Drag new controls from the Toolbox onto your page." & vbCrLf & _
        "Right-click for configuration and formatting options." & vbCrLf & _
        "Double-click to modify control properties."
    Friend Const BrowserSetupText As String = "Live Preview needs your Internet Explorer browser configured to check for new web pages.  For proper operation:" & vbCrLf & _
        "Step 1: Open your Internet Explorer browser" & vbCrLf & _
        "Step 2: Go to Tools -> Internet Options -> General tab -> Settings button" & vbCrLf & _
        "Step 3: Select the 'Every time I visit the webpage' option."

    Friend LatestVersion As Version
    ''' <summary>
    ''' Path that ReloadPendingPage and OpenPendingPage pass to OpenPage; a blank value makes
    ''' OpenPage do nothing.
    ''' </summary>
    Friend PendingPagePath As String
    ''' <summary>
    ''' Passed as the IsParamRequired query value of the preview URL built by BuildPreviewUrl.
    ''' </summary>
    Friend IsParamRequired As Boolean
    ''' <summary>
    ''' Drives both the TableName query value of the preview URL and the record-lookup code that
    ''' WritePreviewPage inserts; blank means no lookup code.
    ''' </summary>
    Friend TableName As String
    ''' <summary>
    ''' Shared, so all instances of this control see the same thread reference.
    ''' </summary>
    Friend Shared WorkerThread As System.Threading.Thread
    Friend IsUpdatingValue As Boolean
    Friend ThemeValue As String
    Friend CurrentPage As PageDefinition
    Friend IsNavigating As Boolean
    ''' <summary>
    ''' These three lists are exposed through ControlList, PendingControls and RemovedControls, and
    ''' ClearPage sets all of them to Nothing.
    ''' </summary>
    Friend ControlListBacking As System.Collections.ArrayList
    Friend PendingControlsBacking As System.Collections.ArrayList
    Friend RemovedControlsBacking As System.Collections.ArrayList
    Friend IsPageDirtyBacking As Boolean
    ''' <summary>
    ''' Preview window opened by OnBrowserNewWindow; each new window request closes the previous one
    ''' first.
    ''' </summary>
    Friend PreviewForm As Form
    Friend PreviewHost As EmbeddedBrowser

    'Filename of the file that stores the definition for the current page
    Friend SourceFilePath As String
    ''' <summary>
    ''' Last .html path HtmlFilePath found on disk; it is left unchanged when no .html sibling
    ''' exists.
    ''' </summary>
    Friend HtmlPathCache As String
    Friend FallbackPath As String

    Friend IsRefreshPending As Boolean
    Friend ElapsedTicks As Integer
    Friend Const ProgressIntervalMs As Integer = 250
    Friend Const ProgressStep As Double = 35.0
    Friend Const KillerTimeoutSeconds As Integer = 2

    'Used for storing the # of xml pages in the project
    Friend XmlFileCountBacking As Integer
    Friend ActionHandlers As PageActionHandler
    Friend IsPreviewRunning As Boolean
    ''' <summary>
    ''' Cursor captured by ShowWaitCursor. A second call before RestoreCursor overwrites it, so the
    ''' calls must come in pairs.
    ''' </summary>
    Friend SavedCursor As Cursor
    Friend ExternalBrowser As SHDocVw.WebBrowser
    ''' <summary>
    ''' Set by BuildPreviewUrl before it calls WritePreviewPage, which writes to this path;
    ''' WritePreviewPage depends on that order.
    ''' </summary>
    Friend TempPreviewPath As String
    ''' <summary>
    ''' URL most recently sent to the preview browser by OnPreviewButtonClick.
    ''' </summary>
    Friend LastPreviewUrl As String

    'File name constants
    Friend Const AscxExtension As String = "ascx"
    Friend Const AspxExtension As String = "aspx"
    ''' <summary>
    ''' BuildPreviewUrl uses its own literals "LivePreview.aspx", "_temp_1.aspx" and "?URL=" rather
    ''' than these constants, so changing a constant does not change the preview URL.
    ''' </summary>
    Friend Const LivePreviewPage As String = "LivePreview.aspx"
    Friend Const TempPreviewPage As String = "_temp_1.aspx"
    Friend Const UrlParameterPrefix As String = "?URL="

    Friend Shared IsInitialized As Boolean = False
    ''' <summary>
    ''' Backing store for the shared AutoSave property; the value applies to every instance of the
    ''' control.
    ''' </summary>
    Friend Shared AutoSaveEnabled As Boolean = True
    Friend Shared IsShuttingDown As Boolean = False
    Friend Shared InstanceCounter As Integer = 0
#End Region

#Region "Properties"

    Private Property IsUpdating() As Boolean
        Get
            Return IsUpdatingValue
        End Get
        Set(ByVal value As Boolean)
            IsUpdatingValue = value
        End Set
    End Property

    Friend Shared Property AutoSave() As Boolean
        Get
            Return AutoSaveEnabled
        End Get
        Set(ByVal value As Boolean)
            AutoSaveEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the "Theme" option only on the first get. Setting Nothing makes the next get read the
    ''' option again.
    ''' </summary>
    Friend Property Theme() As String
        Get
            If ThemeValue Is Nothing Then
                ThemeValue = CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing))
            End If
            Return ThemeValue
        End Get
        Set(ByVal Value As String)
            ThemeValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Strips the extension but keeps the dot, then tries .aspx, .ascx and .html in that order. For
    ''' example, "Orders.xml" becomes "Orders." and yields "Orders.aspx" when that file exists; an
    ''' empty string means none of them exists.
    ''' </summary>
    Friend ReadOnly Property PageFilePath() As String
        Get
            Dim strPageName As String = ""
            ' Three characters are cut for "xml" and four for any other extension, so a source
            ' ending in "aspx", "ascx" or "html" also reduces to the base name plus dot.
            If SourceFilePath.EndsWith("xml") Then
                strPageName = SourceFilePath.Substring(0, SourceFilePath.Length - 3)
            Else
                strPageName = SourceFilePath.Substring(0, SourceFilePath.Length - 4)
            End If
            If IO.File.Exists(strPageName & "aspx") Then
                Return strPageName & "aspx"
            ElseIf IO.File.Exists(strPageName & "ascx") Then
                Return strPageName & "ascx"
            ElseIf (IO.File.Exists(strPageName & "html")) Then
                Return strPageName & "html"
            Else
                Return ""
            End If

        End Get

    End Property

    ''' <summary>
    ''' The getter has a side effect: when the .xml sibling of an .aspx, .ascx or .html source
    ''' exists, SourceFilePath itself becomes that .xml path. PageFilePath and HtmlFilePath then
    ''' derive from the new value.
    ''' </summary>
    Friend Property XmlFilePath() As String
        Get
            'Convert aspx to xml
            If SourceFilePath.EndsWith("aspx") Then
                ' Example: "Orders.aspx" becomes "Orders." and then "Orders.xml"; if that file is
                ' missing, the getter falls through and returns the source unchanged.
                Dim strFilePath As String = SourceFilePath.Substring(0, SourceFilePath.Length - 4) & "xml"
                If IO.File.Exists(strFilePath) Then
                    SourceFilePath = strFilePath
                    Return SourceFilePath
                End If
                'Convert ascx to xml
            ElseIf SourceFilePath.EndsWith("ascx") Then
                Dim strFilePath As String = SourceFilePath.Substring(0, SourceFilePath.Length - 4) & "xml"
                If IO.File.Exists(strFilePath) Then
                    SourceFilePath = strFilePath
                    Return SourceFilePath
                End If
                'Convert html to xml
            ElseIf SourceFilePath.EndsWith("html") Then
                Dim strFilePath As String = SourceFilePath.Substring(0, SourceFilePath.Length - 4) & "xml"
                If IO.File.Exists(strFilePath) Then
                    SourceFilePath = strFilePath
                    Return SourceFilePath
                End If
                'Return the xml
            ElseIf SourceFilePath.EndsWith("xml") Then
                If IO.File.Exists(SourceFilePath) Then
                    Return SourceFilePath
                End If
            End If

            ' Reached when no .xml file was found; the unconverted source path is returned, so
            ' callers check the extension or the file's existence themselves.
            Return SourceFilePath
        End Get
        Set(ByVal Value As String)
            SourceFilePath = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike XmlFilePath, this getter never changes SourceFilePath; it only records the hit in
    ''' HtmlPathCache.
    ''' </summary>
    Friend ReadOnly Property HtmlFilePath() As String

        Get
            ' A blank SourceFilePath, such as the empty string ClearPage leaves, yields an empty
            ' string here.
            If SourceFilePath.Trim() = "" Then
                Return ""
            End If
            'Convert aspx to html
            If SourceFilePath.EndsWith("aspx") Then
                Dim strFilePath As String = SourceFilePath.Substring(0, SourceFilePath.Length - 4) & "html"
                If IO.File.Exists(strFilePath) Then
                    HtmlPathCache = strFilePath
                    Return HtmlPathCache
                End If
                'Convert ascx to html
            ElseIf SourceFilePath.EndsWith("ascx") Then
                Dim strFilePath As String = SourceFilePath.Substring(0, SourceFilePath.Length - 4) & "html"
                If IO.File.Exists(strFilePath) Then
                    HtmlPathCache = strFilePath
                    Return HtmlPathCache
                End If
                'Return the html
            ElseIf SourceFilePath.EndsWith("html") Then
                If IO.File.Exists(SourceFilePath) Then
                    HtmlPathCache = SourceFilePath
                    Return HtmlPathCache
                End If
                'Convert xml to html
            ElseIf SourceFilePath.EndsWith("xml") Then
                ' An .xml source loses three characters, so "Orders.xml" becomes "Orders.html".
                Dim strFilePath As String = SourceFilePath.Substring(0, SourceFilePath.Length - 3) & "html"
                If IO.File.Exists(strFilePath) Then
                    HtmlPathCache = strFilePath
                    Return HtmlPathCache
                End If
            End If
            ' When no .html file exists, the source path is returned as is, whatever its
            ' extension.
            Return SourceFilePath
        End Get

    End Property

    Friend Property ControlList() As System.Collections.ArrayList
        Get
            Return ControlListBacking
        End Get
        Set(ByVal value As System.Collections.ArrayList)
            ControlListBacking = value
        End Set
    End Property

    Friend Property PendingControls() As System.Collections.ArrayList
        Get
            Return PendingControlsBacking
        End Get
        Set(ByVal value As System.Collections.ArrayList)
            PendingControlsBacking = value
        End Set
    End Property

    Friend Property RemovedControls() As System.Collections.ArrayList
        Get
            Return RemovedControlsBacking
        End Get
        Set(ByVal value As System.Collections.ArrayList)
            RemovedControlsBacking = value
        End Set
    End Property

    Friend Property IsPageDirty() As Boolean
        Get
            Return IsPageDirtyBacking
        End Get
        Set(ByVal value As Boolean)
            IsPageDirtyBacking = value
        End Set
    End Property

#End Region

#Region "Quick Layout toolbox"

    Private Sub OnDockingPanelResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles DockingPanel.Resize
        If IsNavigating Then
            Return
        End If
    End Sub

    ''' <summary>
    ''' Counts .xml files in the application directory and all of its subdirectories. The result is
    ''' cached in XmlFileCountBacking.
    ''' </summary>
    Private ReadOnly Property XmlFileCount() As Integer
        Get
            ' A cached 0 means the files have not been counted yet, so a project with no .xml
            ' files is searched again on every read. While RegenerationManager.AutoStart is set,
            ' the count is refreshed on every read.
            If (XmlFileCountBacking = 0) Or RegenerationManager.AutoStart Then
                XmlFileCountBacking = Directory.GetFiles(SharedUtils.GetApplicationDirectory(), "*.xml", _
                    System.IO.SearchOption.AllDirectories).Length
            End If
            Return XmlFileCountBacking
        End Get
    End Property
#End Region

#Region "Web server "

    ''' <summary>
    ''' Fails early when the project targets .NET 3.5 and that framework is missing. DesignerMode.StartWebServer(False)
    ''' runs only when DesignerMode.IsWebServerRunning() is false; it is then asked again and decides the result.
    ''' </summary>
    Private Function StartWebServer() As Boolean

        ' Console markers that bracket the server start with timestamps.
        System.Console.WriteLine("**************Started Web server" & DateTime.Now.ToString())
        Dim objFw As DesignerSettings.WhichFrameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()

        ' Only projects that target Framework35 are checked for an installed framework; every
        ' other framework value goes straight to the server check.
        If (objFw = DesignerSettings.WhichFrameworkVersion.Framework35) Then
            If Not DesignerUtilities.IsNet35Installed() Then
                MessageHub.PostMessage(MessageHub.MessageLevel.Information, ".NET Framework Not Installed. You need to install .NET Framework 3.5 before you can run the application.", MessageHub.MessagePriority.Normal, False)
                Return False
            End If
        End If

        'Start web server if it is not already running.
        If Not DesignerMode.IsWebServerRunning() Then
            ' The False argument is passed through unchanged; whether the start succeeded is
            ' decided by the second IsWebServerRunning call.
            DesignerMode.StartWebServer(False)
        End If
        If Not DesignerMode.IsWebServerRunning() Then
            Return False
        End If
        System.Console.WriteLine("**************End WebServer" & DateTime.Now.ToString())
        Return True
    End Function

    ''' <summary>
    ''' Refuses to proceed when SourceFileLocator.CanReloadOrSave(False) is False. Otherwise it
    ''' closes the current page before opening PendingPagePath, so a blank pending path leaves the
    ''' control empty.
    ''' </summary>
    Private Sub ReloadPendingPage()
        If Not SourceFileLocator.CanReloadOrSave(False) Then
            Return
        End If
        ClearPage()
        OpenPage(PendingPagePath)
    End Sub

    ''' <summary>
    ''' Opens PendingPagePath without the reload check or ClearPage. OpenPage still replaces the
    ''' definition, the tree and the selection.
    ''' </summary>
    Private Sub OpenPendingPage()
        OpenPage(PendingPagePath)
    End Sub

#End Region

#Region "Events"
    ''' <summary>
    ''' Raised by RaiseConfigurationChanged after a save with notify set, and after a wizard or
    ''' binding dialog reports success.
    ''' </summary>
    Friend Event ConfigurationChanged As ConfigurationChangedHandler

    Friend Sub RaiseConfigurationChanged()
        RaiseEvent ConfigurationChanged()
    End Sub
#End Region

#Region "IDE Events"

    ''' <summary>
    ''' Each menu handler differs only in the arguments it passes to DoConfigureControls. Only the
    ''' third one, applicationWide, changes the outcome, by opening the security wizard instead.
    ''' </summary>
    Private Sub OnConfigureControlsClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConfigureControlsMenuItem.Click
        DoConfigureControls(False, DesignerStartup.StartingTab.Properties, False)
    End Sub

    Private Sub OnSecurityClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecurityMenuItem.Click
        DoConfigureControls(False, DesignerStartup.StartingTab.Security, False)
    End Sub

    Private Sub OnApplicationSecurityClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApplicationSecurityMenuItem.Click
        DoConfigureControls(False, DesignerStartup.StartingTab.Security, True)
    End Sub

    Private Sub OnDisplayStyleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisplayStyleMenuItem.Click
        DoConfigureControls(False, DesignerStartup.StartingTab.Record, False)
    End Sub

    Private Sub OnInitialValueClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles InitialValueMenuItem.Click
        DoConfigureControls(False, DesignerStartup.StartingTab.Initialize, False)
    End Sub

    Private Sub OnDataBindingClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataBindingMenuItem.Click
        DoConfigureControls(False, DesignerStartup.StartingTab.Bindings, False)
    End Sub

    Private Sub OnAttributesClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AttributesMenuItem.Click
        DoConfigureControls(False, DesignerStartup.StartingTab.Styles, False)
    End Sub

    Private Sub OnPanelWizardClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelWizardMenuItem.Click
        LaunchWizard()

    End Sub

#End Region

#Region "Page/Control Wizard methods"

    ''' <summary>
    ''' True when any panel on the page names the given panel as its parent, or, for panels without
    ''' a parent, as its child. Names are compared with String.Equals, which is case-sensitive. A
    ''' Nothing panel or page gives False.
    ''' </summary>
    Private Function IsPanelReferenced(ByVal panel As PanelControl, ByVal page As PageDefinition) As Boolean
        If Not panel Is Nothing AndAlso Not page Is Nothing Then
            Dim objTableControl As PanelControl
            For Each objTableControl In page.Panels
                ' A panel that has a parent is tested on its parent name only; its child name is
                ' not consulted.
                If objTableControl.HasParentControl() Then
                    If objTableControl.GetParentControlName().Equals(panel.Name) Then
                        Return True
                    End If
                Else
                    If objTableControl.HasChildControl() AndAlso objTableControl.GetChildControlName().Equals(panel.Name) Then
                        Return True
                    End If
                End If
            Next
        End If

        Return False
    End Function

#End Region

#Region "treeCtrl methods"

    ''' <summary>
    ''' Parses "key,value;key,value" into a Hashtable; for example, "a,1;b,2" gives a=1 and b=2.
    ''' </summary>
    Private Function ParseParameters(ByVal parameters As String) As Hashtable
        Dim h As New Hashtable
        ' The VB = operator treats Nothing as "", so a Nothing argument also returns an empty
        ' table.
        If parameters = "" Then Return h
        Dim strArr() As String
        Dim delimStr As String = ";"
        Dim delimiter As Char() = delimStr.ToCharArray()

        Dim str As String
        Dim strParamArr() As String

        strArr = parameters.Split(delimiter)
        delimStr = ","
        delimiter = delimStr.ToCharArray()

        For Each str In strArr
            strParamArr = str.Split(delimiter)
            ' Entries without a comma are skipped, and anything after the second comma-separated
            ' item is ignored, so "a,1,2" gives a=1.
            If (strParamArr).GetUpperBound(0) > 0 Then
                ' Hashtable.Add throws ArgumentException when a key appears twice, as in
                ' "a,1;a,2".
                h.Add(strParamArr(0), strParamArr(1))
            End If
        Next
        Return h
    End Function

    ''' <summary>
    ''' Returns Nothing when panel is Nothing or when no definition file exists for its PanelPath.
    ''' </summary>
    Friend Shared Function LoadPageDefinition(ByVal panel As PanelControl) As PageDefinition
        Dim pageDef As PageDefinition
        Dim filePath As String = ""
        ' With no panel, filePath stays "", and File.Exists("") is False, so the method returns
        ' Nothing.
        If panel IsNot Nothing Then
            filePath = DesignerUtilities.GetPageDefinitionsPath("", panel.PanelPath)
        End If
        pageDef = Nothing
        If File.Exists(filePath) Then
            Dim xml As String
            Dim stream As MemoryStream
            Dim serializer As XmlSerializer
            Using reader As New StreamReader(filePath)
                xml = reader.ReadToEnd()
            End Using
            serializer = New XmlSerializer(GetType(PageDefinition))
            ' The whole file is read as text and converted back to bytes with
            ' PageDesignerHelpers.GetUtf8Bytes before XmlSerializer reads it. Malformed content
            ' makes Deserialize throw, and the exception reaches the caller.
            stream = New MemoryStream(PageDesignerHelpers.GetUtf8Bytes(xml))
            pageDef = CType(serializer.Deserialize(stream), PageDefinition)
        Else
            Return Nothing
        End If
        Return pageDef
    End Function

#End Region

#Region "Navigate to code"

    ''' <summary>
    ''' Builds one menu entry labelled with methodName plus "...". Its Tag carries everything
    ''' MenuItemGotoCode_Click needs, and the entry starts in GotoCode mode.
    ''' </summary>
    Private Sub AddGotoCodeItem(ByRef parentMenu As ToolStripMenuItem, ByVal className As String, ByVal methodName As String, ByVal itemType As GotoItemType, ByVal itemAction As GotoItemAction, Optional ByVal itemName As String = "", Optional ByVal itemTypeName As String = "")
        ' The action's integer value doubles as the index into MenuImages, so Edit=0 takes image
        ' 0, View=1 image 1, and so on. SetMenuKind relies on the same mapping.
        Dim strIconIdx As Integer = CType(itemAction, Integer)
        'Create ToolStripMenuItem for context menu using the information 
        Dim tscmItemMenu As New System.Windows.Forms.ToolStripMenuItem(methodName & "...", _
                MenuImages.Images.Item(strIconIdx), _
                New System.EventHandler(AddressOf Me.MenuItemGotoCode_Click))
        tscmItemMenu.Tag = New GotoItemInfo(itemType, className, methodName, itemAction, itemName, itemTypeName, GotoMenuType.GotoCode)
        ' With a Nothing parent, the item is built but attached nowhere.
        If Not IsNothing(parentMenu) Then
            parentMenu.DropDownItems.Add(tscmItemMenu)
        End If
    End Sub

    ''' <summary>
    ''' Must be paired with RestoreCursor; MenuItemGotoCode_Click does this with Try and Finally so
    ''' an exception still restores the cursor.
    ''' </summary>
    Private Sub ShowWaitCursor()
        SavedCursor = System.Windows.Forms.Cursor.Current
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
    End Sub

    Private Sub RestoreCursor()
        System.Windows.Forms.Cursor.Current = SavedCursor
    End Sub

    ''' <summary>
    ''' A missing file gives False. Otherwise the code-behind file name is derived from filePath,
    ''' and CodeTelescopeControl decides the result. PageFilePath returns "" when no page file
    ''' exists, which lands here as False.
    ''' </summary>
    Friend Shared Function TryOpenGotoTarget(ByVal filePath As String, ByVal target As GotoItemInfo) As Boolean
        If File.Exists(filePath) Then
            Dim codeFile As String = DesignerContext.GetCodeBehindFileName(filePath)
            Return CodeTelescopeControl.ContainsCodeItem(codeFile, target)
        End If
        Return False
    End Function

    'Adds the menu item separator for menus
    Friend Shared Sub AddMenuSeparator(ByRef parentMenu As ToolStripMenuItem)
        If Not IsNothing(parentMenu) Then
            parentMenu.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator())
        End If

    End Sub

    ''' <summary>
    ''' Maps a section name to an icon file name. SearchFilter and Filter share one icon, and
    ''' PanelControl and "NoImageAvailable.gif" both map to NoImageAvailable.gif.
    ''' </summary>
    Friend Shared Function GetMenuIconName(ByVal sectionName As String) As String
        Dim iconName As String = ""
        Select Case sectionName
            Case "NoImageAvailable.gif"
                iconName = "NoImageAvailable.gif"
            Case HeaderSection
                iconName = "PageSectionHeader.gif"
            Case MenuSection
                iconName = "PageSectionMenu.gif"
            ' A PanelInfo whose ObjectType or ObjectCategory is blank reports "NoObject", which
            ' matches NoObjectName further down this Select.
            Case SearchFilterSection
                iconName = "PageSectionFilters.gif"
            Case FilterSection
                iconName = "PageSectionFilters.gif"
            Case ButtonsSection
                iconName = "PageSectionButtons.gif"
            Case TableRowButtonsSection
                iconName = "PageSectionRowButtons.gif"
            Case PanelControlSection
                iconName = "NoImageAvailable.gif"
            Case PageButtonsSection
                iconName = "PageSectionPageButtons.gif"
            Case ThirdPartyControlSection
                iconName = "thirdparty.gif"
            Case FooterSection
                iconName = "PageSectionFooter.gif"
            Case NoObjectName
                iconName = "ConfiguratorNoPanelsOnPage.gif"
            ' Blank, Record and Table panel sections, and any other unknown name, are returned
            ' unchanged and treated as the icon file name.
            Case Else
                iconName = sectionName
        End Select
        Return iconName
    End Function

    ''' <summary>
    ''' Runs at most once per request, because the flag is cleared first. PendingSaveState becomes
    ''' SavePage's notify argument. force is False, so only a dirty page is written.
    ''' </summary>
    Friend Sub ProcessPendingSave()
        If IsSavePending Then
            IsSavePending = False
            If SourceFileLocator.CanReloadOrSave(False) Then
                SavePage(PendingSaveState, False, "")
            End If
        End If
    End Sub

    Private Sub OnBrowserNewWindow(ByRef ppDisp As Object, ByRef cancel As Boolean, ByVal flags As UInteger, ByVal urlContext As String, ByVal url As String)
        ' Only one preview window exists at a time; the previous one is closed before a new one is
        ' built.
        If PreviewForm IsNot Nothing Then
            PreviewForm.Close()
        End If
        PreviewForm = New Form()
        PreviewHost = New EmbeddedBrowser()
        PreviewForm.Controls.Clear()
        PreviewForm.Controls.Add(PreviewHost)
        PreviewHost.Dock = DockStyle.Fill
        PreviewForm.StartPosition = FormStartPosition.CenterScreen
        PreviewForm.Height = 500
        PreviewForm.Width = 700
        PreviewForm.Show()
        ' Handing back the new browser's ActiveX instance through ppDisp makes the requested
        ' window open inside this 700 by 500 form instead of a separate browser. The form closes
        ' itself when its page closes its window (EmbeddedBrowser).
        ppDisp = PreviewHost.ActiveXInstance
    End Sub

    ''' <summary>
    ''' Handler for the tree's Return and Right key presses
    ''' </summary>
    ''' <param name="sender">The object sender.</param>
    '''<param name="e">The KeyEventArgs object that contains the event data</param>
    Private Sub OnPageTreeKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles PageTree.KeyDown

        ' KeyData includes modifier keys, so Shift+Enter or Ctrl+Right do not match. AfterSelect
        ' already calls SelectThisTreeNode, so these keys only reapply it to the current node.
        If (e.KeyData = Keys.Enter) Or (e.KeyData = Keys.Right) Then
            SelectThisTreeNode(sender)
        End If
    End Sub

    ''' <summary>
    ''' This is the only caller that passes wholePage as True; no Handles clause is attached, so it
    ''' runs only where it is wired up elsewhere.
    ''' </summary>
    Private Sub OnPageStylesClick(ByVal sender As Object, ByVal e As System.EventArgs)
        DoConfigureControls(True, DesignerStartup.StartingTab.Styles, False)

    End Sub

    ''' <summary>
    ''' The Docs handler below sets GotoDocs the same way; nothing else here resets the mode.
    ''' </summary>
    Private Sub OnCodeMenuMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodeMenuItem.MouseEnter

        GotoMenuMode = GotoMenuType.GotoCode
    End Sub

    Private Sub OnDocsMenuMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DocsMenuItem.MouseEnter
        GotoMenuMode = GotoMenuType.GotoDocs
    End Sub

    ''' <summary>
    ''' Enter in the address box acts like the Preview button; the KeyEventArgs passes through as
    ''' the EventArgs parameter.
    ''' </summary>
    Private Sub OnUrlTextBoxKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UrlTextBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            OnPreviewButtonClick(sender, e)
        End If
    End Sub

    Friend Sub OnCodeMenuOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertMenuSectionItem.MouseHover
        Dim mI As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        mI.HideDropDown() ' hides all embedded drop downs as well
        ' The drop-down is rebuilt on every hover; PopulateCodeMenuItems clears it first, so
        ' entries do not pile up.
        PopulateCodeMenuItems(mI)

        ' With no page loaded, the list stays empty and no drop-down is shown.
        If mI.DropDownItems.Count > 0 Then
            mI.ShowDropDown()
        End If
    End Sub

    Friend Sub OnDocsMenuOpening(ByVal sender As Object, ByVal e As EventArgs) Handles InsertHeaderMenuItem.MouseHover
        Dim mI As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        mI.HideDropDown() ' hides all embedded drop downs as well
        PopulateDocsMenuItems(mI)

        If mI.DropDownItems.Count > 0 Then
            mI.ShowDropDown()
        End If
    End Sub

    Friend Sub OnCcwMenuOpening(ByVal sender As Object, ByVal e As EventArgs) Handles InsertFooterMenuItem.MouseHover
        Dim mI As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        mI.HideDropDown() ' hides all embedded drop downs as well
        PopulateCcwMenuItems(mI)

        If mI.DropDownItems.Count > 0 Then
            mI.ShowDropDown()
        End If
    End Sub

    ''' <summary>
    ''' Acts only when IsEditMode was set by the MouseDown on this button. A click without a mouse
    ''' press, such as from the keyboard, uses whatever mode the last mouse press left.
    ''' </summary>
    Friend Sub OnEditButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditButton.Click
        If IsEditMode Then
            ShowDesign()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors OnEditButtonClick: a mouse press on LiveButton leaves IsEditMode False, which allows
    ''' ShowLive to run.
    ''' </summary>
    Friend Sub OnLiveButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LiveButton.Click
        If Not IsEditMode Then
            ShowLive()
        End If
    End Sub

#End Region

#Region "Live preview"

    ''' <summary>
    ''' A path that is blank or is not .ascx or .aspx is returned unchanged; one that cannot be
    ''' served through the Temp preview page is returned as the preview page would be given it (an
    ''' .aspx page as its address). Each successful call rewrites the shared temp page.
    ''' </summary>
    Private Function BuildPreviewUrl(ByVal pagePath As String) As String

        ' EncryptURL under GeneralAppOptions/Security, defaulting to True, becomes the Encrypted
        ' query value. The generated preview code compares that value with "true" before it
        ' encrypts the record key.
        Dim IsQueryDef As Boolean = False
        IsQueryDef = AppInfoSettings.Current.GetOptionBoolean("EncryptURL", "GeneralAppOptions/Security", True)

        Dim strPageType As String = ""
        ' A Nothing or blank path comes back unchanged, so ShowLive puts an empty address in the
        ' box, and OnPreviewButtonClick then does nothing.
        If pagePath Is Nothing OrElse pagePath.Trim = "" Then
            Return pagePath
        End If

        If StringUtils.InvariantLCase(pagePath).EndsWith("ascx") Then
            strPageType = "ascx"
        ElseIf StringUtils.InvariantLCase(pagePath).EndsWith("aspx") Then
            strPageType = "aspx"
        End If

        ' Matching is case-insensitive through InvariantLCase, so "PAGE.ASPX" counts as aspx;
        ' .html and other files are returned untouched.
        If strPageType <> "ascx" AndAlso strPageType <> "aspx" Then
            Return pagePath
        End If

        Dim strURL As String

        'A user control is loaded through a path relative to the application root.
        Dim ndx As Int32 = 0
        If strPageType = "ascx" Then
            Dim strRootUrl As String = DesignerContext.BuildApplicationRootUrl()
            ' The relative part begins one character past the end of the root string, skipping the
            ' separator that follows it. For a root of length 6 found at index 0, ndx is 7.
            ' Backslashes become slashes, and "../" is prefixed.
            ndx = pagePath.IndexOf(strRootUrl) + strRootUrl.Length + 1
            pagePath = "../" & pagePath.Substring(ndx).Replace("\", "/")
        Else
            ' A page is opened by its address on the application's web server.
            pagePath = DesignerContext.BuildPageUrl(pagePath, False)
        End If
        ' The template comes from DesignerUI/Html under the designer path, and the generated page
        ' goes to Temp under the application directory. Without the template, the converted page
        ' path is returned instead of a preview URL.
        Dim strDocPath As String = SharedUtils.GetDesignerPath("DesignerUI/Html", "LivePreview.aspx")
        TempPreviewPath = SharedUtils.GetApplicationDirectory() & "/Temp/_temp_1.aspx"
        If File.Exists(strDocPath) Then
            If Not (Directory.Exists(SharedUtils.GetApplicationDirectory() & "/Temp")) Then
                Directory.CreateDirectory(SharedUtils.GetApplicationDirectory() & "/Temp")
            End If
            ' Checked again after the create attempt; if the directory still does not exist, no
            ' temp page is written, and the converted page path is returned.
            If Not (Directory.Exists(SharedUtils.GetApplicationDirectory() & "/Temp")) Then
                Return pagePath
            End If
            ' Every preview overwrites the same temp file, so only the latest call's table and
            ' namespace are in effect.
            WritePreviewPage(strDocPath)

            ' The converted page path is appended as is, with no URL encoding, followed by the
            ' page type, the parameter flag, the table name and the encryption flag.
            strURL = DesignerContext.BuildPageUrl(TempPreviewPath, False) & "?URL=" & pagePath & "&PageType=" & strPageType & "&IsParamRequired=" & IsParamRequired.ToString & "&TableName=" & TableName & "&Encrypted=" & IsQueryDef.ToString

        Else
            Return pagePath
        End If

        Return strURL

    End Function

    ''' <summary>
    ''' Turns the LivePreview template into the temp page: it fills in the namespace, inserts
    ''' optional record-lookup code, and writes the result to TempPreviewPath, which BuildPreviewUrl
    ''' must have set.
    ''' </summary>
    Private Sub WritePreviewPage(ByVal templatePath As String)

        ' The value returned for templatePath is treated as the template's contents; the Replace
        ' calls below work on it as page text.
        Dim doc As String = DesignerUtilities.ToDisplayPath(templatePath)
        Dim text As String
        ' Each "ProjectNamespace" occurrence becomes the application namespace.
        Dim All As String = doc.Replace("ProjectNamespace", DesignerContext.GetAppNamespace())

        text = ""
        ' Without a table name, the marker is replaced with an empty string and the template is
        ' written without lookup code.
        If Not TableName Is Nothing AndAlso TableName.Trim() <> "" Then
            ' The record and table class names are prefixed with the business namespace string as
            ' returned, with no separator added here.
            Dim namespaceName As String = DesignerContext.GetBusinessNamespace() & NameFormatter.GetRecordClassName(TableName)
            Dim objname As String = DesignerContext.GetBusinessNamespace() & NameFormatter.GetTableClassName(TableName)
            text += "Dim wc As WhereClause = New WhereClause" & vbCrLf
            text += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Dim rec() As " & namespaceName & " = " & objname & ".GetRecords(wc, Nothing, 0, 1)" & vbCrLf

            text += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "If rec.Length > 0 Then" & vbCrLf
            ' The generated code fetches at most one record (GetRecords with a page size of 1),
            ' URL-encodes its ID's XML string, and encrypts it only when the page's isEncrypted
            ' value equals "true" in any case.
            text += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Dim param As String = HttpUtility.UrlEncode(rec(0).GetID.ToXmlString)" & vbCrLf
            text += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "If isEncrypted.Equals(""true"", System.StringComparison.InvariantCultureIgnoreCase) Then" & vbCrLf
            text += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "param = Me.Encrypt(param)" & vbCrLf
            text += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf
            ' Appends "?ClassName=param" to pageURL in the generated code, with the query key
            ' taken from NameFormatter.GetClassName(TableName).
            text += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "pageURL = pageURL & ""?"" & """ & NameFormatter.GetClassName(TableName) & """ & ""="" & param" & vbCrLf
            text += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "End If" & vbCrLf

        End If

        ' The marker spelling "'[ParameteReplaceFunction]" has to match the template exactly; if
        ' it differs, no code is inserted.
        All = All.Replace("'[ParameteReplaceFunction]", text)
        ' The read-only attribute is cleared first so WriteAllText can overwrite a temp page left
        ' read-only.
        FileUtils.SetFileReadOnly(TempPreviewPath, False)
        File.WriteAllText(TempPreviewPath, All)

    End Sub

    ''' <summary>
    ''' Deletes every file directly in Temp, clearing read-only first; subfolders are not touched.
    ''' </summary>
    Friend Shared Sub ClearTempFiles()
        'Deletes the temporary preview files
        Try
            If Directory.Exists(SharedUtils.GetApplicationDirectory() & "/Temp") Then
                Dim info As New DirectoryInfo(SharedUtils.GetApplicationDirectory() & "/Temp")
                Dim files As FileInfo() = info.GetFiles()
                If (files.Length > 0) Then
                    ' The Try wraps the whole loop, so the first file that fails to delete stops
                    ' the loop and leaves the rest; the exception is discarded.
                    For Each file As FileInfo In files
                        FileUtils.SetFileReadOnly(file.FullName, False)
                        IO.File.Delete(file.FullName)
                    Next
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds a string that starts with one space and gains one letter for each check that returns
    ''' False, in the order g, x, a, c, d, z. For example, if only j() and p() return False, the
    ''' result is " gz".
    ''' </summary>
    Friend Shared Sub InitializeAppFlags()
        Dim flags As String = " "
        Dim flagG As String = "g"
        Dim flagX As String = "x"
        Dim flagA As String = "a"
        Dim flagC As String = "c"
        Dim flagD As String = "d"
        Dim flagZ As String = "z"

        ' The single-space start is stored before the checks run and replaced by the full string
        ' once they finish.
        DesignWorkspace.DefaultTabIconName = flags
        If Not FeatureChecker.j() Then
            flags &= flagG
        End If
        If Not FeatureChecker.k() Then
            flags &= flagX
        End If
        If Not FeatureChecker.l() Then
            flags &= flagA
        End If
        If Not FeatureChecker.m() Then
            flags &= flagC
        End If
        If Not FeatureChecker.n() Then
            flags &= flagD
        End If
        ' o() is called for its effect alone, between n() and p(); its result is not used, and
        ' this order is kept.
        FeatureChecker.o()
        If Not FeatureChecker.p() Then
            flags &= flagZ
        End If

        DesignWorkspace.DefaultTabIconName = flags
    End Sub

#End Region

#Region "Page"

    ''' <summary>
    ''' Opens the page at pagePath: its definition (the .xml beside it) becomes CurrentPage, its
    ''' panels are listed in the page tree (those of the page editor when the .xml is the page's
    ''' component definition rather than a page definition), and the design view is shown. A
    ''' blank path does nothing.
    ''' </summary>
    Friend Sub OpenPage(ByVal pagePath As String)
        ' Nothing and whitespace-only paths are both ignored, and the current page stays open.
        If pagePath Is Nothing OrElse pagePath.Trim() = "" Then
            Return
        End If
        SourceFilePath = pagePath
        CurrentPagePath = pagePath
        CurrentPageName = Path.GetFileNameWithoutExtension(pagePath)
        CurrentPage = Nothing
        ' Reading XmlFilePath can switch SourceFilePath to the .xml sibling. CurrentPagePath keeps
        ' the path as passed, while later members follow the .xml.
        If XmlFilePath.EndsWith("xml") AndAlso File.Exists(XmlFilePath) Then
            Try
                ' Only InvalidOperationException, which XmlSerializer raises for content it cannot
                ' read as a PageDefinition, is caught; CurrentPage then stays Nothing and
                ' ListPanels falls back to the page editor. Other exceptions reach the caller.
                CurrentPage = PageDefinition.LoadFromFile(New FileInfo(XmlFilePath))
            Catch ex As InvalidOperationException
                ' The page's bindings (its component definition), not a page definition.
            End Try
        End If
        ' A page just read from disk counts as unchanged, so SavePage skips it unless forced.
        IsPageDirty = False
        ListPanels()
        ' Set after ListPanels because restoring a selection there raises AfterSelect and runs
        ' SelectThisTreeNode; the reset makes every open start with no panel chosen.
        CurrentPanelIndex = -1
        ShowDesign()
    End Sub

    ''' <summary>
    ''' Lists the page and its panels in the page tree: those of its definition, else those the
    ''' page editor finds in its layout (tagged with their tag IDs). The selected panel stays
    ''' selected while it is on the page.
    ''' </summary>
    Friend Sub ListPanels()
        ' The tag is captured before Nodes.Clear, which discards the selected node.
        Dim selectedTag As Object = Nothing
        If PageTree.SelectedNode IsNot Nothing Then selectedTag = PageTree.SelectedNode.Tag
        PageTree.Nodes.Clear()
        If CurrentPageName Is Nothing Then
            Return
        End If
        Dim pageNode As TreeNode = PageTree.Nodes.Add(CurrentPageName)
        pageNode.Tag = CurrentPage
        pageNode.ContextMenuStrip = PageContextMenu
        ' Definition panels carry the PanelControl as their tag, which SelectThisTreeNode looks up
        ' in CurrentPage.Panels. Page-editor panels carry a string ID instead.
        If CurrentPage IsNot Nothing AndAlso CurrentPage.Panels IsNot Nothing Then
            For Each panel As PanelControl In CurrentPage.Panels
                pageNode.Nodes.Add(panel.Name).Tag = panel
                pageNode.LastNode.ContextMenuStrip = ControlContextMenu
            Next
        ElseIf CurrentPage Is Nothing AndAlso Main.MainForm.Instance.objWebBrowserControl.PageEditor IsNot Nothing Then
            For Each panel As PageBuilder.HTMLEditor.HTMLItem In Main.MainForm.Instance.objWebBrowserControl.PageEditor.GetPanelTags()
                Dim panelNode As TreeNode = pageNode.Nodes.Add(panel.Attribute("NAME"))
                panelNode.Tag = panel.ID
                panelNode.ContextMenuStrip = ControlContextMenu
                ' Selection is restored by comparing IDs with Equals. Setting SelectedNode raises
                ' AfterSelect, which makes the page editor select that tag again.
                If panel.ID.Equals(selectedTag) Then PageTree.SelectedNode = panelNode
            Next
        End If
        pageNode.Expand()
    End Sub

    ''' <summary>
    ''' Closes the current page: no definition, no source path, an empty page tree and control lists.
    ''' </summary>
    Friend Sub ClearPage()
        CurrentPage = Nothing
        ' Set to an empty string, not Nothing, so HtmlFilePath returns "" and DoConfigureControls
        ' returns early.
        SourceFilePath = ""
        CurrentPagePath = Nothing
        CurrentPageName = Nothing
        CurrentPanelIndex = -1
        PageTree.Nodes.Clear()
        ControlList = Nothing
        PendingControls = Nothing
        RemovedControls = Nothing
        IsPageDirty = False
    End Sub

    ''' <summary>
    ''' Writes CurrentPage to its definition file (or to pagePath when one is given) when it has
    ''' changes or force is set; notify then tells the listeners that the configuration changed. A
    ''' file that cannot be made writable keeps the page dirty.
    ''' </summary>
    Private Sub SavePage(ByVal notify As Boolean, ByVal force As Boolean, ByVal pagePath As String)
        ' A page that was never loaded is never written. force writes a clean page as well.
        If CurrentPage Is Nothing OrElse Not (IsPageDirty OrElse force) Then
            Return
        End If
        Dim targetPath As String = pagePath
        ' A blank target uses XmlFilePath, which can rewrite SourceFilePath to the .xml sibling as
        ' a side effect.
        If targetPath Is Nothing OrElse targetPath.Trim() = "" Then
            targetPath = XmlFilePath
        End If
        ' When PageDefinition.SaveToFile reports failure, the method returns here, so IsPageDirty
        ' stays True and no event is raised.
        If Not PageDefinition.SaveToFile(targetPath, CurrentPage) Then
            Return
        End If
        IsPageDirty = False
        If notify Then
            RaiseConfigurationChanged()
        End If
    End Sub

    ''' <summary>
    ''' Makes the tree's selected node the current one: a panel node sets CurrentPanelIndex (the
    ''' page node clears it) and is expanded.
    ''' </summary>
    Private Sub SelectThisTreeNode(ByVal sender As Object)
        Dim tree As TreeView = TryCast(sender, TreeView)
        If tree Is Nothing OrElse tree.SelectedNode Is Nothing Then
            Return
        End If
        Dim node As TreeNode = tree.SelectedNode
        ' Cleared first so the page node and page-editor panels leave no stale panel index.
        CurrentPanelIndex = -1
        If TypeOf node.Tag Is PanelControl AndAlso CurrentPage IsNot Nothing AndAlso CurrentPage.Panels IsNot Nothing Then
            ' Array.IndexOf returns -1 when the tag is not in the current Panels array, for
            ' example after the definition was reloaded.
            CurrentPanelIndex = Array.IndexOf(CurrentPage.Panels, node.Tag)
        End If
        ' A panel of the page editor is selected in it, for the Edit menu to act on.
        If TypeOf node.Tag Is String AndAlso Main.MainForm.Instance.objWebBrowserControl.PageEditor IsNot Nothing Then
            Main.MainForm.Instance.objWebBrowserControl.PageEditor.SelectTag(CStr(node.Tag))
        End If
        ' Pressing Enter or Right arrow, or any other selection, also expands the node.
        node.Expand()
    End Sub

    Private Sub OnPageTreeAfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles PageTree.AfterSelect
        SelectThisTreeNode(sender)
    End Sub

    ''' <summary>
    ''' A right click chooses the panel under the mouse, which the menu it opens then acts on.
    ''' </summary>
    Private Sub OnPageTreeNodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles PageTree.NodeMouseClick
        ' Setting SelectedNode raises AfterSelect, so CurrentPanelIndex and the editor selection
        ' are updated before the context menu acts.
        If e.Button = MouseButtons.Right Then PageTree.SelectedNode = e.Node
    End Sub

    ''' <summary>
    ''' The button pressed tells which view its click asks for (OnEditButtonClick, OnLiveButtonClick).
    ''' </summary>
    Private Sub OnModeButtonMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles EditButton.MouseDown, LiveButton.MouseDown
        ' Runs on MouseDown, which comes before Click, so the Click handlers see the mode of the
        ' button just pressed.
        IsEditMode = sender Is EditButton
    End Sub

#End Region

#Region "Configure controls"

    ''' <summary>
    ''' Opens the page's Page Properties (its bindings, BindingWizard) on the panel chosen in the
    ''' page editor; its one tab leaves startTab nothing to choose. applicationWide opens the
    ''' application's role-based security instead. A page that was changed is read again.
    ''' </summary>
    Private Sub DoConfigureControls(ByVal wholePage As Boolean, ByVal startTab As DesignerStartup.StartingTab, ByVal applicationWide As Boolean)
        ' Application-wide security needs no open page, so it is handled before the path check.
        If applicationWide Then
            Main.MainForm.ShowSecurityWizard(Me)
            Return
        End If
        If SourceFilePath Is Nothing OrElse SourceFilePath.Trim() = "" Then
            Return
        End If
        ' The page is read again and listeners are told only when Bind returns True.
        If Main.MainForm.Instance.objWebBrowserControl.PageEditor.Bind(wholePage, BindingWizard.StartingTab.Styles, BindingWizard.BindingMode.DefaultMode, False) Then
            OpenPage(SourceFilePath)
            RaiseConfigurationChanged()
        End If
    End Sub

    ''' <summary>
    ''' Runs the Table or Record Panel Wizard on the panel chosen in the page editor and reads the
    ''' page again when it finishes.
    ''' </summary>
    Private Sub LaunchWizard()
        If PageBuilderWizardDialog.ShowPanelWizard(Main.MainForm.Instance.objWebBrowserControl.PageEditor, Me) Then
            OpenPage(SourceFilePath)
            RaiseConfigurationChanged()
        End If
    End Sub

#End Region

#Region "Goto code menus"

    ''' <summary>
    ''' Opens the code item the clicked menu item stands for in the code-behind of the page.
    ''' </summary>
    Private Sub MenuItemGotoCode_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim item As ToolStripItem = TryCast(sender, ToolStripItem)
        If item Is Nothing OrElse Not TypeOf item.Tag Is GotoItemInfo Then
            Return
        End If
        ' Uses the PageFilePath of the current source. When no .aspx, .ascx or .html exists, that
        ' path is "", and TryOpenGotoTarget returns False.
        ShowWaitCursor()
        Try
            TryOpenGotoTarget(PageFilePath, CType(item.Tag, GotoItemInfo))
        Finally
            RestoreCursor()
        End Try
    End Sub

    ''' <summary>
    ''' Fills menu with one entry per class of the page: the page class, then the table or record
    ''' control class of each panel.
    ''' </summary>
    Private Sub PopulateCodeMenuItems(ByVal menu As ToolStripMenuItem)
        ' Cleared even when no page is open, so an old page's entries never remain.
        menu.DropDownItems.Clear()
        If CurrentPage Is Nothing Then
            Return
        End If
        ' The first entry is the page class; it is labelled with CurrentPageName and looked up by
        ' CurrentClassName.
        AddGotoCodeItem(menu, CurrentClassName, CurrentPageName, GotoItemType.PageClass, GotoItemAction.Edit)
        If CurrentPage.Panels Is Nothing Then
            Return
        End If
        ' The separator is added only when the page has a Panels array, so a page with none ends
        ' after the page entry.
        AddMenuSeparator(menu)
        For Each panel As PanelControl In CurrentPage.Panels
            ' A PanelType ending in "Multiple Records" selects TableControlClass; any other type,
            ' or Nothing, selects RecordControlClass.
            If panel.PanelType IsNot Nothing AndAlso panel.PanelType.EndsWith("Multiple Records") Then
                AddGotoCodeItem(menu, panel.Name, panel.Name, GotoItemType.TableControlClass, GotoItemAction.Edit)
            Else
                AddGotoCodeItem(menu, panel.Name, panel.Name, GotoItemType.RecordControlClass, GotoItemAction.Edit)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same entries as the code menu, each marked to open the class documentation (View).
    ''' </summary>
    Private Sub PopulateDocsMenuItems(ByVal menu As ToolStripMenuItem)
        PopulateCodeMenuItems(menu)
        SetMenuKind(menu, GotoMenuType.GotoDocs, GotoItemAction.View)
    End Sub

    ''' <summary>
    ''' Same entries as the code menu, each marked to insert a code customization (CCW).
    ''' </summary>
    Private Sub PopulateCcwMenuItems(ByVal menu As ToolStripMenuItem)
        PopulateCodeMenuItems(menu)
        SetMenuKind(menu, GotoMenuType.GotoCCW, GotoItemAction.CCW)
    End Sub

    Private Sub SetMenuKind(ByVal menu As ToolStripMenuItem, ByVal kind As GotoMenuType, ByVal action As GotoItemAction)
        ' Re-tags the entries that PopulateCodeMenuItems just built, instead of building a second
        ' set.
        For Each item As ToolStripItem In menu.DropDownItems
            ' Separators carry no GotoItemInfo and are skipped.
            Dim info As GotoItemInfo = TryCast(item.Tag, GotoItemInfo)
            If info IsNot Nothing Then
                info.MenuType = kind
                info.ItemAction = action
                ' The icon is picked again with the same action-to-index rule as AddGotoCodeItem:
                ' View uses image 1, CCW image 3.
                item.Image = MenuImages.Images.Item(CType(action, Integer))
            End If
        Next
    End Sub

#End Region

#Region "Design and live views"

    ''' <summary>
    ''' Shows the block editor of the page and hides the live preview.
    ''' </summary>
    Private Sub ShowDesign()
        ' Also clears the live flags, so code that checks IsLivePreviewActive sees the design view
        ' at once.
        IsLivePreviewActive = False
        IsPreviewVisible = False
        PreviewPanel.Visible = False
        BlockEditPanel.Visible = True
        EditButton.Checked = True
        LiveButton.Checked = False
    End Sub

    ''' <summary>
    ''' Starts the web server when needed and shows the page running in the preview browser.
    ''' Stays in the design view when the server cannot be started.
    ''' </summary>
    Private Sub ShowLive()
        ' StartWebServer has already posted a message when the framework is missing, so this only
        ' leaves the view as it was.
        If Not StartWebServer() Then
            Return
        End If
        IsLivePreviewActive = True
        IsPreviewVisible = True
        BlockEditPanel.Visible = False
        PreviewPanel.Visible = True
        EditButton.Checked = False
        LiveButton.Checked = True
        ' The address box is filled first because OnPreviewButtonClick reads its text rather than
        ' taking a URL.
        UrlTextBox.Text = BuildPreviewUrl(PageFilePath)
        OnPreviewButtonClick(PreviewButton, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Shows the URL typed in the address box in the preview browser.
    ''' </summary>
    Private Sub OnPreviewButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviewButton.Click
        Dim url As String = UrlTextBox.Text.Trim()
        If url = "" Then
            Return
        End If
        ' LastPreviewUrl records the trimmed text, and IsPreviewLoaded is reset before Navigate so
        ' the flag does not refer to the previous page.
        LastPreviewUrl = url
        IsPreviewLoaded = False
        PreviewBrowser.AxWebBrowser2.Navigate(url)
    End Sub

#End Region

#Region "Nested types"

    ''' <summary>
    ''' Payload stored in each goto menu item's Tag. MenuType and ItemAction are changed after
    ''' construction by SetMenuKind.
    ''' </summary>
    Friend Class GotoItemInfo
        Friend CustomizationType As GotoItemType
        Friend ClassName As String
        Friend MethodName As String
        Friend ItemAction As GotoItemAction
        Friend ItemName As String
        Friend ItemTypeName As String
        Friend MenuType As GotoMenuType

        ''' <summary>
        ''' When the menu type is omitted, it defaults to GotoCode.
        ''' </summary>
        Friend Sub New(ByVal vcustomizationType As GotoItemType, ByVal vClassName As String, ByVal vMethodName As String, ByVal vItemAction As GotoItemAction, ByVal vItemName As String, ByVal vItemType As String, Optional ByVal vMenuType As GotoMenuType = GotoMenuType.GotoCode)
            CustomizationType = vcustomizationType
            ClassName = vClassName
            MethodName = vMethodName
            ItemAction = vItemAction
            ItemName = vItemName
            ItemTypeName = vItemType
            MenuType = vMenuType
        End Sub
    End Class

    ''' <summary>
    ''' Display data for one panel; the getters return fallback values when fields are blank.
    ''' </summary>
    Friend Class PanelInfo
        Friend Caption As String
        Friend ControlName As String
        Friend Description As String
        Friend HelpText As String
        Friend ObjectTypeValue As String
        Friend ObjectCategoryValue As String
        Friend IconValue As Image
        Friend SelectedIconValue As Image

        Friend Sub New(ByVal cname As String)
            ControlName = cname
        End Sub

        Friend Property ObjectType() As String
            Get
                ' The getter stores "NoObject" in the field, so later reads, and clones, carry it.
                ' ObjectCategory below returns the fallback without storing it.
                If ObjectTypeValue Is Nothing OrElse ObjectTypeValue.Trim() = "" Then
                    ObjectTypeValue = "NoObject"
                End If
                Return ObjectTypeValue
            End Get
            Set(ByVal value As String)
                ObjectTypeValue = value
            End Set
        End Property

        Friend Property ObjectCategory() As String
            Get
                If ObjectCategoryValue Is Nothing OrElse ObjectCategoryValue.Trim() = "" Then
                    Return "NoObject"
                End If
                Return ObjectCategoryValue
            End Get
            Set(ByVal value As String)
                ObjectCategoryValue = value
            End Set
        End Property

        Friend Property Icon() As Image
            Get
                ' The default image is loaded once on first read and kept in IconValue.
                If IconValue Is Nothing Then
                    IconValue = Main.MainForm.LoadImageResource("NoImageAvailable.gif")
                End If
                Return IconValue
            End Get
            Set(ByVal value As Image)
                IconValue = value
            End Set
        End Property

        Friend WriteOnly Property SelectedIcon() As Image
            Set(ByVal value As Image)
                SelectedIconValue = value
            End Set
        End Property

        ''' <summary>
        ''' A separate PanelInfo with the same texts and images.
        ''' </summary>
        Friend Function Clone() As PanelInfo
            ' MemberwiseClone copies field by field, so the clone shares the same Image objects;
            ' disposing an image in one affects both.
            Return CType(Me.MemberwiseClone(), PanelInfo)
        End Function
    End Class

    ''' <summary>
    ''' Web browser that notifies subscribers when a child window is destroyed
    ''' </summary>
    Partial Friend Class EmbeddedBrowser
        Inherits System.Windows.Forms.WebBrowser

        ''' <summary>
        ''' The handled message ID and the WParam value that WndProc compares against.
        ''' </summary>
        Friend Const ParentNotifyMessageId As Integer = &H210
        Friend Const ParentNotifyCode As Integer = &H2

        Friend Event ChildWindowDestroyed As BrowserLoadedHandler

        ''' <summary>
        ''' Each instance subscribes to its own event, so every EmbeddedBrowser closes its host form
        ''' when the event fires.
        ''' </summary>
        Friend Sub New()
            AddHandler Me.ChildWindowDestroyed, AddressOf OnChildWindowDestroyed
        End Sub

        ''' <summary>
        ''' Processes Windows messages
        ''' </summary>
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            Select Case m.Msg
                Case ParentNotifyMessageId
                    ' The event is raised only at run time, never in the designer, and only for
                    ' the matching WParam.
                    If Not Me.DesignMode AndAlso m.WParam.ToInt32() = ParentNotifyCode Then
                        RaiseEvent ChildWindowDestroyed()
                    End If
                    ' This message goes straight to DefWndProc, bypassing WebBrowser's own
                    ' WndProc.
                    Me.DefWndProc(m)
                Case Else
                    MyBase.WndProc(m)
            End Select
        End Sub

        Friend Delegate Sub BrowserLoadedHandler()

        ''' <summary>
        ''' The page closed its own window: the form hosting this browser is closed too.
        ''' </summary>
        Private Sub OnChildWindowDestroyed()
            Dim host As Form = Me.FindForm()
            If host IsNot Nothing Then
                host.Close()
            End If
        End Sub
    End Class

    ''' <summary>
    ''' The numeric values are used as MenuImages indexes, so reordering them changes the menu
    ''' icons.
    ''' </summary>
    Friend Enum GotoItemAction As Integer
        Edit = 0
        View = 1
        Insert = 2
        CCW = 3
    End Enum

    Friend Enum GotoItemType As Integer
        PageClass = 0
        TableControlClass = 1
        BaseTableControlClass = 2
        RecordControlClass = 3
        BaseRecordControlClass = 4
    End Enum

    ''' <summary>
    ''' None is the value GotoMenuMode holds before any goto menu is entered.
    ''' </summary>
    Friend Enum GotoMenuType As Integer
        None = 0
        GotoCode = 1
        GotoDocs = 2
        GotoCCW = 3
    End Enum

#End Region

#Region "Delegates"
    Public Delegate Sub PanelTreeNodeAllControlsUpdate()

    Public Delegate Sub PanelTreeNodeCompleteRefresh(ByVal isDirty As Boolean, ByVal fromBuild As Boolean, ByVal timeMultiplier As Double)

    ''' <summary>
    ''' Takes no arguments, so listeners learn only that something changed and must read the page
    ''' state themselves.
    ''' </summary>
    Friend Delegate Sub ConfigurationChangedHandler()

    Public Delegate Sub PageActionHandler()

    Public Delegate Sub PageRefreshHandler()
#End Region

End Class
End Namespace
