' Collects the sign-in page's folder, file name, menu text and template for a wizard step. The
' constructor first snapshots the existing sign-in page into the private fields and text boxes,
' then fills the template list and preview image. That order matters, because InitializeControls
' reads the snapshot template and the folder box. DataChanged compares the boxes against that
' snapshot. OnValidateStep checks the fields in stages and cancels the step at the first stage
' that fails.
Option Strict Off
Option Explicit On 
Namespace DesignerUI
Partial Public Class SignInStep
    Inherits TSWizards.BaseStep

#Region "Public Methods/Properties"
    ''' <summary>
    ''' Snapshot of the sign-in page as it was when loaded. These stay Nothing when no sign-in page
    ''' exists, and the page-name check in OnValidateStep compares against them.
    ''' </summary>
    Private _currentSignInTargetFolder As String
    Private _currentSignInFileName As String
    Private _currentSignInTemplate As String
    Private _currentSignInMenuText As String

    Public Property SignInTargetFolder() As String
        Get
            Return tbxPageFolder.Text
        End Get
        Set(ByVal Value As String)
            tbxPageFolder.Text = value
        End Set
    End Property

    Public Property SignInFileName() As String
        Get
            Return tbxPageName.Text
        End Get
        Set(ByVal Value As String)
            tbxPageName.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Tries sources in order: the selected item, the only item, the snapshot template, then the
    ''' first of several items. An empty list with no snapshot gives Nothing.
    ''' </summary>
    Public ReadOnly Property SignInTemplate() As String
        Get
            If Not (lbxTemplateList.SelectedItem Is Nothing) Then
                Return CType(lbxTemplateList.SelectedItem, System.Web.UI.WebControls.ListItem).Value
            End If
            If lbxTemplateList.Items.Count = 1 Then
                Return CType(lbxTemplateList.Items(0), System.Web.UI.WebControls.ListItem).Value
            End If
            'make sure there is at least one item selected in the event 
            'a recordset value is not selected
            If Not (IsNothing(_currentSignInTemplate)) Then
                Return _currentSignInTemplate
            Else
                'otherwise, pick one
                If lbxTemplateList.Items.Count > 1 Then
                    Return CType(lbxTemplateList.Items(0), System.Web.UI.WebControls.ListItem).Value
                End If
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' VB string equality treats Nothing as "", so an empty box compared with a Nothing snapshot
    ''' counts as unchanged. The template choice is not part of this comparison.
    ''' </summary>
    Public Function DataChanged() As Boolean
        If Not SignInMenuText = _currentSignInMenuText Then
            Return True
        End If
        If Not SignInTargetFolder = _currentSignInTargetFolder Then
            Return True
        End If
        If Not SignInFileName = _currentSignInFileName Then
            Return True
        End If

        Return False
    End Function

    Public Property SignInMenuText() As String
        Get
            Return tbxMenuText.Text
        End Get
        Set(ByVal Value As String)
            tbxMenuText.Text = Value
        End Set
    End Property

#End Region
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Must run before InitializeControls, which uses _currentSignInTemplate and tests whether
        ' the folder box was filled here.
        GetCurrentSignInPageData()

        'Add any initialization after the InitializeComponent() call
        InitializeControls()

    End Sub

    Private Sub btnBrowseFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseFolder.Click
        Dim targetFolder As String = ""

        ' A Nothing result leaves the existing folder text untouched.
        targetFolder = RoleBasedSecurityWizardUtils.GetTargetFolder("Select a folder for the Sign In page.", tbxPageFolder.Text, True)

        If Not IsNothing(targetFolder) Then
            tbxPageFolder.Text = targetFolder
        End If
        Return
    End Sub

    Private Sub GetCurrentSignInPageData()
        Dim pageName As String
        ' Any exception is swallowed and leaves pageName as Nothing. VB treats Nothing <> "" as
        ' False, so the block below is skipped just as for an empty name.
        Try
            pageName = GalvaVik.Designer.ApplicationFunctions.GetSignInPage()
        Catch
        End Try
        If pageName <> "" Then
            ' The snapshot folder and file-name fields are handed to InferPageProperties, and the
            ' lines below then use them.
            RoleBasedSecurityWizardUtils.InferPageProperties(pageName, _currentSignInTargetFolder, _currentSignInFileName)
            Me._currentSignInTemplate = GalvaVik.Designer.ApplicationFunctions.GetSignInTemplate()
            If Not Me._currentSignInTemplate Is Nothing Then
                ' Forward slashes become backslashes, e.g. "a/b" becomes "a\b".
                Me._currentSignInTemplate = Me._currentSignInTemplate.Replace("/", "\")
            End If
            ' Menu text is looked up by the combined page path, e.g. folder "Sec" and file
            ' "SignIn" give "Sec\SignIn.aspx". It falls back to "Sign In" when nothing is found.
            Me._currentSignInMenuText = RoleBasedSecurityWizardUtils.GetMenuText(IO.Path.Combine(Me._currentSignInTargetFolder, _currentSignInFileName) & ".aspx")
            If IsNothing(Me._currentSignInMenuText) Then
                Me._currentSignInMenuText = "Sign In"
            End If
            ' Copying the snapshot into the boxes makes DataChanged start out False.
            Me.SignInTargetFolder = Me._currentSignInTargetFolder
            Me.SignInFileName = Me._currentSignInFileName
            Me.SignInMenuText = Me._currentSignInMenuText
        End If
    End Sub

    Private Sub InitializeControls()
        Me.SuspendLayout()
        Me.lblPageStyleName.Text = GalvaVik.Designer.DesignerApplicationSettings.Current.Theme
        ' A non-empty stored template is passed as is. Otherwise the snapshot template is passed,
        ' which here can only be "" or Nothing.
        If Not GalvaVik.Designer.ApplicationFunctions.GetSignInTemplate = "" Then
            RoleBasedSecurityWizardUtils.InitializeTemplateList(Me.lbxTemplateList, _
             GalvaVik.Designer.DesignerApplicationSettings.Current.Theme, _
             GalvaVik.Designer.ApplicationFunctions.GetSignInTemplate, _
             "Sign In")
        Else
            RoleBasedSecurityWizardUtils.InitializeTemplateList(Me.lbxTemplateList, _
                     GalvaVik.Designer.DesignerApplicationSettings.Current.Theme, _
                    Me._currentSignInTemplate, _
                    "Sign In")
        End If

        Dim templateName As String = ""
        ' With exactly one template there is nothing to choose, so the list and its label are
        ' hidden and the preview image takes the list's position.
        If Me.lbxTemplateList.Items.Count = 1 Then
            templateName = CType(Me.lbxTemplateList.Items(0), System.Web.UI.WebControls.ListItem).Value
            Dim img As Image = GalvaVik.Designer.DesignTemplateHelper.LoadPreviewImage(templateName)
            If Not img Is Nothing Then
                pbxSignInImage.Image = img
            End If
            'Hide the templateList, since it only has one template in it,
            'and only the picture needs to be visible.
            Me.lblPageTemplate.Visible = False
            Me.lbxTemplateList.Visible = False
            Me.pbxSignInImage.Location = Me.lbxTemplateList.Location
        Else
            ' With no selection and no snapshot template, templateName stays "" when the preview
            ' image is requested.
            If Not (Me.lbxTemplateList.SelectedItem Is Nothing) Then
                templateName = CType(Me.lbxTemplateList.SelectedItem, System.Web.UI.WebControls.ListItem).Value
            Else
                'otherwise, pick one
                If Not (IsNothing(Me._currentSignInTemplate)) Then
                    templateName = Me._currentSignInTemplate
                End If
            End If
            Dim img As Image = GalvaVik.Designer.DesignTemplateHelper.LoadPreviewImage(templateName)
            If Not img Is Nothing Then
                pbxSignInImage.Image = img
            End If
        End If
        'If theres no current page reset the target folder to the application folder
        If Me.SignInTargetFolder = "" Then
            ' For example, application folder "C:\Apps\MyApp" gives "C:\Apps\MyApp\Security", made if missing.
            Me.tbxPageFolder.Text = GalvaVik.Designer.ApplicationFunctions.GetSecurityDirectory(True)
        End If

        Me.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Puts the cursor in the menu text box whenever the step is entered.
    ''' </summary>
    Protected Overrides Sub OnInitializeStep(ByVal e As System.EventArgs)
        Me.tbxMenuText.Focus()
        Me.tbxMenuText.Select()
    End Sub

    ''' <summary>
    ''' Each edit handler clears only its own control's error marker once the user changes that
    ''' control.
    ''' </summary>
    Private Sub lbxTemplateList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxTemplateList.SelectedIndexChanged
        Me.errProvider.SetError(Me.lbxTemplateList, "")
        Return
    End Sub

    Private Sub tbxMenuText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxMenuText.TextChanged
        Me.errProvider.SetError(Me.tbxMenuText, "")
        Return
    End Sub
    Private Sub tbxPageName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxPageName.TextChanged
        Me.errProvider.SetError(Me.tbxPageName, "")
        Return
    End Sub
    Private Sub tbxPageFolder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxPageFolder.TextChanged
        Me.errProvider.SetError(Me.tbxPageFolder, "")
        Return
    End Sub
    ''' <summary>
    ''' Every error marker is cleared first, so markers left from an earlier attempt do not linger.
    ''' </summary>
    Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
        Dim found As Boolean = False
        Me.errProvider.SetError(Me.lbxTemplateList, "")
        Me.errProvider.SetError(Me.tbxMenuText, "")
        Me.errProvider.SetError(Me.tbxPageName, "")
        Me.errProvider.SetError(Me.tbxPageFolder, "")

        ' A list with zero or one item never needs a selection, which matches the fallbacks in
        ' SignInTemplate.
        If Me.lbxTemplateList.Items.Count > 1 AndAlso Me.lbxTemplateList.SelectedIndex < 0 Then
            Me.errProvider.SetError(Me.lbxTemplateList, "Please select a value.")
            found = True
        End If

        If Me.tbxMenuText.Text = "" Then
            Me.errProvider.SetError(Me.tbxMenuText, "Please enter a value.")
            found = True
        End If

        If Me.tbxPageName.Text = "" Then
            Me.errProvider.SetError(Me.tbxPageName, "Please enter a value.")
            found = True
        End If

        If Me.tbxPageFolder.Text = "" Then
            Me.errProvider.SetError(Me.tbxPageFolder, "Please enter a value.")
            found = True
        End If

        ' All empty fields are marked before a single message box is shown. The folder and
        ' page-name checks run only once every field has a value.
        If found Then
            MessageBox.Show("Please enter values for all fields in Sign In step.", "Missing Fields", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            e.Cancel = True
            Return
        End If

        If Not RoleBasedSecurityWizardUtils.ValidateTargetFolder(Me.tbxPageFolder.Text) Then
            Me.errProvider.SetError(Me.tbxPageFolder, "Please select a valid folder.")
            e.Cancel = True
            Return
        End If

        ' The page name is checked only when the folder or file name differs from the snapshot. An
        ' unchanged existing page is therefore not checked again. The name is checked with ".aspx"
        ' appended, e.g. "SignIn" becomes "SignIn.aspx".
        If Not e.Cancel Then
            If Not Me.tbxPageFolder.Text = Me._currentSignInTargetFolder _
                OrElse Not Me.tbxPageName.Text = Me._currentSignInFileName Then
                Dim mainform As GalvaVik.DesignerUI.Main.MainForm = GalvaVik.DesignerUI.Main.MainForm.Instance
                If Not mainform.objTreeView.ValidatePageName(Me.tbxPageName.Text + ".aspx") Then
                    Me.errProvider.SetError(Me.tbxPageName, "Invalid page name.")
                    e.Cancel = True
                    Return
                End If
            End If
        End If

    End Sub
End Class
End Namespace
