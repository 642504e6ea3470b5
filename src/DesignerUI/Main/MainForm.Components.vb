Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports GalvaVik.Xml
Imports GalvaVik.Licensing
Imports System.Security
Imports System.Security.Principal
Imports Crownwood.Common.ImageResourceManager
Imports Crownwood.DotNetMagic.Common
Imports GalvaVik.Xml.Schema
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Microsoft.Win32.SafeHandles
Imports AxSHDocVw
Imports SHDocVw
Imports GalvaVik.Wizard
Imports GalvaVik.ProjectModel
Imports GalvaVik.Designer
Imports GalvaVik.Services
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.CustomControls
Imports GalvaVik.DesignerUI.ImageButtons
Imports GalvaVik.Build
Imports GalvaVik.Schema
Imports GalvaVik.Master
Imports GalvaVik.Services.ActiveDirectory
Imports GalvaVik.Services.MicrosoftCRMv2
Imports GalvaVik.Services.OracleCRM
Imports GalvaVik.ThirdParty
Imports GalvaVik.Wizards.DatabaseConnection
Imports GalvaVik.Controls
Imports Genghis.Windows.Forms

Namespace DesignerUI.Main
Partial Friend Class MainForm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The knowledge-base search sits on the toolbar panel: a label, a text box and a Go button.
	''' The image list holds the tab images, and LoadImages takes its third image.
	''' </summary>
	Friend WithEvents btnGo As Genghis.Windows.Forms.ThemedButton
	Friend WithEvents lblSearch As System.Windows.Forms.Label
	Friend WithEvents tbxSearchString As System.Windows.Forms.TextBox
	Friend WithEvents imglistTabImages As System.Windows.Forms.ImageList
#Region " Windows Form Designer generated code "
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	 Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
		Me.objMainToolbar = New System.Windows.Forms.ToolStrip
		Me.objMainToolbarPanel = New System.Windows.Forms.Panel
		Me.btnGo = New Genghis.Windows.Forms.ThemedButton
		Me.tbxSearchString = New System.Windows.Forms.TextBox
		Me.lblSearch = New System.Windows.Forms.Label
		Me.objMainStatusBar = New System.Windows.Forms.StatusBar
		Me.objMainPanel = New System.Windows.Forms.Panel
		Me.objMainToolTip = New System.Windows.Forms.ToolTip(Me.components)
		Me.ContextMenuNew = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.ContextMenuRun = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.imglistTabImages = New System.Windows.Forms.ImageList(Me.components)
		Me.objMainToolbarPanel.SuspendLayout()
		Me.SuspendLayout()
		'
		'objMainToolbar
		'
		Me.objMainToolbar.Dock = System.Windows.Forms.DockStyle.Fill
		Me.objMainToolbar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.objMainToolbar.Location = New System.Drawing.Point(0, 0)
		Me.objMainToolbar.Name = "objMainToolbar"
		Me.objMainToolbar.Height = 44
		Me.objMainToolbar.TabIndex = 0
		'
		'objMainToolbarPanel
		'
		Me.objMainToolbarPanel.Controls.Add(Me.objMainToolbar)
		Me.objMainToolbarPanel.Dock = System.Windows.Forms.DockStyle.Top
		Me.objMainToolbarPanel.Location = New System.Drawing.Point(0, 0)
		Me.objMainToolbarPanel.Name = "objMainToolbarPanel"
		Me.objMainToolbarPanel.Height = 44
		Me.objMainToolbarPanel.TabIndex = 0
		'
		'btnGo
		'
		Me.btnGo.Image = CType(resources.GetObject("btnGo.Image"), System.Drawing.Image)
		Me.btnGo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.btnGo.Location = New System.Drawing.Point(284, 2)
		Me.btnGo.Name = "btnGo"
		Me.btnGo.Size = New System.Drawing.Size(40, 23)
		Me.btnGo.TabIndex = 4
		Me.btnGo.Text = "Go"
		Me.btnGo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'tbxSearchString
		'
		Me.tbxSearchString.Location = New System.Drawing.Point(144, 3)
		Me.tbxSearchString.Name = "tbxSearchString"
		Me.tbxSearchString.Size = New System.Drawing.Size(136, 20)
		Me.tbxSearchString.TabIndex = 3
		'
		'lblSearch
		'
		Me.lblSearch.Location = New System.Drawing.Point(8, 2)
		Me.lblSearch.Name = "lblSearch"
		Me.lblSearch.Size = New System.Drawing.Size(128, 23)
		Me.lblSearch.TabIndex = 0
		Me.lblSearch.Text = "&Search Knowledge Base"
		Me.lblSearch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'objMainStatusBar
		'
		Me.objMainStatusBar.Location = New System.Drawing.Point(0, 544)
		Me.objMainStatusBar.Name = "objMainStatusBar"
		Me.objMainStatusBar.Size = New System.Drawing.Size(792, 22)
		Me.objMainStatusBar.TabIndex = 1
		'
		'objMainPanel
		'
		Me.objMainPanel.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.objMainPanel.Dock = System.Windows.Forms.DockStyle.Fill
		Me.objMainPanel.Location = New System.Drawing.Point(0, 44)
		Me.objMainPanel.Name = "objMainPanel"
		Me.objMainPanel.Size = New System.Drawing.Size(792, 496)
		Me.objMainPanel.TabIndex = 0
		'
		'ContextMenuNew
		'
		Me.ContextMenuNew.Name = "ContextMenuNew"
		Me.ContextMenuNew.Size = New System.Drawing.Size(61, 4)
		'
		'ContextMenuRun
		'
		Me.ContextMenuRun.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
		Me.ContextMenuRun.Name = "ContextMenuRun"
		Me.ContextMenuRun.Size = New System.Drawing.Size(2, 4)
		'
		'imglistTabImages
		'
		Me.imglistTabImages.ImageStream = CType(resources.GetObject("imglistTabImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.imglistTabImages.TransparentColor = System.Drawing.Color.Transparent
		Me.imglistTabImages.Images.SetKeyName(0, "")
		Me.imglistTabImages.Images.SetKeyName(1, "")
		Me.imglistTabImages.Images.SetKeyName(2, "")
		'
		'MainForm
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(792, 566)
		Me.Controls.Add(Me.objMainPanel)
		Me.Controls.Add(Me.objMainStatusBar)
		Me.Controls.Add(Me.objMainToolbarPanel)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "MainForm"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "GalvaVik Designer"
		Me.objMainToolbarPanel.ResumeLayout(False)
		Me.objMainToolbarPanel.PerformLayout()
		Me.ResumeLayout(False)

	End Sub

#End Region
#Region "Custom Events"

	''' <summary>
	''' Hands out the callback stored in _CloseStatusDialog. The Handle methods below are what
	''' actually raise the events.
	''' </summary>
	ReadOnly Property RaiseCloseStatusDialogEvent() As CloseStatusDialogCallback
		Get
			Return _CloseStatusDialog
		End Get
	End Property

	ReadOnly Property RaiseBuildCompleteEvent() As BuildCompleteCallback
		Get
			Return _RaiseBuildCompleteEvent
		End Get
	End Property

	ReadOnly Property RaiseBuildStartEvent() As BuildStartCallback
		Get
			Return _RaiseBuildStartEvent
		End Get
	End Property

	''' <summary>
	''' Raises CloseStatusDialog with no arguments.
	''' </summary>
	Public Sub RaiseCloseStatusDialogEventHandle()
		RaiseEvent CloseStatusDialog()
	End Sub

	Public Sub RaiseBuildCompleteEventHandle(ByVal sender As Object, ByVal args As GalvaVik.DesignerUI.Main.BuildCompleteEventArg)
		' The in-progress flag is cleared first. It is therefore reset even while the form is
		' exiting, when BuildComplete is not raised.
		GalvaVik.Designer.DesignerCache.BuildInProgress = False
		If Not _exiting Then RaiseEvent BuildComplete(sender, args)
	End Sub

	Public Sub RaiseBuildStartEventHandle()
		' The flag is set before BuildStart is raised, so the handlers already see a build in
		' progress.
		GalvaVik.Designer.DesignerCache.BuildInProgress = True
		RaiseEvent BuildStart()
	End Sub

	''' <summary>
	''' Each image comes from the assembly's embedded resources. LoadImageResource throws for a
	''' missing name, which stops the method at that line with the later images unset.
	''' </summary>
	Private Sub LoadImages()
		imageNew = LoadImageResource("add2.png")
		imageNewApplication = LoadImageResource("toolbar_create_application.gif")
		imageOpenApplication = LoadImageResource("open.gif")
		imageEditApplication = LoadImageResource("toolbar_edit_application.gif")
		imageNewTable = LoadImageResource("table_add.png")
		imageNewColumn = LoadImageResource("column_add.png")
		imageNewRow = LoadImageResource("row_add.png")
		imageSave = LoadImageResource("disk_blue.gif")
		imageCreatePages = LoadImageResource("toolbar_build_pages.gif")
		imageAddPanel = LoadImageResource("toolbar_panel_wizard.gif")
		imageConfigureMenus = LoadImageResource("toolbar_configure_menu.gif")
		imageRoleBasedSecurity = LoadImageResource("toolbar_security.gif")
		imageEmailServerSetup = LoadImageResource("toolbar_setup_email_server.gif")
		imageMenuStartPage = LoadImageResource("aspx_start.gif")
		imageConfigurePage = LoadImageResource("toolbar_configure_page.gif")
		imageComponentBindings = LoadImageResource("toolbar_component_bindings.gif")
		imageDeletePage = LoadImageResource("toolbar_delete_page.gif")
		imageRefreshTree = LoadImageResource("toolbar_refresh.gif")
		imageVisualStudioIcon = LoadImageResource("VisualStudioIcon.gif")
		imageScanTables = LoadImageResource("schema_scan_for_changes.gif")
		imageAcceptSchemaChanges = LoadImageResource("schema_accept_changes.gif")
		imageAcceptAllSchemaChanges = LoadImageResource("schema_accept_all_changes.gif")
		' Index 2 is the third image of the list that InitializeComponent fills, so
		' InitializeComponent must have run before this.
		imageCodeTelescope = imglistTabImages.Images(2)
		imageCodeCustomization = LoadImageResource("text_code.gif")
		imageCreateQuery = LoadImageResource("query.gif")
		imageGenerate = LoadImageResource("gear2.gif")
		imageRun = LoadImageResource("toolbar_run.gif")
		imageAppInfo = LoadImageResource("app_info.gif")
		imageMsiInstaller = LoadImageResource("msi_install.gif")
		imageHelp = LoadImageResource("toolbar_help.png")
		imageExclamation = LoadImageResource("troubleshoot.gif")
		imageHelpContents = LoadImageResource("help_contents.gif")
		imageSearchKnowledgeBase = LoadImageResource("icon_view.gif")
		imagePdf = LoadImageResource("pdf.gif")
		imageHtml = LoadImageResource("html.gif")
		imageShoppingCart = LoadImageResource("shoppingcart.gif")
		imageVideos = LoadImageResource("videos.gif")
		imageSupport = LoadImageResource("support.gif")
		imageComponentProperties = LoadImageResource("toolbar_pageproperties.gif")
		' This loads the same resource as imageAddPanel but makes a separate Image object.
		imagePanelProperties = LoadImageResource("toolbar_panel_wizard.gif")
		imageMoveRight = LoadImageResource("arrow_right_blue.png")
		imageMoveLeft = LoadImageResource("arrow_left_blue.png")
		imageMoveUp = LoadImageResource("arrow_up_blue.png")
		imageMoveDown = LoadImageResource("arrow_down_blue.png")
		imageTriangleDown = LoadImageResource("move_down.png")
		imageEditionIconEnterprise = LoadImageResource("EditionIconEnterprise.gif")
		imageEditionIconProfessional = LoadImageResource("EditionIconProfessional.gif")
		imageEditionIconFree = LoadImageResource("EditionIconFree.gif")

		' The docking images are cut from one bitmap strip into 16 by 16 tiles by the library
		' helper.
		_dockingImages = ResourceHelper.LoadBitmapStrip(Me.GetType(), _
								"DockingImages.bmp", _
								New Size(16, 16), _
								New Point(0, 0))


		Dim imageOverrideStrip As Image = LoadImageResource("Standard16.gif")

		' Each icon is one 16-pixel tile of a single horizontal strip: index 3 takes pixels 48 to
		' 63. imageDelete and imageCancel cut the same tile 6 into separate bitmaps.
		imageCut = GetSubImage(imageOverrideStrip, 3, New Size(16, 16))
		imageCopy = GetSubImage(imageOverrideStrip, 4, New Size(16, 16))
		imagePaste = GetSubImage(imageOverrideStrip, 5, New Size(16, 16))
		imageDelete = GetSubImage(imageOverrideStrip, 6, New Size(16, 16))
		imageCancel = GetSubImage(imageOverrideStrip, 6, New Size(16, 16))
		imageUndo = GetSubImage(imageOverrideStrip, 8, New Size(16, 16))
		imageRedo = GetSubImage(imageOverrideStrip, 9, New Size(16, 16))
		imageOverride = GetSubImage(imageOverrideStrip, 59, New Size(16, 16))
		imageStoredProcedures = GetSubImage(imageOverrideStrip, 58, New Size(16, 16))

	End Sub

	Friend Shared Function LoadImageResource(ByVal imageName As String) As Image
		' The name is looked up exactly as given, in the assembly of MainForm.Instance's type, so
		' Instance must already be set. A missing resource raises ArgumentException instead of
		' returning Nothing.
		Dim imageStream As Stream = MainForm.Instance.GetType().Assembly.GetManifestResourceStream(imageName)
		If IsNothing(imageStream) Then
			Throw New ArgumentException("The specified resource does not exist: " & imageName)
		End If

		' The stream is left open because an image made by Image.FromStream needs its stream for
		' as long as the image is used.
		Return Image.FromStream(imageStream)
	End Function

	''' <summary>
	''' The embedded image enlarged by the screen's DPI over 96, so it keeps its size on screen.
	''' </summary>
	Friend Shared Function GetImageScaledToScreen(ByVal imageName As String) As Image
		Dim resourceImage As Image = LoadImageResource(imageName)
		' A Graphics for window handle zero reports the screen's DPI.
		Using screenGraphics As Graphics = Graphics.FromHwnd(IntPtr.Zero)
			If screenGraphics.DpiX = 96 AndAlso screenGraphics.DpiY = 96 Then
				' At 96 DPI on both axes the loaded image is returned unscaled.
				Return resourceImage
			End If
			' Each axis is scaled on its own and rounded by CInt: at 144 DPI a 16 by 16 image
			' becomes 24 by 24.
			Return New Bitmap(resourceImage, CInt(resourceImage.Width * screenGraphics.DpiX / 96), CInt(resourceImage.Height * screenGraphics.DpiY / 96))
		End Using
	End Function

	''' <summary>
	''' The icon a registry DefaultIcon value ("file,index", quoted or not) names, as a bitmap.
	''' </summary>
	Friend Shared Function GetBitMapIcon(ByVal iconLocation As String) As Image
		' Quotes are removed, then everything from the last comma on. For example,
		' "%SystemRoot%\app.exe",0 gives %SystemRoot%\app.exe. A comma at position 0 is kept.
		Dim iconFile As String = iconLocation.Replace("""", "")
		Dim comma As Integer = iconFile.LastIndexOf(",")
		If comma > 0 Then
			iconFile = iconFile.Substring(0, comma)
		End If
		' Environment variables in the path are expanded. The icon index is dropped, because
		' ExtractAssociatedIcon takes only a file path.
		Using fileIcon As Icon = Icon.ExtractAssociatedIcon(Environment.ExpandEnvironmentVariables(iconFile))
			' ToBitmap makes a new bitmap, so it stays usable after the Using block disposes the
			' icon.
			Return fileIcon.ToBitmap()
		End Using
	End Function

	Friend Shared Function LoadXmlDocumentResource(ByVal fileName As String) As XmlDocument
		Dim s As Stream = MainForm.Instance.GetType().Assembly.GetManifestResourceStream(fileName)
		If IsNothing(s) Then
			Throw New ArgumentException("The specified resource does not exist: " & fileName)
		End If
		Dim doc As XmlDocument = New XmlDocument()
		' With no resolver, no external DTDs or entities are fetched while the document loads.
		doc.XmlResolver = Nothing
		Try
			doc.Load(s)
		Finally
			' The stream is closed even when Load throws on malformed XML. The loaded document no
			' longer needs it.
			s.Close()
		End Try
		Return doc
	End Function

	''' <summary>
	''' Copies the index-th tile of a strip whose tiles of the given size lie side by side in one
	''' row, starting at x = index × width.
	''' </summary>
	Function GetSubImage(ByVal images As Image, ByVal index As Integer, ByVal size As Size) As Image
		Dim subImage As Image = New Bitmap(size.Width, size.Height)
		Dim g As Graphics = Graphics.FromImage(subImage)
		' The source rectangle is read in pixels and drawn at the top left of the new bitmap.
		g.DrawImage(images, 0, 0, New Rectangle(index * size.Width, 0, size.Width, size.Height), GraphicsUnit.Pixel)
		g.Dispose()
		Return subImage
	End Function


	' ApplicationMenu  ----------------------------------------------
	Friend WithEvents miFile As Genghis.Windows.Forms.CoolMenuItem
	''' <summary>
	''' Items of the File menu, including the New submenu's entries for an application, page, panel,
	''' database connection and query.
	''' </summary>
	Friend WithEvents miFile_New As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miFile_New_Application As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miFile_New_Page As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miFile_New_Panel As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miFile_New_DatabaseConnection As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miFile_New_Query As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miFile_OpenApplication As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miFile_CloseApplication As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miFile_Save As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miFile_RecentApplications As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miFile_Exit As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miEdit As Genghis.Windows.Forms.CoolMenuItem
	''' <summary>
	''' Items of the Edit menu. LoadImages makes images for undo, redo, cut, copy, paste and delete.
	''' </summary>
	Friend WithEvents miEdit_Undo As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miEdit_Redo As Genghis.Windows.Forms.CoolMenuItem

	Friend WithEvents miEdit_Cut As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miEdit_Copy As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miEdit_Paste As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miEdit_Delete As Genghis.Windows.Forms.CoolMenuItem
	Friend WithEvents miEdit_SelectAll As Genghis.Windows.Forms.CoolMenuItem
#End Region

End Class
End Namespace
