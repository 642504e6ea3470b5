Imports GalvaVik.Designer

Namespace DesignerUI
	' Wizard step that selects the application's start page.
	Partial Public Class StartPageStep

		Public Sub New(ByVal editMode As Boolean)
			MyBase.New()

			InitializeComponent()

			IsEditMode = editMode
			NextStep = "Step5"
			Me.userWebBrowserControl.pnlHeader.Visible = False
			Me.userWebBrowserControl.SetContextMenu(WebBrowserControl.ContextMenuType.StartPagePreview)

			' Starts in step with the designer state of the radio button.
			_showAll = Me.rbTableAndRecordPages.Checked
		End Sub

		' Holds the previously selected start page
		Private _previousStartPage As String = ""
		Private _componentTable As DataTable = Nothing
		''' <summary>
		''' Set while the code changes controls itself, so the change handlers skip their work.
		''' </summary>
		Private _ignoreEvents As Boolean = False
		''' <summary>
		''' Whether the list was last built with all pages or with table pages only.
		''' </summary>
		Private _showAll As Boolean = False

		Private Sub InitializeUI()
			' Checking the radio button and filling the list would otherwise trigger the handlers,
			' which rebuild the list and write web.config.
			_ignoreEvents = True
			Try
				Wizard.Cursor = Cursors.WaitCursor

				' Clean up previous selections
				' 
				_previousStartPage = ""

				' Set the default start page selection to table pages only.
				'
				rbTablePages.Checked = True

				RefreshStartPageList()
				' The preview is refreshed but nothing is saved; saving happens only on a
				' selection change made while events are not ignored.
				RefreshPreview()
				cmbStartPage.ResumeLayout(False)
			Catch e As Exception
				DesignerUtilities2.ShowMessage(Me.Wizard.Parent, "Application Wizard", e.Message)
			Finally
				' Errors during setup are reported, and the event guard and cursor are always
				' restored.
				_ignoreEvents = False
				Wizard.Cursor = Cursors.Default
			End Try
		End Sub

		' Adds the html files of a directory to the list of start pages.
		Private Sub AddFiles(ByVal subdir As String, ByVal parentDirectory As String)

			' Retrieve the application name.
			'
			Dim appName As String = ApplicationFunctions.GetApplicationName()

			Dim strFullName As String, strName As String
			For Each strFullName In System.IO.Directory.GetFiles(subdir)

				strName = strFullName.Substring(strFullName.LastIndexOf("\") + 1)

				Dim include As Boolean = rbTableAndRecordPages.Checked

				If Not include Then
					' Include only pages with names that end or start with the string "Table".
					'  If none of these are true, discard this file.
					'
					Dim baseFileName As String = RemoveTrailingDigits(strName.Replace(".html", ""))
					' For example "OrdersTable2.html" is kept as "OrdersTable", and
					' "TableOfContents.html" is kept because it starts with "Table".
					If baseFileName.EndsWith("Table") Then
						include = True
					ElseIf baseFileName.StartsWith("Table") Then
						include = True
					End If
				End If

				' Don't add the Date Selector and Large List Selector templates to the page list.
				'
				If include AndAlso (strFullName.IndexOf("\Shared\DateSelector.html") >= 0 _
				    Or (strFullName.IndexOf("\Shared\LargeListSelector.html") >= 0)) Then
					include = False
				End If

				' Preview files and non-html files are never listed.
				If include AndAlso (Not strName.EndsWith(".preview.html")) AndAlso strName.EndsWith(".html") Then
					Dim layoutName As String = strFullName.Replace(".html", ".aspx")
					Dim thirdPartyPageName As String = strFullName.Replace(".html", ".ascx")
					Dim templateName As String = strFullName.Replace(".html", ".xml")

					Dim isPage As Boolean = False
					Dim isThirdParty As Boolean = False

					' Check xml file and aspx file
					'
					If System.IO.File.Exists(layoutName) Then
						isPage = True
					ElseIf System.IO.File.Exists(thirdPartyPageName) Then
						isThirdParty = True
					Else
						' Check for the xml file.  
						' When running the app wizard we need to check the .xml file to distinguish pages from data selectors
						If System.IO.File.Exists(templateName) Then
							Dim xmlContent As String = CommonUtils.ReadTextFile(templateName)
							' The page type is detected by this substring in the .xml text.
							If xmlContent.IndexOf("<Type>Page</Type") >= 0 Then
								isPage = True
							Else
								isThirdParty = True
							End If
						End If
					End If

					' Turns the file path into an application URL; with parent "D:\Work",
					' application Shop and file "D:\Work\Orders\OrdersTable.html" this gives
					' "/Shop/Orders/OrdersTable.html".
					strFullName = "/" + appName + strFullName.Replace(parentDirectory, "")
					strFullName = strFullName.Replace("\", "/")
					If isPage Then
						Dim i As System.Web.UI.WebControls.ListItem
						' The item shows the .aspx URL, while its Value holds the .aspx path on
						' disk.
						i = New System.Web.UI.WebControls.ListItem(strFullName.Replace(".html", ".aspx"))
						If BindingWizard.LayoutNameIsValid(strFullName.Replace(".aspx", ".html").Replace(".ascx", ".html")) Then
							cmbStartPage.Items.Add(i)
							' ListItem is a class, so setting Value after Add still changes the
							' stored item.
							i.Value = layoutName
						End If
					ElseIf Not isThirdParty AndAlso BindingWizard.LayoutNameIsValid(strFullName.Replace(".aspx", ".html").Replace(".ascx", ".html")) Then
						Dim i As System.Web.UI.WebControls.ListItem
						i = New System.Web.UI.WebControls.ListItem(strFullName)
						cmbStartPage.Items.Add(i)
						i.Value = strFullName
					End If
				End If
			Next
		End Sub

		' Function removes trailing numeric characters.
		Private Function RemoveTrailingDigits(ByVal str As String) As String
			If str.Length = 0 Then Return ""

			Dim iDigit As Integer = str.Length - 1
			Dim trailingDigits As String = ""
			' Walks back over trailing digits, so "OrdersTable12" gives "OrdersTable" and "42"
			' gives "".
			While iDigit >= 0 AndAlso Char.IsDigit(str.Substring(iDigit, 1))
				iDigit = iDigit - 1
			End While
			If iDigit >= 0 Then
				trailingDigits = str.Substring(0, iDigit + 1)
			End If
			Return trailingDigits
		End Function

		' Fills the list of start pages from the html files.
		Private Sub RefreshStartPageList()
			cmbStartPage.SuspendLayout()
			cmbStartPage.Items.Clear()

			' Retrieve the current start page from web.config.
			'
			Dim cfgSettings As New WebConfigSettings
			Dim i As Integer
			Dim key As AppSettingsItem = Nothing
			key = cfgSettings.GetAppSetting(BaseClasses.Configuration.ApplicationSettings.ConfigurationKey.StartPageLayoutFileName.ToString)
			Dim currentStartPage As String = ""
			If Not IsNothing(key) Then
				currentStartPage = key.Value.ToString.Trim
			End If

			' If the current start page is not a table page, then set the show all radio button to be selected.
			'
			Dim currentBaseName As String = RemoveTrailingDigits(currentStartPage.Replace(".aspx", ""))

			' A saved start page that is not a table page forces show-all and disables table-only,
			' so the saved page stays in the list.
			If currentBaseName <> "" And _
			   Not currentBaseName.EndsWith("Table") And _
			   currentBaseName.IndexOf("/Table") < 0 Then
				' Set the default start page selection to show all.
				'
				rbTableAndRecordPages.Checked = True
				rbTablePages.Enabled = False
			End If

			' Retrieve the root directory of the application.
			Dim applicationDirectory As String = ApplicationFunctions.GetApplicationDirectory()

			' List the sub directories to omit from the list of files.
			'
			Dim subdirsToOmit As New ArrayList
			subdirsToOmit.Add("bin")
			subdirsToOmit.Add("dataaccess")
			subdirsToOmit.Add("data access layer")
			subdirsToOmit.Add("images")
			subdirsToOmit.Add("styles")

			If System.IO.Directory.Exists(applicationDirectory) Then
				' Only the root folder and its direct subfolders are scanned; GetFiles and
				' GetDirectories do not recurse.
				AddFiles(applicationDirectory, applicationDirectory)
				Dim subdir, lastDirectory As String
				For Each subdir In System.IO.Directory.GetDirectories(applicationDirectory)
					lastDirectory = subdir.Substring(subdir.LastIndexOf("\") + 1)

					If Not subdirsToOmit.Contains(lastDirectory.ToLower(System.Globalization.CultureInfo.InvariantCulture)) Then
						AddFiles(subdir, applicationDirectory)
					End If
				Next
			End If
			' The default entry is always added. Add returns its position in the sorted list,
			' which is used as the fallback selection.
			i = cmbStartPage.Items.Add(New System.Web.UI.WebControls.ListItem("Shared/Default.aspx", "about:blank"))

			' Select the appropriate start page.
			'
			cmbStartPage.Text = currentStartPage
			' If the saved start page matched no item, the default entry is selected instead.
			If cmbStartPage.Text.Trim = "" And cmbStartPage.Items.Count > 0 Then
				If i < 0 Then i = 0
				cmbStartPage.SelectedIndex = i
			End If
			cmbStartPage.Select()
			cmbStartPage.Focus()
			cmbStartPage.ResumeLayout(False)
		End Sub

		' Fills the list of start pages from the component table.
		'
		Private Sub RefreshStartPageList2()
			cmbStartPage.SuspendLayout()
			cmbStartPage.Items.Clear()
			cmbStartPage.Items.Add(New System.Web.UI.WebControls.ListItem("Shared/Default.aspx", "Shared/Default.aspx"))

			' Search for pages among the components.

			Dim current As DataRow
			For Each current In _componentTable.Select("", "")
				Dim templatePath As String = CType(current("TemplatePath"), String)

				Dim include As Boolean = rbTableAndRecordPages.Checked
				If Not include Then
					' Include only pages with names that end or start with the string "Table".
					' If neither of these is true, discard this file.
					'
					Dim lastSlash As Integer = templatePath.LastIndexOf("\")
					If lastSlash >= 0 Then
						Dim baseFileName As String = RemoveTrailingDigits(templatePath.Replace(".html", ""))
						If baseFileName.Substring(lastSlash + 1).EndsWith("Table.html") Then
							include = True
						ElseIf baseFileName.Substring(lastSlash + 1).StartsWith("Table") Then
							include = True
						End If
					End If
				End If

				If include Then
					templatePath = templatePath.Replace(".html", ".aspx")
					Dim layoutFileInfo As New System.IO.FileInfo(templatePath)
					Dim fileName As String = layoutFileInfo.Name
					Dim filePath As String = layoutFileInfo.DirectoryName
					Dim filePathAndName As String = layoutFileInfo.FullName

					' Make sure it's a web page and not a data selector.
					'
					Dim fileType As String = CType(current("Type"), String)
					If fileType = "Page" Then
						Dim starterfilePath As Integer = filePathAndName.IndexOf("\Source\")
						filePathAndName = "\" + ApplicationFunctions.GetApplicationName() + "\" + filePathAndName.Substring(starterfilePath + "\Source\".Length)

						filePathAndName = filePathAndName.Replace("\", "/")
						If BindingWizard.LayoutNameIsValid(filePathAndName.Replace(".aspx", ".html").Replace(".ascx", ".html")) Then
							cmbStartPage.Items.Add(New System.Web.UI.WebControls.ListItem(filePathAndName, filePathAndName))
						End If
					End If
				End If
			Next

			' Read the start page from the web.config file settings.
			'
			Dim cfgSettings As New WebConfigSettings
			Dim key As AppSettingsItem = Nothing
			key = cfgSettings.GetAppSetting(BaseClasses.Configuration.ApplicationSettings.ConfigurationKey.StartPageLayoutFileName.ToString)
			If Not IsNothing(key) Then
				Dim layoutFileName As String = key.Value.ToString.Trim
				cmbStartPage.Text = layoutFileName

				If layoutFileName <> "" And
				   cmbStartPage.FindStringExact(layoutFileName) < 0 Then
					' If we can't find the starting page, set the default selection to show all.
					'
					rbTableAndRecordPages.Checked = True
					rbTablePages.Enabled = False
				End If
			End If

			' Select the appropriate start page.
			'
			cmbStartPage.Select()
			cmbStartPage.Focus()
			cmbStartPage.ResumeLayout(False)
		End Sub

		' Searches for the specific Text in the combobox control and marks it as selected.
		Private Sub SelectItem(ByVal cmb As ComboBox, ByVal text As String)
			Dim index As Integer = cmb.FindStringExact(text)
			If index >= 0 Then
				cmb.SelectedIndex = index
			Else
				cmb.SelectedIndex = 0
			End If
		End Sub

		' Initialize step by enabling required buttons and populating list box
		Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
			Try
				MyBase.OnShowStep(e)

				' Call Initialize on every visit to this UI
				Initialize()

				Wizard.FinishEnabled = True
				cmbStartPage.Focus()
				cmbStartPage.Select()

			Catch ex As Exception
				DesignerUtilities2.ShowMessage(Me.Wizard.Parent, "Application Wizard", ex.Message)
			End Try
		End Sub

		' Initialize page by enabling required buttons
		'
		Private Sub Initialize()
			Try
				Wizard.Cursor = Cursors.WaitCursor
				' InitializeUI should be invoked only once because it populates the Web pages selection.
				If Not (Me.IsVisibleOnce) OrElse Me.ForceInitialize Then
					With CType(Wizard, AppWizard)
						InitializeUI()
						Me.IsVisibleOnce = True
						Me.ShouldValidate = False
						Me.ForceInitialize = False
					End With
				End If

				CType(Wizard, AppWizard).lblNextDescription.Text = "Click Next to complete the application."

			Catch ex As Exception
			Finally
				Wizard.Cursor = Cursors.Default
			End Try
		End Sub

		' Saves changes to web.config
		Private Sub SaveItem(ByVal appSettings As WebConfigSettings, ByVal oldPageSetting As AppSettingsItem, ByVal keyName As String, ByVal cmb As ComboBox)
			Dim ApplicationName As String = ApplicationFunctions.GetApplicationName()

			Dim startPageText As String = ""
			' An empty selection is saved as "Shared/Default.aspx".
			If cmbStartPage.Text = "" Then
				cmbStartPage.Text = "Shared/Default.aspx"
			End If
			startPageText = cmbStartPage.Text
			' The "(default start page)" marker is stripped before the value is stored.
			startPageText = startPageText.ToString.Replace("(default start page)", "").Trim
			' The old key is deleted before the new value is set.
			If Not IsNothing(oldPageSetting) Then
				appSettings.DeleteAppSetting(oldPageSetting.Key)
			End If
			appSettings.SetAppSetting(keyName, startPageText)
		End Sub

		Private Sub SaveChanges()
			Dim currentStartPage As String = ""

			If currentStartPage = "" Then
				Dim cfgSettings As New WebConfigSettings
				Dim key As AppSettingsItem = Nothing
				key = cfgSettings.GetAppSetting(BaseClasses.Configuration.ApplicationSettings.ConfigurationKey.StartPageLayoutFileName.ToString)

				SaveItem(cfgSettings, key, BaseClasses.Configuration.ApplicationSettings.ConfigurationKey.StartPageLayoutFileName.ToString, cmbStartPage)

				cfgSettings.Save()
			End If
		End Sub

		' OnValidateStep - invoked when you leave this step (ie. Next is clicked)
		Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
			' This step is always marked as validated.

			IsValidated = True
			If (ShouldValidate) Then
				' All validation logic MUST reside within this IF block
			End If
		End Sub

		' We need to override the Finish processing because we want 
		' the page to close after successful Validation
		Protected Overrides Sub SuccessfulProcessingCleanup()
		End Sub

		Private Sub cmbStartPage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStartPage.SelectedIndexChanged
			' Only refresh the preview if it has changed
			If Not _ignoreEvents Then
				Dim currentBaseName As String = RemoveTrailingDigits(cmbStartPage.Text.Trim.Replace(".aspx", ""))
				' Table-only stays enabled only while the selection is a table page or the default
				' page, so switching to table-only cannot drop the current choice.
				If currentBaseName <> "" And
				   Not currentBaseName.EndsWith("Table") And
				   currentBaseName.IndexOf("/Table") < 0 And
				   cmbStartPage.Text.Trim.IndexOf("Shared/Default.aspx") < 0 Then
					rbTablePages.Enabled = False
				Else
					rbTablePages.Enabled = True
				End If

				RefreshPreview()
				' Every selection change writes web.config at once; there is no separate save on
				' Next or Finish.
				SaveStartPage()
			End If

			cmbStartPage.Focus()
		End Sub

		Private Sub SaveStartPage()
			Try
				Dim newStartPage As String = cmbStartPage.Text.ToString.Trim
				' Saving and notifying happen only when the page really changed, so reselecting
				' the same page neither rewrites the file nor raises another event.
				If Not newStartPage.Equals(_previousStartPage) Then
					_previousStartPage = newStartPage

					SaveChanges()
					' Other steps are told about the new start page; this step ignores its own
					' event in ShouldEntityChangeForceReinitalize.
					RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.StartPage, EntityChangeEventArgs.EntityAction.Changed, newStartPage, False)
				End If

				_previousStartPage = newStartPage

			Catch ex As Exception
				DesignerUtilities2.ShowMessage(Me.Wizard.Parent, "Application Wizard", " Failed while saving start page: " & ex.Message)
			End Try
		End Sub

		Private Sub RefreshPreview()
			' Load currently selected web page
			' ---------------------------------
			Dim startPageText As String = cmbStartPage.Text.ToString.Trim
			Dim pagename As String = startPageText

			Dim mainWindow As Main.MainForm = Main.MainForm.Instance
			mainWindow.objMainStatusBar.Text = "Refreshing preview..."

			Me.SuspendLayout()

			' The URL is mapped back to its html file; with application name Shop and directory
			' D:\Work, "/Shop/Orders/OrdersTable.aspx" becomes
			' "D:\Work\Orders\OrdersTable.html".
			Dim appPrefix As String = "/" + ApplicationFunctions.GetApplicationName() + "/"
			pagename = pagename.Replace(appPrefix, "/")

			pagename = pagename.Replace(".aspx", ".html")
			pagename = ApplicationFunctions.GetApplicationDirectory() + pagename
			pagename = pagename.Replace("/", "\")

			' When the default start page has no html file behind it, a blank page is shown
			' instead, and a failed navigation is ignored so the step still opens.
			If (startPageText = "Shared/Default.aspx" Or startPageText = appPrefix + "Shared/Default.aspx") And System.IO.File.Exists(pagename) = False Then
				pagename = "about:blank"

				Try
					userWebBrowserControl.Navigate(pagename)
				Catch ex As Exception
				End Try
			Else
				PageBuilder.PagePreview.HTML(pagename, userWebBrowserControl, False, True)
			End If

			' The status text is cleared only if it is still ours, so a message set meanwhile is
			' kept.
			If mainWindow.objMainStatusBar.Text = "Refreshing preview..." Then mainWindow.objMainStatusBar.Text = ""

			Me.ResumeLayout(False)
		End Sub

		Protected Overrides Function ShouldEntityChangeForceReinitalize(ByVal sender As Object, ByVal e As EntityChangeEventArgs) As Boolean
			' Without this check, the event raised by SaveStartPage would make this step
			' reinitialize itself.
			If sender Is Me Then
				Return False
			End If

			Select Case e.Type
				Case EntityChangeEventArgs.EntityType.StartPage, EntityChangeEventArgs.EntityType.PageBindings,
				     EntityChangeEventArgs.EntityType.PageLayout, EntityChangeEventArgs.EntityType.Theme,
				     EntityChangeEventArgs.EntityType.All, EntityChangeEventArgs.EntityType.Culture,
				     EntityChangeEventArgs.EntityType.Menu, EntityChangeEventArgs.EntityType.SelectorControl
					Return True
			End Select

			Return False
		End Function

		Private Sub rbTableAndRecordPages_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbTableAndRecordPages.CheckedChanged
			' The list is rebuilt only when the mode really changes. Events stay ignored during
			' the rebuild because RefreshStartPageList may check rbTableAndRecordPages itself.
			If Not _ignoreEvents And Not _showAll Then
				_showAll = True
				_ignoreEvents = True
				Try
					Wizard.Cursor = Cursors.WaitCursor

					RefreshStartPageList()
				Finally
					_ignoreEvents = False
					Wizard.Cursor = Cursors.Default
				End Try
			Else
				' Even while events are ignored, the flag follows the radio buttons, so the next
				' click is compared with the real state.
				_showAll = True
			End If
		End Sub

		Private Sub rbTablePages_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbTablePages.CheckedChanged
			If Not _ignoreEvents And _showAll Then
				_showAll = False
				_ignoreEvents = True
				Wizard.Cursor = Cursors.WaitCursor
				Try
					RefreshStartPageList()
				Finally
					_ignoreEvents = False
					Wizard.Cursor = Cursors.Default
				End Try
			Else
				' Same rule as the show-all handler: the flag tracks the buttons even when no
				' rebuild happens.
				_showAll = False
			End If
		End Sub

		' Implement a handler to handle the KeyDown event for every type of control that you have in your Step's UI.
		Public Sub GenericEnterHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown, pnlMain.KeyDown, lblDescription.KeyDown, cmbStartPage.KeyDown,
			lblStartPage.KeyDown, pnlTop.KeyDown, pnlBottom.KeyDown, userWebBrowserControl.KeyDown, rbTableAndRecordPages.KeyDown, rbTablePages.KeyDown

			' Test for the Enter key
			If (e.KeyCode = Keys.Enter) Then
				' Move on to the next step
				MyBase.OnNext()
				' Marked handled so the Enter key is not processed again after moving to the next
				' step.
				e.Handled = True
			End If
		End Sub

	End Class
End Namespace
