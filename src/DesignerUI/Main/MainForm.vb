' Holds part of the designer's main window: its session settings and window geometry, two
' migration lookup tables lazily read from Migration60.xml, and delegates and events through which
' other components call back into the form. Each migration property parses the file on first
' access and caches the result in a shared field, so later reads skip the disk. Delegates are
' built once per form instance and handed out through read-only properties. The right-pane events
' are raised through small wrappers that also toggle OutputPanel.MessageUpdateDone. On close the
' normal-state window rectangle is written to DesignerSettings.Current; other helpers run
' environment checks, write per-user zone registry values and start background work through
' TimeoutRunner.
Imports BaseClasses.Utils
Imports GalvaVik.Designer
Imports Microsoft.Win32
Imports System.Threading
Imports System.Xml

Namespace DesignerUI.Main

	Partial Friend Class MainForm
		Inherits System.Windows.Forms.Form

#Region " Settings "

		Friend Property ProjectResolver As ActiproSoftware.SyntaxEditor.AdvanceDotNetProjectResolver

		Friend Property CurrentBindingMode As DesignerStartup.BindingMode

		Friend Property MainWindowSize As Size

		Friend Property MainWindowLocation As Point

		Friend Property WasMaximized As Boolean

		Friend Property OpenDocuments As ArrayList

		Friend Property RecentDocuments As ArrayList

		Friend Property PendingDocuments As ArrayList

		Friend Property Upgrader As GalvaVik.Designer.ProjectUpgrader

		Friend Property LeftPaneSize As Size

		Friend Property LeftPaneLocation As Point

		Friend Property RightPaneSize As Size

		Friend Property RightPaneLocation As Point

		Friend Property Store As PageBuilderPanel

		Friend Property SettingsHolder As PageStateManager

		Friend Property AppState As Designer.SessionState

		Friend Property IsInitialized As Boolean

#Region "Paths of templates that changed location in the new designer"
		''' <summary>
		''' Maps template file names to new paths from the Path entries under PanelPathConversions.
		''' The file is parsed only while the shared OpenedFilesTable is Nothing; once set, the
		''' cached table is returned as is. Any failure, such as a missing file, root or attribute,
		''' or a duplicate fileName that Hashtable.Add rejects, is swallowed, the cache stays unset,
		''' Nothing is returned and the next read tries again.
		''' </summary>
		Friend Shared ReadOnly Property PanelPathConversionHashtable() As Hashtable
			Get
				Try
					If IsNothing(OpenedFilesTable) Then
						' Load file
						Dim path As String = SharedUtils.GetDesignerPath("Xml", "Migration60.xml")
						Dim xmldoc As New XmlDocument()
						xmldoc.Load(path)
						Dim root As XmlNode = xmldoc.SelectSingleNode("MigrationData")
						Dim ht As New Hashtable
						For Each child As XmlNode In root.ChildNodes
							Select Case child.LocalName
								Case "PanelPathConversions"
									For Each node As XmlNode In child.ChildNodes
										Select Case node.LocalName
											Case "Path"
												ht.Add(node.Attributes("fileName").Value, node.Attributes("newPath").Value)
										End Select
									Next
							End Select
						Next
						' Assigned only after the whole file is parsed, so a failure part way
						' leaves the cache Nothing rather than half filled.
						OpenedFilesTable = ht
					End If
				Catch ex As Exception
				End Try
				Return OpenedFilesTable
			End Get
		End Property

		''' <summary>
		''' Same loading pattern as PanelPathConversionHashtable, but reads ConvertName entries
		''' under XslTemplateNameConversions into the shared ExtraTable. Keys are lower-cased with
		''' StringUtils.InvariantLCase, so lookups must lower-case the old name the same way; two
		''' old names differing only in case collide as duplicates and make the load fail.
		''' </summary>
		Friend Shared ReadOnly Property XslTemplateNameConversionHashTable() As Hashtable
			Get
				Try
					If IsNothing(ExtraTable) Then
						' Load file
						Dim path As String = SharedUtils.GetDesignerPath("Xml", "Migration60.xml")
						Dim xmldoc As New XmlDocument()
						xmldoc.Load(path)
						Dim root As XmlNode = xmldoc.SelectSingleNode("MigrationData")
						Dim ht As New Hashtable
						For Each child As XmlNode In root.ChildNodes
							Select Case child.LocalName
								Case "XslTemplateNameConversions"
									For Each node As XmlNode In child.ChildNodes
										Select Case node.LocalName
											Case "ConvertName"
												ht.Add(StringUtils.InvariantLCase(node.Attributes("oldName").Value), node.Attributes("newXSLTemplateName").Value)
										End Select
									Next
							End Select
						Next
						ExtraTable = ht
					End If
				Catch ex As Exception
				End Try
				Return ExtraTable
			End Get
		End Property
#End Region

		Friend Property IsModalIdeDialogBoxCurrentlyShown() As Boolean

		Friend Property LastAspxParserReturnCode() As Integer

		Friend Property IsClosing As Boolean

		Private Sub HandleToolbarClick(ByVal sender As Object, ByVal e As EventArgs)
		End Sub

		Private Sub HandleSplitterClick(ByVal sender As Object, ByVal e As EventArgs)
		End Sub

		''' <summary>
		''' The window's place and size (of its normal state) are kept in Designer.config, where
		''' the constructor reads them at the next start.
		''' </summary>
		Private Sub HandleFormClosed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FormClosed
			' When the window is minimized or maximized, Bounds describes that state, so
			' RestoreBounds supplies the normal-state rectangle; a maximized window thus still
			' saves its last normal size and position.
			Dim place As Rectangle = If(WindowState = FormWindowState.Normal, Bounds, RestoreBounds)
			Designer.DesignerSettings.Current.WindowLocationX = place.X.ToString()
			Designer.DesignerSettings.Current.WindowLocationY = place.Y.ToString()
			Designer.DesignerSettings.Current.WindowWidth = place.Width.ToString()
			Designer.DesignerSettings.Current.WindowHeight = place.Height.ToString()
		End Sub

		Friend Property PropertiesPaneSize As Size

		Friend Property PropertiesPaneLocation As Point

		' This is set to true when the state is being restored. Therefore,
		' the designer should not create any UI elements at this time.
		Friend Property RestoringStateOfMainWindowToAppearOpen() As Boolean

		Friend Property IsLocked As Boolean

		Friend Property CurrentProjectFile As String

		Friend Property SelectedPageIndex As Integer

		Friend Shared ReadOnly Property MainFormInstance() As MainForm
			Get
				Return Instance
			End Get
		End Property

		Friend Shared Property MainFormHWND() As Integer

		Friend Shared Property AdoDocOpenedInBrowser() As Boolean

		Friend Shared Property AdoPageHubOpenedInBrowser() As Boolean

		''' <summary>
		''' Returns True only when VerifyPermissions throws; a failure in CheckEnvironment is shown
		''' to the user but the method still returns False, so startup goes on.
		''' </summary>
		Friend Shared Function IncompatibleOperatingSystemFound() As Boolean
			Try
				StartupChecks.VerifyPermissions()
			Catch ex As Exception
				MessageBox.Show(ex.Message, "Initialization Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				Return True
			End Try

			Try
				StartupChecks.CheckEnvironment()
			Catch ex As Exception
				MessageBox.Show(ex.Message, "Initialization Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End Try

			Return False
		End Function

		Public Event ProcessPendingIdeMethodCalls As BuildFinished

		' Each delegate is created once with the form, like the twins in MainForm.Properties.vb.
		Private mCompletedDelegate As New CompletedCallback(AddressOf ResetSession)
		Private mMenuDDelegate As New MenuHandlerD(AddressOf CloseSession)
		Private mMenuEDelegate As New MenuHandlerE(AddressOf ShowStartPage)
		Private mExportServiceDelegate As New ExportServiceType(AddressOf RestoreLastProject)
		Private mBuildStartDelegate As New BuildStartHandler(AddressOf OpenDesigner)

		Friend ReadOnly Property CompletedDelegate() As CompletedCallback
			Get
				Return mCompletedDelegate
			End Get
		End Property

		Friend ReadOnly Property MenuDDelegate() As MenuHandlerD
			Get
				Return mMenuDDelegate
			End Get
		End Property

		Friend ReadOnly Property MenuEDelegate() As MenuHandlerE
			Get
				Return mMenuEDelegate
			End Get
		End Property

		Friend ReadOnly Property ExportServiceDelegate() As ExportServiceType
			Get
				Return mExportServiceDelegate
			End Get
		End Property

		Friend ReadOnly Property BuildStartDelegate() As BuildStartHandler
			Get
				Return mBuildStartDelegate
			End Get
		End Property

		''' <summary>
		''' Locks the designer UI through ContextManager, passing a StatusDialog variable that is
		''' Nothing; CloseSession is the matching unlock.
		''' </summary>
		Friend Sub ResetSession()
			Dim aMaster As StatusDialog = Nothing
			ContextManager.LockDesignerUI(aMaster)
		End Sub

		Friend Sub CloseSession()
			ContextManager.UnLockDesignerUI()
		End Sub

		Friend Sub ShowStartPage()
			objTreeView.RefreshAndSelect("", True)
		End Sub

		''' <summary>
		''' The project name is taken from RegenerationManager.StatusMessage and cleared before
		''' reopening, so the stored name serves this one call only.
		''' </summary>
		Friend Sub RestoreLastProject()
			Dim designerProjectName As String = RegenerationManager.StatusMessage
			RegenerationManager.StatusMessage = Nothing
			RegenerationManager.ReopenProject(True, designerProjectName)
		End Sub

		''' <summary>
		''' With a progress form, the form and the wait handle both go to OpenOrCreateProject;
		''' without one, neither is passed and the handle, if supplied, is set here after
		''' OpenOrCreateProject returns, so a thread waiting on it resumes only once the open call
		''' is done.
		''' </summary>
		Friend Sub OpenDesigner(Optional ByRef designerprojectnamemutex As AutoResetEvent = Nothing, Optional ByRef theform As Form = Nothing, Optional ByRef projectfiledialog As GalvaVik.Designer.BuildProgressForm = Nothing)
			If Not IsNothing(projectfiledialog) Then
				RegenerationManager.OpenOrCreateProject(False, False, False, True, Nothing, DesignerSettings.Current.UsePreCompilation, theform, projectfiledialog, designerprojectnamemutex, False, True)
			Else
				RegenerationManager.OpenOrCreateProject(False, False, False, True, Nothing, DesignerSettings.Current.UsePreCompilation, theform, Nothing, Nothing, False, True)
				If Not IsNothing(designerprojectnamemutex) Then
					designerprojectnamemutex.Set()
				End If
			End If
		End Sub

		''' <summary>
		''' Unlike the cached delegates, each read builds a new BuildWaitHandler around
		''' ProcessBuildApplicationOnAppwiz.
		''' </summary>
		Friend ReadOnly Property OpenDesignerHandler() As BuildWaitHandler
			Get
				Return New BuildWaitHandler(AddressOf ProcessBuildApplicationOnAppwiz)
			End Get
		End Property

		Friend Sub RaiseProjectSaved()
			RaiseEvent ProcessPendingIdeMethodCalls()
		End Sub

#End Region

		Friend Property MyWindowInfoFromLastSession() As Hashtable

		Private ObjectsDefinedDuringInitializeComponent As Boolean

		''' <summary>
		''' The flag is cleared before the check is handed to TimeoutRunner at lowest priority, so
		''' code reading it sees False until the check changes it.
		''' </summary>
		Private Sub StartBackgroundLoad()
			_isInternetAvailable = False

			Dim del3 As New ThreadStart(AddressOf CheckForInternetAvailability)
			Dim backgroundthread3 As New GalvaVik.Designer.TimeoutRunner
			backgroundthread3.Start(del3, 20, System.Threading.ThreadPriority.Lowest)
		End Sub

		''' <summary>
		''' Runs PageXSLCompileTransfrom through a TimeoutRunner at normal priority;
		''' StartRefreshWorker does the same for MenuXSLCompileTransform with the same arguments.
		''' </summary>
		Private Sub StartSyncWorker()
			Dim del33 As New ThreadStart(AddressOf PageXSLCompileTransfrom)
			Dim backgroundthread33 As New GalvaVik.Designer.TimeoutRunner
			backgroundthread33.Start(del33, 200, System.Threading.ThreadPriority.Normal)
		End Sub

		Private Sub StartRefreshWorker()
			Dim del333 As New ThreadStart(AddressOf MenuXSLCompileTransform)
			Dim backgroundthread333 As New GalvaVik.Designer.TimeoutRunner
			backgroundthread333.Start(del333, 200, System.Threading.ThreadPriority.Normal)
		End Sub

		''' <summary>
		''' Writes an integer value under the current user's ZoneMap subkey named by zoneProperty. A
		''' key that cannot be opened for writing is created and reopened; if it is still Nothing,
		''' nothing is written. Any registry error is dropped, so callers get no sign of failure.
		''' </summary>
		Private Sub SetZoneRegistryValue(ByVal zoneProperty As String, ByVal propertyName As String, ByVal propertyVal As Integer)
			Try
				Dim keyname As String = "Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\" + zoneProperty
				Dim regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(keyname, True)
				If IsNothing(regKey) Then
					Registry.CurrentUser.CreateSubKey(keyname)
					regKey = Registry.CurrentUser.OpenSubKey(keyname, True)
				End If
				If Not IsNothing(regKey) Then
					regKey.SetValue(propertyName, propertyVal)
				End If
			Catch e As Exception
				' ignore exception
			End Try
		End Sub

		Private Sub InitializeLayout()
		End Sub

#Region "Windows Form Designer generated code "
#End Region

#Region "Events exposed by MainForm "

		Friend Event RightPaneMessage As ActionRaisedHandler

		Friend Event RightPaneMessageUpdateDone As LoadCompletedHandler

		Friend Event ProcessingFinished As ProcessingFinishedHandler

		Private mClosedDelegate As New Closed(AddressOf RaiseProcessingFinished)
		Private mActionDelegate As New ActionHandler(AddressOf OnNodeSelected)
		Private mOpenedDelegate As New Opened(AddressOf RaiseLoadCompleted)

		Friend ReadOnly Property ClosedDelegate() As Closed
			Get
				Return mClosedDelegate
			End Get
		End Property

		Friend ReadOnly Property ActionDelegate() As ActionHandler
			Get
				Return mActionDelegate
			End Get
		End Property

		Friend ReadOnly Property OpenedDelegate() As Opened
			Get
				Return mOpenedDelegate
			End Get
		End Property

		Friend Sub RaiseProcessingFinished()
			RaiseEvent ProcessingFinished()
		End Sub

		''' <summary>
		''' Marks the output panel as awaiting an update, then forwards the selection to
		''' RightPaneMessage listeners unless ObjectsDefinedDuringInitializeComponent is True;
		''' RaiseLoadCompleted sets the flag back to True, so the two bracket one right-pane update.
		''' </summary>
		Friend Sub OnNodeSelected(ByVal sender As Object, ByVal e As DesignerFileOperations)
			OutputPanel.MessageUpdateDone = False
			If Not ObjectsDefinedDuringInitializeComponent Then
				RaiseEvent RightPaneMessage(sender, e)
			End If
		End Sub

		Friend Sub RaiseLoadCompleted()
			OutputPanel.MessageUpdateDone = True
			RaiseEvent RightPaneMessageUpdateDone()
		End Sub

#End Region

		' This function takes a bitmap and a column index (0, 1, 2 ...). It returns
		' a bitmap that is of size defined by the size parameter
		Friend Function CreateSpriteFrame(ByVal bmap As Image, ByVal columnindex As Integer, ByVal size As Size) As Image
			Dim newImage As Image
			newImage = New Bitmap(size.Width, size.Height)
			Dim gr As Graphics = Graphics.FromImage(newImage)
			' The source rectangle starts at columnindex times the frame width on the top row, so
			' frames must sit left to right at equal width; for example, column 2 at 16x16 copies
			' pixels x 32 to 47, y 0 to 15 into the new bitmap at 0,0.
			gr.DrawImage(bmap, 0, 0, New Rectangle(New Point(columnindex * size.Width, 0), size), GraphicsUnit.Pixel)
			' Only the Graphics is disposed here; the returned bitmap belongs to the caller.
			gr.Dispose()
			Return newImage
		End Function

#Region "Menus"
#End Region

	End Class
End Namespace
