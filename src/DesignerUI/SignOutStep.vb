' A wizard step that gathers the folder, file name, menu text and template for the Sign Out page.
' The constructor reads any existing sign-out page into the four private fields and the text
' boxes, then fills the template list, the preview image and a default folder. Those fields stay
' as the baseline that DataChanged and OnValidateStep compare the user's entries against.
' Validation clears the error provider, cancels the step on empty fields or an invalid folder, and
' checks the page name against the tree view only when the folder or name differ from the existing
' page.
Imports System.ComponentModel
Imports System.Web.UI.WebControls

Imports TSWizards
Imports System.IO
Imports Microsoft.ApplicationBlocks.ExceptionManagement

Imports GalvaVik.Licensing
Imports GalvaVik.Common
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Wizards

Namespace DesignerUI
	''' <summary>
	''' Summary of SignOutStep.
	''' </summary>
	Partial Public Class SignOutStep

		''' <summary>
		''' These fields hold the existing page's values as loaded in GetCurrentSignOutPageData and
		''' are never updated from the form afterward; with no existing page they stay Nothing.
		''' </summary>
		Dim _currentSignOutTargetFolder As String
		Dim _currentSignOutFileName As String
		Dim _currentSignOutTemplate As String
		Dim _currentSignOutMenuText As String

#Region " Public Properties "
		Public Property SignOutTargetFolder() As String
			Get
				Return Me.tbxPageFolder.Text
			End Get

			Set(ByVal Value As String)
				Me.tbxPageFolder.Text = value
			End Set
		End Property

		Public Property SignOutFileName() As String
			Get
				Return Me.tbxPageName.Text
			End Get

			Set(ByVal Value As String)
				Me.tbxPageName.Text = value
			End Set
		End Property

		''' <summary>
		''' The template is chosen in priority order: the selected item, then the only item, then
		''' the stored existing template, then the first of several items. For example, with three
		''' items, none selected, and a stored template, the stored template wins over the first
		''' item. With an empty list and no stored template the result is Nothing.
		''' </summary>
		Public ReadOnly Property SignOutTemplate() As String
			Get
				Dim template As String

				template = Nothing
				If lbxTemplateList.SelectedItem IsNot Nothing Then
					template = CType(lbxTemplateList.SelectedItem, System.Web.UI.WebControls.ListItem).Value
				ElseIf lbxTemplateList.Items.Count = 1 Then
					template = CType(lbxTemplateList.Items(0), System.Web.UI.WebControls.ListItem).Value
				ElseIf Not IsNothing(_currentSignOutTemplate) Then
					template = _currentSignOutTemplate
				ElseIf (lbxTemplateList.Items.Count > 1) Then
					template = CType(lbxTemplateList.Items(0), System.Web.UI.WebControls.ListItem).Value
				End If
				Return template

			End Get

		End Property
		Public Property SignOutMenuText() As String
			Get
				Return Me.tbxMenuText.Text
			End Get

			Set(ByVal Value As String)
				Me.tbxMenuText.Text = value
			End Set
		End Property

		''' <summary>
		''' Only the three text values are compared; the template is not. VB treats Nothing as an
		''' empty string here, so with no existing page an empty text box counts as unchanged.
		''' </summary>
		Public Function DataChanged() As Boolean
			If SignOutMenuText <> _currentSignOutMenuText OrElse _
			 SignOutTargetFolder <> _currentSignOutTargetFolder OrElse _
			 SignOutFileName <> _currentSignOutFileName Then
				Return True
			End If

			Return False
		End Function
#End Region
		''' <summary>
		''' Initializes the step.
		''' </summary>
		Public Sub New()
			' This call is required by the Windows Form Designer.
			InitializeComponent()

			' Fill in the FileName, FolderName, and Menu text.
			GetCurrentSignOutPageData()

			' Fill in controls and initialize values.
			InitializeControls()
		End Sub

		Private Sub btnBrowseFolder_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnBrowseFolder.Click
			Dim folder As String = ""

			folder = RoleBasedSecurityWizardUtils.GetTargetFolder("Select a folder for the Sign Out page.", Me.tbxPageFolder.Text, True)
			' The text box is overwritten only when a folder comes back, so a Nothing result keeps
			' the current path.
			If Not IsNothing(folder) Then
				Me.tbxPageFolder.Text = folder
			End If
		End Sub

		''' <summary>
		''' Reads the data of the existing Sign Out page, if there is one, into the step.
		''' </summary>
		Private Sub GetCurrentSignOutPageData()
			Dim currentSignOutPage As String

			' Any exception is swallowed, leaving the variable Nothing; because Nothing <> "" is
			' False in VB, the block below is then skipped.
			Try
				currentSignOutPage = ApplicationFunctions.GetSignedOutPage()
			Catch
			End Try

			If currentSignOutPage <> "" Then
				RoleBasedSecurityWizardUtils.InferPageProperties(currentSignOutPage, _currentSignOutTargetFolder, _currentSignOutFileName)
				_currentSignOutTemplate = ApplicationFunctions.GetSignOutTemplate()
				If Not (_currentSignOutTemplate Is Nothing) Then
					' The stored template uses backslashes, unlike the raw value passed to the
					' template list in InitializeControls.
					_currentSignOutTemplate = _currentSignOutTemplate.Replace("/", "\")
				End If
				' The menu text is looked up from the page file, built as folder plus file name
				' plus ".aspx".
				_currentSignOutMenuText = RoleBasedSecurityWizardUtils.GetMenuText(System.IO.Path.Combine(_currentSignOutTargetFolder, _currentSignOutFileName) & ".aspx")

				If IsNothing(_currentSignOutMenuText) Then
					_currentSignOutMenuText = "Sign Out"
				End If
				' Setting these properties writes the loaded values into the text boxes. This must
				' happen before InitializeControls so its empty-folder default is skipped for an
				' existing page.
				Me.SignOutTargetFolder = _currentSignOutTargetFolder
				Me.SignOutFileName = _currentSignOutFileName
				Me.SignOutMenuText = _currentSignOutMenuText
			End If
		End Sub

		''' <summary>
		''' Initializes control data.
		''' </summary>
		Private Sub InitializeControls()
			' Fill in the controls.
			Me.SuspendLayout()

			Me.lblPageStyleName.Text = DesignerApplicationSettings.Current.Theme

			' When the application reports a template, its raw form goes to the list. Otherwise
			' the stored field is passed.
			If ApplicationFunctions.GetSignOutTemplate() <> "" Then
				RoleBasedSecurityWizardUtils.InitializeTemplateList(lbxTemplateList, DesignerApplicationSettings.Current.Theme, ApplicationFunctions.GetSignOutTemplate, "Sign Out")
			Else
				RoleBasedSecurityWizardUtils.InitializeTemplateList(lbxTemplateList, DesignerApplicationSettings.Current.Theme, _currentSignOutTemplate, "Sign Out")
			End If

			' Initialize the image.
			Dim selectedTemplate As String = ""
			' With exactly one template there is nothing to choose, so the list and its label are
			' hidden and the preview takes the list's place. SignOutTemplate then returns that
			' sole item.
			If Me.lbxTemplateList.Items.Count = 1 Then
				selectedTemplate = CType(Me.lbxTemplateList.Items(0), System.Web.UI.WebControls.ListItem).Value
				Dim image As System.Drawing.Image = DesignTemplateHelper.LoadPreviewImage(selectedTemplate)
				If (Not image Is Nothing) Then
					Me.pbxSignOutImage.Image = image
				End If

				Me.lblPageTemplate.Visible = False
				Me.lbxTemplateList.Visible = False
				Me.pbxSignOutImage.Location = Me.lbxTemplateList.Location
			Else
				' With several templates, the preview follows the selection, then the stored
				' template. An image replaces the current one only when one is returned.
				If Me.lbxTemplateList.SelectedItem IsNot Nothing Then
					selectedTemplate = CType(Me.lbxTemplateList.SelectedItem, System.Web.UI.WebControls.ListItem).Value
				ElseIf Not IsNothing(_currentSignOutTemplate) Then
					selectedTemplate = _currentSignOutTemplate
				End If
				Dim image As System.Drawing.Image = DesignTemplateHelper.LoadPreviewImage(selectedTemplate)
				If (Not image Is Nothing) Then
					Me.pbxSignOutImage.Image = image
				End If
			End If

			' Runs after the existing page data is loaded, so the default "<application
			' directory>\Security" (made if missing) applies only when no folder is known.
			If Me.SignOutTargetFolder = "" Then
				Me.tbxPageFolder.Text = ApplicationFunctions.GetSecurityDirectory(True)
			End If
			Me.ResumeLayout()
		End Sub

		''' <summary>
		''' The error provider control doesn't work on initialize step. This routine
		''' gives the focus to an otherwise unused control so the controls prior 
		''' to this one don't set the error provider text.
		''' </summary>
		''' <param name="e"></param>
		Protected Overrides Sub OnInitializeStep(ByVal e As System.EventArgs)
			Me.tbxMenuText.Focus()
			Me.tbxMenuText.Select()
		End Sub

		''' <summary>
		''' Each handler clears its own control's error as soon as the user edits it, so stale
		''' messages disappear before the next validation.
		''' </summary>
		Private Sub lbxTemplateList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxTemplateList.SelectedIndexChanged
			errProvider.SetError(Me.lbxTemplateList, "")
		End Sub

		Private Sub tbxMenuText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxMenuText.TextChanged
			errProvider.SetError(Me.tbxMenuText, "")
		End Sub

		Private Sub tbxPageName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxPageName.TextChanged
			errProvider.SetError(Me.tbxPageName, "")
		End Sub

		Private Sub tbxPageFolder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxPageFolder.TextChanged
			errProvider.SetError(Me.tbxPageFolder, "")
		End Sub

		Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
			Dim seenError As Boolean = False

			' All four errors are cleared first, so messages from an earlier failed attempt do not
			' linger on fields that are now valid.
			errProvider.SetError(Me.lbxTemplateList, "")
			errProvider.SetError(Me.tbxMenuText, "")
			errProvider.SetError(Me.tbxPageName, "")
			errProvider.SetError(Me.tbxPageFolder, "")

			' A selection is required only with more than one template, because a single template
			' is used implicitly.
			If (Me.lbxTemplateList.Items.Count > 1) AndAlso (Me.lbxTemplateList.SelectedIndex < 0) Then
				errProvider.SetError(Me.lbxTemplateList, "Please select a value.")
				seenError = True
			End If

			If Me.tbxMenuText.Text = "" Then
				errProvider.SetError(Me.tbxMenuText, "Please enter a value.")
				seenError = True
			End If

			If Me.tbxPageName.Text = "" Then
				errProvider.SetError(Me.tbxPageName, "Please enter a value.")
				seenError = True
			End If

			If Me.tbxPageFolder.Text = "" Then
				errProvider.SetError(Me.tbxPageFolder, "Please enter a value.")
				seenError = True
			End If

			' All missing fields are flagged together under one message box. The folder's validity
			' is checked only when every field is filled, and it fails without a message box.
			If seenError Then
				MessageBox.Show("Please enter values for all fields in Sign Out step.", _
				 "Missing Fields", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				e.Cancel = True
			Else
				If Not RoleBasedSecurityWizardUtils.ValidateTargetFolder(Me.tbxPageFolder.Text) Then
					errProvider.SetError(Me.tbxPageFolder, "Please select a valid folder.")
					e.Cancel = True
				End If
			End If

			If Not e.Cancel Then
				' The page name, with ".aspx" appended, is checked only when the folder or name
				' differ from the existing page. For example, changing just the menu text of an
				' existing page skips ValidatePageName.
				If (Me.tbxPageFolder.Text <> _currentSignOutTargetFolder) OrElse _
				 (Me.tbxPageName.Text <> _currentSignOutFileName) Then
					If Not Main.MainForm.Instance.objTreeView.ValidatePageName(Me.tbxPageName.Text & ".aspx") Then
						errProvider.SetError(Me.tbxPageName, "Invalid page name.")
						e.Cancel = True
					End If
				End If
			End If

		End Sub

	End Class
End Namespace
