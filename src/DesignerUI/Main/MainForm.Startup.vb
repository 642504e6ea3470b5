Imports System.Net
Imports System.Threading
Imports System.Xml
Imports GalvaVik.Designer

Namespace DesignerUI.Main

    ''' <summary>
    ''' The start of the main window: the panes its constructor builds, the background work it
    ''' starts, and the one-time work once it is shown (proxy keys in Designer.config, the
    ''' splash screen, the licence check, the last application).
    ''' </summary>
    Partial Friend Class MainForm
        Inherits System.Windows.Forms.Form

        ''' <summary>The Design tab of the open page (View > Page Panels, Live Preview, Design Mode).</summary>
        Friend objPageConfigurator As PageConfiguratorControl

        ''' <summary>The Toolbox pane, docked with the tree and See Also panes.</summary>
        Friend WithEvents objToolboxContent As Crownwood.DotNetMagic.Docking.Content

        ''' <summary>
        ''' Which toolbar commands the page editor allows; EnableOrDisableButtons applies it.
        ''' </summary>
        Friend Class ToolbarEnableState
            Friend Property Save As Boolean
            Friend Property Undo As Boolean
            Friend Property Redo As Boolean
            Friend Property MoveUp As Boolean
            Friend Property MoveDown As Boolean
            Friend Property MoveLeft As Boolean
            Friend Property MoveRight As Boolean
            Friend Property Delete As Boolean
            Friend Property InsertFilter As Boolean
            Friend Property EditHTML As Boolean
            Friend Property ComponentProperties As Boolean
            Friend Property PanelProperties As Boolean
            Friend Property InsertColumn As Boolean
            Friend Property InsertRow As Boolean
            Friend Property InsertGENItem As Boolean
            Friend Property InsertPanel As Boolean
            Friend Property ConfigurationWizard As Boolean
            Friend Property CustomizationWizard As Boolean
        End Class

#Region " Panes built by the constructor "

        ''' <summary>
        ''' The main tab control, with its Start Page, fills the work area between the toolbar and
        ''' the status bar.
        ''' </summary>
        Private Sub InitializeMainTabControl()
            Me.objMainTabControl = New MainTabControl()
            Me.objMainTabControl.Dock = DockStyle.Fill
            Me.objMainPanel.Controls.Add(Me.objMainTabControl)
            ' The open page's preview on its Design tab; the Edit menu and the editors expect it.
            Me.objWebBrowserControl = New WebBrowserHostControl()
            Me.objWebBrowserControl.Dock = DockStyle.Fill
            ' The Design tab is the page configurator: the Page Panels pane beside the page, shown
            ' in the editor (Design Mode) or running (Live Preview).
            Me.objPageConfigurator = New PageConfiguratorControl()
            Me.objPageConfigurator.Dock = DockStyle.Fill
            Me.objPagePropertiesTabControl.tabpageDesign.Controls.Add(Me.objPageConfigurator)
            Me.objPageConfigurator.BlockEditPanel.Controls.Add(Me.objWebBrowserControl)
            If Not Me.miView_Configurator.Checked Then Me.objPageConfigurator.DockManager.HideContent(Me.objPageConfigurator.ConfigurerContent)
            AddHandler Me.objPageConfigurator.EditButton.Click, AddressOf OnPageViewButtonClick
            AddHandler Me.objPageConfigurator.LiveButton.Click, AddressOf OnPageViewButtonClick
            ' The page editor's source panel, whose undo and redo the page editor asks for too.
            Me.CurrentPageBuilderPanel = New PageBuilderPanel()
            ' Below the page, the layout source of the item selected in it (View > Layout Source).
            Me.CurrentPageBuilderPanel.Dock = DockStyle.Bottom
            Me.CurrentPageBuilderPanel.Height = 160
            Me.CurrentPageBuilderPanel.Visible = False
            Me.objPageConfigurator.BlockEditPanel.Controls.Add(Me.CurrentPageBuilderPanel)
        End Sub

        ''' <summary>
        ''' The Output pane at the bottom of the work area: a read-only rich text box that build
        ''' and status messages go to. It stays hidden until View > Output or a message shows it.
        ''' </summary>
        Private Sub InitializeOutputArea()
            Me.statusManager = New StatusBarManager()
            Me.objOutputArea = New Khendys.Controls.ExRichTextBox()
            Me.objOutputArea.ReadOnly = True
            Me.objOutputArea.WordWrap = False
            Me.objOutputAreaDockingManager = New Crownwood.DotNetMagic.Docking.DockingManager(Me.objMainPanel)
            Me.objOutputAreaContent = Me.objOutputAreaDockingManager.AddContent(New Crownwood.DotNetMagic.Docking.Content(Me.objOutputArea, "Output"), DockStyle.Bottom, 150)
            Me.objOutputAreaDockingManager.HideAllContents()
            Me.miView_Output.Checked = False
            Me._addStatusMessage = New AddStatusMessage(AddressOf AppendStatusMessage)
            AddHandler MessageHub.Instance.StatusMessage, AddressOf OnStatusMessage
            AddHandler Me.Disposed, Sub(sender, e) RemoveHandler MessageHub.Instance.StatusMessage, AddressOf OnStatusMessage
        End Sub

        ''' <summary>
        ''' Every status message (the build's steps and compiler lines among them) goes to the
        ''' Output pane, from whichever thread posts it. A worker's message is queued to the UI
        ''' thread (BeginInvoke): the UI thread may be waiting for that worker.
        ''' </summary>
        Private Sub OnStatusMessage(ByVal sender As Object, ByVal e As StatusMessageEventArgs)
            If e.Priority = MessageHub.MessagePriority.Trace OrElse IsDisposed Then Return
            If Not InvokeRequired Then
                AppendStatusMessage(e.Message)
                Return
            End If
            Try
                BeginInvoke(_addStatusMessage, e.Message)
            Catch ex As InvalidOperationException
                ' the window is closing
            End Try
        End Sub

        ''' <summary>Adds a line to the Output pane, and shows the pane when the build asked for it.</summary>
        Private Sub AppendStatusMessage(ByVal message As String)
            objOutputArea.AppendText(message & Environment.NewLine)
            If statusManager.AutoShowMessageWindow AndAlso Not miView_Output.Checked Then ContextManager.ShowOutputArea(True)
        End Sub

        ''' <summary>
        ''' The docked panes of the work area: the Application Explorer tree and the Toolbox on the
        ''' left, See Also on the right. Each shows only when its View menu item is checked.
        ''' </summary>
        Private Sub InitializeDockingManager()
            Me.objDockingManager = New Crownwood.DotNetMagic.Docking.DockingManager(Me.objMainPanel)

            Me.objTreeView = New ProjectTreeView()
            Me.objTreeViewContent = Me.objDockingManager.AddContent(New Crownwood.DotNetMagic.Docking.Content(Me.objTreeView, "Application Explorer"), DockStyle.Left, 250)

            Me.objToolboxContent = Me.objDockingManager.AddContent(New Crownwood.DotNetMagic.Docking.Content(New TreeView(), "Toolbox"), DockStyle.Left, 180)

            Me.seeAlsoCtl = New SeeAlsoControl()
            Me.objSeeAlsoContent = Me.objDockingManager.AddContent(New Crownwood.DotNetMagic.Docking.Content(Me.seeAlsoCtl, "See Also"), DockStyle.Right, 200)

            If Not Me.miView_ApplicationExplorer.Checked Then Me.objDockingManager.HideContent(Me.objTreeViewContent)
            If Not Me.miView_Toolbox.Checked Then Me.objDockingManager.HideContent(Me.objToolboxContent)
            If Not Me.miView_SeeAlso.Checked Then Me.objDockingManager.HideContent(Me.objSeeAlsoContent)
        End Sub

        ''' <summary>
        ''' The knowledge-base search at the right end of the toolbar: label, text box and Go
        ''' button. Enter in the box and Go both search.
        ''' </summary>
        Private Sub InitializeMainToolBarSearchPanel()
            Dim searchPanel As New Panel()
            searchPanel.Dock = DockStyle.Right
            searchPanel.Width = Me.btnGo.Right + 8
            searchPanel.Controls.Add(Me.lblSearch)
            searchPanel.Controls.Add(Me.tbxSearchString)
            searchPanel.Controls.Add(Me.btnGo)
            Me.objMainToolbarPanel.Controls.Add(searchPanel)
            ' The toolbar fills what the search panel leaves, so it is laid out after it.
            Me.objMainToolbar.BringToFront()
        End Sub

        ''' <summary>
        ''' The New drop-down shows the images of its items (LoadImages) at their own 16 x 16 size.
        ''' </summary>
        Private Sub LoadNewButtonContextMenuImages()
            Me.ContextMenuNew.ImageScalingSize = New Size(16, 16)
        End Sub

        ''' <summary>
        ''' The page image of the Current Page item of the Run drop-down; the other Run images come
        ''' from LoadImages.
        ''' </summary>
        Private Sub LoadRunButtonContextMenuImages()
            Me.imageAspxPage = LoadImageResource("aspx_page.gif")
            Me.ContextMenuRun.ImageScalingSize = New Size(16, 16)
        End Sub

        ''' <summary>
        ''' Fills the Run drop-down: the application, the current page, and the troubleshooting
        ''' wizard. Current Page is enabled only when a page is selected (ContextManager).
        ''' </summary>
        Private Sub SetupRunButtonContextMenu()
            Me.miRun_Application2 = New ToolStripMenuItem("&Application")
            Me.miRun_Application2.Image = Me.imageRun
            Me.miRun_Current_Page2 = New ToolStripMenuItem("Current &Page")
            Me.miRun_Current_Page2.Image = Me.imageAspxPage
            Me.miRun_Current_Page2.Enabled = False
            Me.miRun_RuntTroubleShootingWizard2 = New ToolStripMenuItem("Run &Troubleshooting Wizard...")
            Me.miRun_RuntTroubleShootingWizard2.Image = Me.imageExclamation

            Me.ContextMenuRun.Items.Clear()
            Me.ContextMenuRun.Items.Add(Me.miRun_Application2)
            Me.ContextMenuRun.Items.Add(Me.miRun_Current_Page2)
            Me.ContextMenuRun.Items.Add(New ToolStripSeparator())
            Me.ContextMenuRun.Items.Add(Me.miRun_RuntTroubleShootingWizard2)
            Me.tbbRunMenu.DropDown = Me.ContextMenuRun
        End Sub

#End Region

#Region " Background work started by the constructor "

        ''' <summary>
        ''' Whether the vendor start page can be reached, directly or through the proxy of
        ''' Designer.config (UseCustomProxySettings) or of the system. Sets IsInternetAvailable,
        ''' UseProxy, ProxyObj and RequestTimeOutValue.
        ''' </summary>
        Private Sub CheckForInternetAvailability()
            Dim online As Boolean = False
            Dim proxy As WebProxy = Nothing
            Dim url As String = StartPageControl._startPageUrl
            Try
                _requestTimeOutValue = GetRequestTimeOut()
                If useCustomProxyCredentials() Then
                    proxy = GetCustomProxyObject()
                    proxy.Credentials = GetCustomProxyCredentials()
                    online = BaseClasses.Utils.NetUtils.TestUrl(url, True, _requestTimeOutValue, userAgent, proxy)
                Else
                    proxy = TryCast(WebRequest.DefaultWebProxy, WebProxy)
                    If proxy IsNot Nothing AndAlso proxy.Address IsNot Nothing Then
                        proxy.Credentials = CredentialCache.DefaultCredentials
                        FindOutIfDefaultCredentialNeeded(online, url, True, _requestTimeOutValue, userAgent, proxy)
                    Else
                        proxy = Nothing
                        online = BaseClasses.Utils.NetUtils.TestUrl(url, True, _requestTimeOutValue, userAgent, Nothing)
                    End If
                End If
            Catch ex As Exception
                online = False
            End Try
            _proxyObj = proxy
            _useProxy = proxy IsNot Nothing
            _isInternetAvailable = online
        End Sub

        ''' <summary>Compiles the page and layout templates (PageTemplates\Page.xsl) ahead of use.</summary>
        Private Sub PageXSLCompileTransfrom()
            Try
                Designer.NewPageTransform.Initialize()
            Catch ex As Exception
                ' Compiled again on first use, where the error is reported.
            End Try
        End Sub

        ''' <summary>Compiles the menu template (CodeGenerator\PageTemplates\Menu.xsl) ahead of use.</summary>
        Private Sub MenuXSLCompileTransform()
            Try
                Designer.MenuTransformer.LoadMenu()
            Catch ex As Exception
                ' Compiled again on first use, where the error is reported.
            End Try
        End Sub

        ''' <summary>
        ''' Ends the splash screen process started before the designer (its id came with /pid), if
        ''' it is still running.
        ''' </summary>
        Friend Shared Sub KillSplashScreen()
            If SplashProcessId = 0 Then Return
            Try
                Dim splash As Process = Process.GetProcessById(SplashProcessId)
                If Not splash.HasExited Then splash.Kill()
            Catch ex As Exception
                ' Already gone.
            End Try
            SplashProcessId = 0
        End Sub

#End Region

#Region " Activation "

        ''' <summary>
        ''' Loading scales the window to a font other than the one it was laid out for
        ''' (AutoScaleBaseSize, as under Mono); the size the constructor chose is set again, so the
        ''' window opens as large as it was closed, or at 1024 x 768.
        ''' </summary>
        Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            Me.Size = MainWindowSize
        End Sub

        Private Sub MainForm_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
            _isActivated = True
            InitialActivation()
        End Sub

        ''' <summary>
        ''' The window is shown: the start's one-time work runs now, whether or not an activation
        ''' comes (without a window manager none comes before the first click).
        ''' </summary>
        Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            InitialActivation()
        End Sub

        ''' <summary>
        ''' The one-time work of the start, run by whichever comes first, the window being shown
        ''' or activated: the proxy keys of Designer.config, the splash screen, the licence check,
        ''' and the last application. Without a valid licence the window stays in its no-licence
        ''' state, where only File > Exit and Help > Activate work.
        ''' </summary>
        Private Sub InitialActivation()
            If _initialActivation Then Return
            _initialActivation = True

            Try
                CreateProxySettingsInDesignerConfig()
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "GalvaVik Designer", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            KillSplashScreen()

            If Not GalvaVik.Tools.M.A(False) Then
                ' No application is open, and without a licence nothing else works either.
                ContextManager.SetNoOpenApplication()
                ContextManager.SetNoValidLicense()
            ElseIf DesignerSettings.Current.LastOpenApplication <> "" Then
                ApplicationFolderHelper.OpenApplication(DesignerSettings.Current.LastOpenApplication, False)
            Else
                ContextManager.SetNoOpenApplication()
            End If
        End Sub

        Private Sub MainForm_Deactivate(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Deactivate
            _isActivated = False
        End Sub

        ''' <summary>
        ''' The close box ends the program as File > Exit does: the open page is saved first, and
        ''' a failed save keeps the window open.
        ''' </summary>
        Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            If Not FileMenuHandler.Save() Then e.Cancel = True
        End Sub

#End Region

#Region " Entity changes "

        ''' <summary>
        ''' The hub through which the wizards and panes tell each other what they changed.
        ''' </summary>
        Friend ReadOnly Property MainEntityChangeHandler() As EntityChangeEventHandler
            Get
                If _MainEntityChangeHandler Is Nothing Then _MainEntityChangeHandler = New EntityChangeEventHandler()
                Return _MainEntityChangeHandler
            End Get
        End Property

        ''' <summary>
        ''' A change to what the Application Explorer shows (database servers, connections,
        ''' tables, pages, or everything) refreshes the tree, unless the change is deferred.
        ''' </summary>
        Private Sub HandleEntityChange(ByVal sender As Object, ByVal e As EntityChangeEventArgs)
            If e.Defer OrElse e.Action = EntityChangeEventArgs.EntityAction.Selected Then Return
            Select Case e.Type
                Case EntityChangeEventArgs.EntityType.DBServer, EntityChangeEventArgs.EntityType.DBConnection, _
                     EntityChangeEventArgs.EntityType.Table, EntityChangeEventArgs.EntityType.ASPXFile, _
                     EntityChangeEventArgs.EntityType.All
                    HandleRefreshTree()
            End Select
        End Sub

        ''' <summary>The same, for a sender that waits on done.</summary>
        Private Sub HandleEntityChange(ByVal sender As Object, ByVal e As EntityChangeEventArgs, ByRef done As AutoResetEvent)
            Try
                HandleEntityChange(sender, e)
            Finally
                If done IsNot Nothing Then done.Set()
            End Try
        End Sub

#End Region

#Region " Helpers the other parts call "

        ''' <summary>The appSettings element of a configuration file, or Nothing.</summary>
        Private Shared Function GetAppSettingsNode(ByVal configDocument As XmlDocument) As XmlNode
            Return configDocument.SelectSingleNode("configuration/appSettings")
        End Function

        ''' <summary>The page a browser shows while the next one is written.</summary>
        Private Shared Function GetBlankPageUrl() As String
            Return "about:blank"
        End Function

        ''' <summary>
        ''' The Application Wizard builds the new application like Build does, with the wizard as
        ''' the owner of the build dialog.
        ''' </summary>
        Private Sub ProcessBuildApplicationOnAppwiz(ByRef buildDlg As BuildProgressForm, ByVal appwiz As AppWizard, ByVal wait As AutoResetEvent)
            Dim owner As Form = appwiz
            HandleBuildApplication(wait, owner, buildDlg)
        End Sub

#End Region

    End Class

End Namespace
