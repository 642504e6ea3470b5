' Collects the settings for creating a new generated application or editing the open one: name,
' folder, namespace, virtual directory, code language, framework version and compiler, data-access
' mode, formatting and message cultures, and text direction. OnShowStep fills the controls once,
' or again when ForceInitialize is set, through InitializeUIFields, which calls
' PopulateCultureLists with _initializing raised so the combo handlers skip their validation work.
' Change handlers set ShouldValidate and keep the compiler radios consistent with the chosen
' language and framework. OnValidateStep checks the input, confirms destructive switches and, when
' nothing fails, starts an AppInfoThread. SuccessfulProcessingCleanup then opens a new
' application, puts the step into edit mode and broadcasts entity changes.
Imports Khendys.Controls
Imports System.IO
Imports System.Management
Imports System.Globalization
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Globalization
Imports GalvaVik.Designer.Licensing
Imports GalvaVik.Designer.Logging
Imports NDoc.Core
Imports System.Web.UI

Namespace DesignerUI
Partial Public Class ApplicationInfoStep

    'Errors indicates the list of errors that were encountered.  ValidateStep sets these
    'errors inside of this variable.
    'AppSwitchHappened indicates whether the switched from C# to vb.net in the Advanced 
    'Properties page
    'ShouldReopenApplication indicates that the application should be reopened.  If this
    'variable = True, then the application will be re-opened after the wizard is finished.
    Private Property Errors() As ArrayList
    ''' <summary>
    ''' Set by OnValidateStep once a code-language or framework switch is confirmed.
    ''' SuccessfulProcessingCleanup reads it to decide whether to broadcast that all entities
    ''' changed, then clears it.
    ''' </summary>
    Private Property AppSwitchHappened() As Boolean = False
    ''' <summary>
    ''' Set to True only when a framework switch is confirmed in OnValidateStep. It is reset for new
    ''' applications in SuccessfulProcessingCleanup.
    ''' </summary>
    Private Property ShouldReopenApplication() As Boolean = False

    'FrameworkChanged indicates whether framework setting has changed.  
    Public Property FrameworkChanged() As Boolean = False

    ''' <summary>
    ''' ResourceObj entries for the languages the generated application supports. OnShowStep fills
    ''' it from ResxManager when it is empty, btnLangSelect_Click replaces it with the dialog's
    ''' result, and MultiLingual counts it.
    ''' </summary>
    Public Property SelectedLanguages() As ArrayList

    ''' <summary>
    ''' Reads the resource library held by the ResxManager singleton, so every caller sees the same
    ''' list.
    ''' </summary>
    Private Function GetResourceLibrary() As ArrayList
        Return ResxManager.Instance.ResourceLibrary
    End Function

    ''' <summary>
    ''' Linear search by ExtendedName: the first entry that matches is returned, and Nothing is
    ''' returned when no entry matches or the library is empty.
    ''' </summary>
    Private Function GetResourceFromLibrary(ByVal xname As String) As ResourceObj
        Dim ResourceLibrary1 As ArrayList = GetResourceLibrary()
        Dim tmpObj As ResourceObj
        For Each tmpObj In ResourceLibrary1
            If xname = tmpObj.ExtendedName Then
                Return tmpObj
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' isEditMode is stored before InitializeUI and before the first show, because
    ''' InitializeUIFields and most handlers branch on IsEditMode.
    ''' </summary>
    Public Sub New(ByVal isEditMode As Boolean)
        MyBase.New()

        'This call is required by the Win Form Designer.
        InitializeComponent()

        _previousLanguageCode = ""
        Me.IsEditMode = isEditMode
        InitializeUI()

        ' Name of the wizard step that follows this one.
        Me.NextStep = "Step2"

        If Not isEditMode Then
            ' In new mode the folder label reads as an input prompt. In edit mode it keeps its
            ' designer text, since the folder is then shown read-only.
            Me.lblAppDirectory.Text = "Application folder:"
        End If

    End Sub

    ''' <summary>
    ''' Sets the tooltip texts. "&lt;br&gt;" marks the line breaks the tooltip control renders.
    ''' Layout is suspended so the several assignments cause a single layout pass.
    ''' </summary>
    Private Sub InitializeUI()
        Me.SuspendLayout()
        Dim toolTipText As String

        toolTipText = "Application Name is alphanumeric (no spaces or punctuation) and must be unique within your environment." + "<br>" + "It is used as a prefix for file names, classes and stored procedures."
        userApplicationNameTip.InfoText = toolTipText
        toolTipText = "Application Folder is the folder in which your application's source code and generated files will be stored."
        userApplicationDirectoryTip.InfoText = toolTipText
        toolTipText = "Namespaces organize the objects defined in an assembly. Namespaces prevent ambiguity and <br>" + _
                      "simplify references when using large groups of objects such as class libraries. Specify the<br>" + _
                      "Namespace for your generated application."
        userApplicationNameSpaceTip.InfoText = toolTipText
        toolTipText = "Formatting for a country and language is used to format dates, times, currency, and numbers<br>" + _
                      "when running your generated application. Both a language and a country are required."
        UserFormattingTip.InfoText = toolTipText
        toolTipText = "Language is used to look up localized messages when generating and running your applications.<br>" + _
                      " A language is required but a country is optional. If you select a<br>" + _
                      "language and country other than those ""Translation provided courtesy of"", you will need to translate the<br>" + _
                      "messages to that language."
        userMessagesTip.InfoText = toolTipText
        toolTipText = "The virtual directory is the name used to access your application on the Microsoft IIS Web Server.<br>For instance, if your virtual directory is named 'MyApp1', your application would be <br>accessed via the URL: http://myServer/MyApp1"
        virtualDirectoryNameTip.InfoText = toolTipText
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Runs on every display of the step. The read-only properties and OnValidateStep also call it
    ''' with Nothing to force initialization before the step was ever shown.
    ''' </summary>
    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        Try
            MyBase.OnShowStep(e)
            Wizard.Cursor = Cursors.WaitCursor
            ' Fields are loaded only on the first show, or again after ForceInitialize was raised.
            ' This keeps user edits when the user navigates back and forth between steps.
            If Not IsVisibleOnce OrElse ForceInitialize Then
                InitializeUIFields()
                IsVisibleOnce = True
                ForceInitialize = False
            End If

            Wizard.FinishEnabled = True
            ' Edit mode hides the name, folder and namespace boxes, so focus goes to whichever
            ' language radio is checked instead.
            If IsEditMode Then
                If rbtnCSharp.Checked Then
                    rbtnCSharp.Select()
                    rbtnCSharp.Focus()
                Else
                    If rbtnVisualBasic.Checked Then
                        rbtnVisualBasic.Select()
                        rbtnVisualBasic.Focus()
                    End If
                End If
            Else
                txtAppName.Select()
                txtAppName.Focus()

            End If
            Dim aWizard As AppWizard = CType(Me.Wizard, AppWizard)
            ' A new application cannot be finished from this step. Finish stays enabled in edit
            ' mode.
            If aWizard.Mode = AppWizard.EditMode.NewApplication Then
                Wizard.FinishEnabled = False
            End If
            ' Falls back to the languages ResxManager currently holds only when none were chosen
            ' through the language dialog.
            If IsNothing(SelectedLanguages) OrElse SelectedLanguages.Count < 1 Then
                SelectedLanguages = ResxManager.Instance.SelectedLanguages
            End If
            CType(Me.Wizard, AppWizard).lblNextDescription.Text = "Click Next to initialize the application and select a web page style."
            TracingUtils.LogTracingMessage("Application Wizard:" + Me.Name + ": Finished Initialization Successfully.", False)
        Catch ex As Exception
            ' Any failure is shown to the user rather than rethrown. The Finally block restores
            ' the cursor in both cases.
            DesignerUtilities2.ShowMessage(Wizard.Parent, "Application Wizard", ex.Message)
        Finally
            Wizard.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Remembers whether the framework compiler (csc or vbc) or the DEVENV option was last chosen.
    ''' rbtn11_CheckedChanged uses it to restore that choice after switching back to framework 1.1.
    ''' </summary>
    Private Property PreviousCheckedValueOfInternalCompiler() As Boolean
    ''' <summary>
    ''' Loads all controls from the stored settings (edit mode) or from defaults (new mode). Setting
    ''' Checked or Text here raises the change handlers further down this file, so their side
    ''' effects happen during loading.
    ''' </summary>
    Private Sub InitializeUIFields()
        ' In edit mode, name, folder and namespace are shown read-only. The value labels are moved
        ' to the hidden text boxes' X position and keep their own Y.
        If IsEditMode Then
            txtAppName.Visible = False
            txtAppDirectory.Visible = False
            btnBrowseFolder.Visible = False
            txtAppNamespace.Visible = False
            txtAppName.Enabled = False

            txtAppDirectory.Enabled = False
            txtAppNamespace.Enabled = False
            userApplicationNameTip.Enabled = False

            userApplicationDirectoryTip.Enabled = False
            userApplicationNameSpaceTip.Enabled = False
            userApplicationNameTip.Visible = False
            userApplicationDirectoryTip.Visible = False
            userApplicationNameSpaceTip.Visible = False
            tbxAppNameVal.Visible = True
            tbxAppDirectoryVal.Visible = True
            lblAppNameSpaceVal.Visible = True

            Dim tempLoc As Point

            tempLoc = New Point(txtAppName.Location.X, tbxAppNameVal.Location.Y)
            tbxAppNameVal.Location = tempLoc
            tempLoc = New Point(txtAppDirectory.Location.X, tbxAppDirectoryVal.Location.Y)
            tbxAppDirectoryVal.Location = tempLoc
            tempLoc = New Point(txtAppNamespace.Location.X, lblNamespace.Location.Y)
            lblAppNameSpaceVal.Location = tempLoc

            ' The hidden text boxes are still filled, because AppName, DirectoryName and
            ' AppNameSpace read them and not the value labels.
            txtAppName.Text = ApplicationFunctions.GetApplicationName
            txtAppDirectory.Text = CommonUtils.GetApplicationPath("", "")
            txtAppNamespace.Text = ApplicationFunctions.GetApplicationNamespace

            txtAppVirtualDirectory.Text = ApplicationFunctions.GetApplicationVirtualDirectory
            tbxAppNameVal.Text = ApplicationFunctions.GetApplicationName
            tbxAppDirectoryVal.Text = CommonUtils.GetApplicationPath("", "")
            lblAppNameSpaceVal.Text = ApplicationFunctions.GetApplicationNamespace

            ' Reads the direction from the application's existing Style.css when it exists.
            ' Otherwise left-to-right is the default, unless a direction radio is already checked.
            Dim stylePath As String = CommonUtils.GetApplicationPath("Styles", "Style.css")
            If System.IO.File.Exists(stylePath) Then
                rbRightToLeft.Checked = AppWizardUtils.IsAppThemeRightToLeft(tbxAppDirectoryVal.Text)
                rbLeftToRight.Checked = Not rbRightToLeft.Checked
            Else
                If Not rbRightToLeft.Checked AndAlso Not rbLeftToRight.Checked Then
                    rbLeftToRight.Checked = True
                End If
            End If

        Else
            ' Assigning txtAppName.Text raises txtAppName_TextChanged, which sets the namespace,
            ' folder and virtual directory. The folder is then rebuilt here from the default
            ' directory, so these lines must stay after that assignment.
            Dim name As String = AppWizardUtils.GetNewApplicationName
            txtAppName.Text = name
            txtAppNamespace.Text = name

            txtAppDirectory.Text = DesignerSettings.Current.Defaultdirectory
            ' A separator is added only when the default directory does not already end in "\" or
            ' "/". For example, "C:\Apps" with name "App1" gives "C:\Apps\App1", and "C:\Apps\"
            ' gives the same result.
            If txtAppDirectory.Text.LastIndexOf("\") <> txtAppDirectory.Text.Length - 1 AndAlso txtAppDirectory.Text.LastIndexOf("/") <> txtAppDirectory.Text.Length - 1 Then
                txtAppDirectory.Text += IO.Path.DirectorySeparatorChar
            End If
            txtAppDirectory.Text += name

            rbLeftToRight.Checked = True
        End If

        ' Stored procedures are preselected only when the setting asks for them and the license
        ' enables the feature. Otherwise inline SQL is checked.
        If DesignerApplicationSettings.Current.GenerateStoredProcedures AndAlso LicenseManager.IsFeatureEnabled(LicenseManager.Features.StoredProcedure) Then
            rbtnStoredProcedures.Checked = True
        Else
            rbtnInline.Checked = True
        End If

        ' In edit mode a 2.0 application cannot go back to 1.1, so that radio is disabled. For new
        ' applications it stays enabled.
        rbtn11.Enabled = Not (IsEditMode AndAlso DesignerApplicationSettings.Current.FrameworkVersion = DesignerSettings.WhichFrameworkVersion.v2_0)
        rbtn20.Checked = (DesignerApplicationSettings.Current.FrameworkVersion = DesignerSettings.WhichFrameworkVersion.v2_0)
        rbtn11.Checked = (DesignerApplicationSettings.Current.FrameworkVersion = DesignerSettings.WhichFrameworkVersion.v1_1)

        ' Under framework 2.0 the 1.1 compiler radios are hidden. The Compiler property then
        ' reports Framework through the visible 2.0 compiler panel.
        If DesignerApplicationSettings.Current.FrameworkVersion = DesignerSettings.WhichFrameworkVersion.v2_0 Then
            rbtn2003.Visible = False
            rbtnCsc.Visible = False
            rbtnVbc.Visible = False

            If DesignerApplicationSettings.Current.CodeLanguage = CodeLanguage.VB Then
                rbtnVisualBasic.Checked = True
            Else
                rbtnCSharp.Checked = True
            End If
        Else 'Pre-framework 2.0
            ' Under 1.1 only the compiler radio that matches the language is offered.
            ' PreviousCheckedValueOfInternalCompiler records whether the stored compiler was the
            ' framework one.
            If DesignerApplicationSettings.Current.CodeLanguage = CodeLanguage.VB Then
                rbtnVisualBasic.Checked = True
                rbtnCSharp.Checked = False
                rbtnCsc.Visible = False  ' Can't select csc for a VB App
                rbtnCsc.Checked = False
                If DesignerApplicationSettings.Current.CompilerValue = DesignerSettings.WhichCompilerValue.Framework Then
                    rbtnVbc.Checked = True
                    PreviousCheckedValueOfInternalCompiler = True
                Else
                    rbtn2003.Checked = True
                    PreviousCheckedValueOfInternalCompiler = False
                End If
            Else
                rbtnVisualBasic.Checked = False
                rbtnCSharp.Checked = True

                rbtnVbc.Checked = False
                Me.rbtnVbc.Visible = False ' Can't select vbc for a CSharp App

                If DesignerApplicationSettings.Current.CompilerValue = DesignerSettings.WhichCompilerValue.Framework Then
                    rbtnCsc.Checked = True
                    PreviousCheckedValueOfInternalCompiler = True
                Else
                    rbtn2003.Checked = True
                    PreviousCheckedValueOfInternalCompiler = False
                End If
            End If
        End If

        ' Raising _initializing keeps the combo handlers from setting ShouldValidate while the
        ' lists are rebuilt. cbMessages_SelectedIndexChanged still updates the author text and the
        ' direction during this.
        _initializing = True
        PopulateCultureLists()
        _initializing = False

        Dim languageCode As String
        Dim uiCulture As String
        ' For new applications the direction follows the message language. For example, "ar-SA"
        ' gives "ar", which IsLanguageRTL reports as right-to-left. Substring(0, 2) assumes the
        ' value has at least two characters.
        If Not IsEditMode Then
            If cbFormatting.SelectedIndex >= 0 Then _previousCulture = cbFormatting.Items(cbFormatting.SelectedIndex).Value

            If cbMessages.SelectedIndex >= 0 Then
                languageCode = cbMessages.Items(cbMessages.SelectedIndex).Value.Substring(0, 2)
                rbRightToLeft.Checked = IsLanguageRTL(languageCode)
                rbLeftToRight.Checked = Not rbRightToLeft.Checked
                _previousLanguageCode = languageCode

                'needed to work around the "-----------" separator when rebuilding the UI cultures
                uiCulture = cbMessages.Items(cbMessages.SelectedIndex).Value
                _previousUICulture = uiCulture
            End If
        End If
    End Sub

    Private Sub InitializeCompilerUI(ByVal language As CodeLanguage)

    End Sub

    ''' <summary>
    ''' True only while PopulateCultureLists runs from InitializeUIFields.
    ''' </summary>
    Private _initializing As Boolean = False
    ''' <summary>
    ''' Set in OnValidateStep when the direction radios disagree with the existing theme.
    ''' SuccessfulProcessingCleanup clears it after broadcasting the change.
    ''' </summary>
    Private _switchingLanguageDirection As Boolean = False
    Private _resourceLibrary As ArrayList
    Private _resourceCounter As Hashtable
    ''' <summary>
    ''' The previous culture fields hold the last selected culture values and language code. They
    ''' are set during initialization and by the messages handler.
    ''' </summary>
    Private _previousLanguageCode As String = ""
    Private _previousCulture As String = ""
    Private _previousUICulture As String = ""

    ''' <summary>
    ''' Rebuilds both culture combos. Formatting lists every culture from CulturesList. Messages
    ''' lists the sorted resource library (display name to culture value), then a dashed separator
    ''' item, then UICulturesList.
    ''' </summary>
    Private Sub PopulateCultureLists()
        Try
            cbFormatting.SuspendLayout()
            cbFormatting.Items.Clear()
            cbMessages.SuspendLayout()
            cbMessages.Items.Clear()

            Dim slist As SortedList = New SortedList()
            Dim p_cultureInfo1 As CultureInfo = Nothing
            Dim oList As System.Web.UI.WebControls.ListItem
            Dim [type] As String = ""
            Dim text As String = ""

            For Each ovPair As OptionValuePair In ResxManager.Instance.CulturesList
                text = ovPair.display
                [type] = ovPair.value
                cbFormatting.Items.Add(New System.Web.UI.WebControls.ListItem(text, [type]))
            Next

            slist = ResxManager.Instance.GetSortedResourceLibrary

            Dim display, value As String
            For Each display In slist.Keys
                value = CType(slist(display), String)
                oList = New System.Web.UI.WebControls.ListItem(display, value)
                cbMessages.Items.Add(oList)
            Next

            cbMessages.Items.Add(New System.Web.UI.WebControls.ListItem("--------------------------------------------------------------------", "--------------------------------------------------------------------"))
            For Each ovPair As OptionValuePair In ResxManager.Instance.UICulturesList
                cbMessages.Items.Add(New System.Web.UI.WebControls.ListItem(ovPair.display, ovPair.value))
            Next

            ' Index 0 is the fallback. The stored or session culture is tried first, then the
            ' current culture's name.
            cbFormatting.SelectedIndex = 0
            ' The open application's own cultures in edit mode, else the designer's.
            Dim index As Integer = FindValue(cbFormatting, If(IsEditMode, AppInfoSettings.Current.GetOptionString("Culture", Nothing, ""), CStr(SessionState.Item("DesignerCulture"))))
            If index > -1 Then
                cbFormatting.SelectedIndex = index
            Else : index = FindValue(cbFormatting, CultureInfo.CurrentCulture.Name)
                If index > -1 Then cbFormatting.SelectedIndex = index
            End If
            ' Remembered so that a failed formatting look-up can later be filled from the messages
            ' selection.
            Dim formattingFound As Boolean = (index > -1)

            ' Same look-up order for messages, using the "UICulture" option in edit mode or the
            ' designer's session UI culture otherwise.
            cbMessages.SelectedIndex = 0
            index = FindValue(cbMessages, If(IsEditMode, AppInfoSettings.Current.GetOptionString("UICulture", Nothing, ""), CStr(SessionState.Item("DesignerUICulture"))))
            If index > -1 Then
                cbMessages.SelectedIndex = index
            Else
                index = FindValue(cbMessages, CultureInfo.CurrentCulture.Name)
                If index > -1 Then cbMessages.SelectedIndex = index
            End If
            ' Found by neither look-up (the invariant culture of a C locale), the formatting
            ' culture follows the language of the messages.
            If Not formattingFound Then
                ' Uses the selected messages value as a formatting value. For example, messages
                ' "fr-FR" also selects the formatting "fr-FR" when that item exists.
                index = FindValue(cbFormatting, CType(cbMessages.Items(cbMessages.SelectedIndex), System.Web.UI.WebControls.ListItem).Value)
                If index > -1 Then cbFormatting.SelectedIndex = index
            End If

            ' These fields are taken from the messages combo here. InitializeUIFields later
            ' overwrites _previousCulture with the formatting value in new mode.
            If cbMessages.SelectedIndex >= 0 Then
                _previousCulture = CType(cbMessages.Items(cbMessages.SelectedIndex), System.Web.UI.WebControls.ListItem).Value
                _previousLanguageCode = CType(cbMessages.Items(cbMessages.SelectedIndex), System.Web.UI.WebControls.ListItem).Value.Substring(0, 2)
            Else
                _previousCulture = ""
                _previousLanguageCode = ""
            End If

        Finally
            cbMessages.ResumeLayout(True)
            cbFormatting.ResumeLayout(True)

        End Try
    End Sub

    ''' <summary>
    ''' Fills lblAuthorInfo with the translator credit and with a note on whether the chosen message
    ''' culture still needs translation. It does this by comparing the resource file's culture with
    ''' the culture its translator recorded.
    ''' </summary>
    Private Sub UpdateAuthorInformation(ByVal uiCulture As String)
        Dim author As String
        Dim company As String
        Dim authorCulture As String
        Dim ry As ResourceObj

        ry = ResxManager.Instance.GetResourceFromLibrary(uiCulture)
        ' With no resource file for the culture, the label is cleared and nothing else is checked.
        If IsNothing(ry) Then
            lblAuthorInfo.Text = ""
            Return
        End If

        Dim authorRow As String = ""
        Dim translationRequired As Boolean = False
        Dim translationSuggested As Boolean = False

        ' First construct the "as stored" cultures strings
        ' Strip any text after the "-" because we should be using
        ' Just the root neutral culture when generating resource text files.
        Dim ci As CultureInfo = ry.Culture
        Dim cultureName As String = ci.Name
        Dim languageCode2 As String = ci.TwoLetterISOLanguageName
        Dim countrCode As String = ""
        ' The country part is everything after the hyphen. For example, "pt-BR" gives "BR" and
        ' "zh-Hant" gives "Hant". A two-letter neutral name such as "fr" has none.
        If cultureName.Length > 2 Then countrCode = cultureName.Substring(3)


        author = ry.GetAuthor.Trim
        company = ry.GetCompany.Trim
        authorCulture = ry.GetAuthorCulture.Trim

        Dim AuthorLanguageCode2 As String = ""
        Dim AuthorCountrCode As String = ""

        If authorCulture <> "" Then
            ' Substring(0, 2) assumes any non-empty author culture has at least two characters.
            AuthorLanguageCode2 = authorCulture.Substring(0, 2)

            If authorCulture.Length > 3 Then
                AuthorCountrCode = authorCulture.Substring(3)

            End If
        End If

        'Then compare matches, proceding from high to low..
        'two letter language code, two letter language code + country ID, culture-specific value
        ' The fallthrough is that if we expected a country ID but didn't see one,
        ' or we expected something specific and got only a general neutral culture,
        ' we need to suggest the general case.
        ' One exception is that if the name is a neutral culture with a "-" (such as "zh-Hant")
        ' not provided by the translator, which is very rare indeed, then we don't show
        ' any suggestions because we can't "match" that culture.

        If authorCulture.ToUpper(CultureInfo.InvariantCulture) <> cultureName.ToUpper(CultureInfo.InvariantCulture) Then
            ' No match. If we get a match, set the return string to nothing and return.
            If languageCode2.ToUpper(CultureInfo.InvariantCulture) <> AuthorLanguageCode2.ToUpper(CultureInfo.InvariantCulture) Then
                ' language code does not match. Therefore, no country will match either.
                translationRequired = True
            ElseIf AuthorCountrCode <> "" AndAlso countrCode.ToUpper(CultureInfo.InvariantCulture) <> AuthorCountrCode.ToUpper(CultureInfo.InvariantCulture) Then
                ' Example: resource "fr-CA" with author culture "fr-FR". The languages match, but
                ' "CA" differs from "FR", so a suggestion is shown.
                translationSuggested = True 'countries do not match
            ElseIf cultureName.IndexOf("-") >= 0 Then
                ' Example: resource "fr-FR" with author culture "fr". The author gave no country,
                ' and the resource name holds a hyphen, so it still counts as a suggestion.
                ' Resource "de-DE" with author "en-US" fails the language test and needs
                ' translation.
                translationSuggested = True 'countries match but not culture-specific text
            End If
        End If

        ' The credit lists the author and then the company on separate lines. When only one of
        ' them is present, that one is used alone.
        If author <> "" Then
            authorRow = author
            If company <> "" Then authorRow += vbCrLf + company
        Else
            authorRow = company
        End If

        If authorRow <> "" Then authorRow = "Translation provided courtesy of: " + vbCrLf + authorRow + vbCrLf

        If translationRequired Then
            ' When the languages differ, the credit is replaced by the translation notice. Only an
            ' empty language code together with an English UI culture avoids this, and then a
            ' suggestion is raised unless the culture is exactly "EN" or "EN-US".
            If languageCode2 <> "" OrElse Not uiCulture.ToUpper.StartsWith("EN") Then
                authorRow = "Requires translation from English."
            Else
                translationSuggested = uiCulture.ToUpper <> "EN" AndAlso uiCulture.ToUpper <> "EN-US"
            End If
        End If

        ' The loop takes the text inside the parentheses of the matching supported culture's
        ' display name. For example, "French (Canada)" gives "Canada".
        If translationSuggested Then
            ' Find the language that this country base culture was localized for.
            Dim transProvider As String = ""
            Dim ListOfCultures() As CultureInfo = GalvaVik.Designer.X.ResourceHelper.GetSupportedCultures()
            Dim supportedCulture As CultureInfo = Nothing
            For Each supportedCulture In ListOfCultures
                If Not IsNothing(supportedCulture) AndAlso supportedCulture.Name = uiCulture Then
                    transProvider = supportedCulture.DisplayName
                    Dim pos As Integer = transProvider.IndexOf("(")
                    If pos >= 0 Then
                        transProvider = transProvider.Substring(pos + 1)
                    End If
                    pos = transProvider.IndexOf(")")
                    If pos >= 0 Then
                        transProvider = transProvider.Substring(0, pos)
                    Else
                        Exit For
                    End If
                    Exit For
                End If
            Next
            authorRow += vbCrLf + "Translation may require minor changes for use in a specific country."
        End If

        lblAuthorInfo.Text = authorRow
    End Sub

    ''' <summary>
    ''' Returns the position of the first item whose Value equals val exactly, with a case-sensitive
    ''' comparison. It returns -1 for null or blank input or when nothing matches. For example,
    ''' "en-US" does not match an item valued "en-us".
    ''' </summary>
    Private Function FindValue(ByVal combobx As ComboBox, ByVal val As String) As Integer
        If val Is Nothing OrElse val.Trim = "" Then Return -1
        Dim match As Boolean = False

        Dim index As Integer = 0
        Dim lt As System.Web.UI.WebControls.ListItem
        For Each lt In combobx.Items
            If lt.Value.Equals(val) Then
                match = True
                Exit For
            End If
            index += 1
        Next
        If Not match Then Return -1
        Return index
    End Function

    ''' <summary>
    ''' Like the other input getters that call OnShowStep, this forces initialization first, so the
    ''' value is defined even if the step was never displayed.
    ''' </summary>
    Public ReadOnly Property AppName() As String
        Get
            If Not IsVisibleOnce Then Me.OnShowStep(Nothing)
            Return Me.txtAppName.Text
        End Get
    End Property

    Public ReadOnly Property DirectoryName() As String
        Get
            If Not IsVisibleOnce Then Me.OnShowStep(Nothing)
            Return Me.txtAppDirectory.Text
        End Get
    End Property

    Public ReadOnly Property VirtualDirectoryName() As String
        Get
            If Not IsVisibleOnce Then Me.OnShowStep(Nothing)
            Return Me.txtAppVirtualDirectory.Text
        End Get
    End Property

    Public ReadOnly Property AppNameSpace() As String
        Get
            If Not IsVisibleOnce Then Me.OnShowStep(Nothing)
            Return Me.txtAppNamespace.Text
        End Get
    End Property

    ''' <summary>
    ''' Anything other than a checked C# radio reports VB.
    ''' </summary>
    Public ReadOnly Property AppCodeLang() As CodeLanguage
        Get
            If Not IsVisibleOnce Then Me.OnShowStep(Nothing)

            If Me.rbtnCSharp.Checked = True Then
                Return CodeLanguage.CSharp
            Else
                Return CodeLanguage.VB
            End If
        End Get
    End Property

    ''' <summary>
    ''' The checks run in order, so DEVENV wins if rbtn2003 is checked. With no 1.1 radio checked, a
    ''' visible 2.0 compiler panel means Framework, and DEVENV is the final default.
    ''' </summary>
    Public ReadOnly Property Compiler() As DesignerSettings.WhichCompilerValue
        Get

            If rbtn2003.Checked Then Return DesignerSettings.WhichCompilerValue.DEVENV
            If rbtnVbc.Checked Then Return DesignerSettings.WhichCompilerValue.Framework
            If rbtnCsc.Checked Then Return DesignerSettings.WhichCompilerValue.Framework
            If pnlFramework20Compiler.Visible Then Return DesignerSettings.WhichCompilerValue.Framework
            Return DesignerSettings.WhichCompilerValue.DEVENV
        End Get
    End Property


    ''' <summary>
    ''' Falls back to the stored setting when neither framework radio is checked.
    ''' </summary>
    Public ReadOnly Property FrameworkVersion() As DesignerSettings.WhichFrameworkVersion
        Get
            ' Get the .NET version based on the Radio Buttons

            If rbtn11.Checked Then Return DesignerSettings.WhichFrameworkVersion.v1_1
            If rbtn20.Checked Then Return DesignerSettings.WhichFrameworkVersion.v2_0

            ' Default value.
            Return DesignerApplicationSettings.Current.FrameworkVersion

        End Get
    End Property

    ''' <summary>
    ''' Only the stored-procedure radio decides this. Anything else means inline SQL.
    ''' </summary>
    Public ReadOnly Property GenerateStoredProcedures() As Boolean
        Get
            If rbtnStoredProcedures.Checked Then Return True
            Return False
        End Get
    End Property

    Public ReadOnly Property MultiLingual() As Boolean
        Get
            ' More than one selected language counts as multilingual. Exactly one, or none chosen, does not.
            If SelectedLanguages IsNot Nothing AndAlso SelectedLanguages.Count > 1 Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns the culture value (for example "en-US") of the selected formatting item, not its
    ''' display text.
    ''' </summary>
    Public ReadOnly Property Formatting() As String
        Get
            If Not IsVisibleOnce Then Me.OnShowStep(Nothing)
            Dim ty As System.Web.UI.WebControls.ListItem

            ty = CType(cbFormatting.Items(cbFormatting.SelectedIndex), System.Web.UI.WebControls.ListItem)
            If Not ty Is Nothing Then
                Return ty.Value
            End If
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Returns the selected messages culture value. The separator is never left selected after user
    ''' interaction, because the change handler moves past it.
    ''' </summary>
    Public ReadOnly Property Messages() As String
        Get
            If Not IsVisibleOnce Then Me.OnShowStep(Nothing)
            Dim ty As System.Web.UI.WebControls.ListItem

            ty = CType(cbMessages.Items(cbMessages.SelectedIndex), System.Web.UI.WebControls.ListItem)
            If Not ty Is Nothing Then
                Return ty.Value
            End If
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Declared without a type, so callers receive the Boolean boxed as Object.
    ''' </summary>
    Public ReadOnly Property IsRightToLeftLanguage()
        Get
            Return Me.rbRightToLeft.Checked
        End Get
    End Property


    ''' <summary>
    ''' Validates and commits the step. If nothing changed since the last validation (ShouldValidate
    ''' false), it exits early and leaves IsValidated True. Otherwise it checks in this order:
    ''' framework installation, compiler availability, name, folder and namespace (new mode) or
    ''' switch confirmations (edit mode), then cultures and virtual directory. Every abort sets
    ''' e.Cancel, clears IsValidated and resets the cursor.
    ''' </summary>
    Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
        Dim errorList As New ArrayList(10)
        Dim error1 As String = ""
        IsValidated = True
        If Not Me.ShouldValidate Then Exit Sub

        ' If (1) Form is validated when New Application Wizard is active and (2) the app is loaded from a Solution or from a Recent List item, the property pages are not yet
        ' created in the Properties Wizard, so the casting to ApplicationInfo will fail and the exception will not be handled. 
        ' This problem should not arise if application is loaded from the Open Application menu, but in order to avoid any possible  
        ' Visual Basic versus C# code-related errors, defer the validation of the Code Language to within "finally" block. 
        Dim performDeferredCodeLanguageCheck As Boolean = False
        ' Set to True only after the processing thread has started. The Finally block then leaves
        ' the wizard's Enabled state alone.
        Try
            Me.Wizard.Cursor = Cursors.WaitCursor
            Dim wizardApp As AppWizard = CType(Me.Wizard, AppWizard)

            If Not IsVisibleOnce Then Me.OnShowStep(Nothing)

            ' Missing runtimes only produce a confirmation. The user may go on with an application
            ' that cannot be compiled here.
            If FrameworkVersion = DesignerSettings.WhichFrameworkVersion.v2_0 AndAlso Not DesignerUtilities.IsNet20Installed() Then
                If Not DesignerUtilities2.ConfirmAction(Main.MainForm.Instance, _
                                                      ".NET Framework 2.0 Not Installed", _
                                                      "You will not be able to compile and run the application because the .NET Framework 2.0 is not installed.  Would you like to continue?") Then
                    ' Didn't like not being able to run it so they canceled
                    e.Cancel = True
                    CType(Me.Wizard, AppWizard).Cursor = Cursors.Default
                    IsValidated = False
                    Return
                End If
            ElseIf FrameworkVersion = DesignerSettings.WhichFrameworkVersion.v1_1 Then
                If Not DesignerUtilities.IsNet11Installed() Then
                    If Not DesignerUtilities2.ConfirmAction(Main.MainForm.Instance, _
                                                       ".NET Framework 1.1 Not Installed", _
                                                       "You will not be able to compile and run the application because the .NET Framework 1.1 is not installed.  Would you like to continue?") Then
                        e.Cancel = True
                        CType(Me.Wizard, AppWizard).Cursor = Cursors.Default
                        IsValidated = False
                        Return
                    End If
                End If
            End If

            ' Applies only to 1.1 with the DEVENV compiler. Yes switches to the framework compiler
            ' radio matching the language, No keeps DEVENV, and Cancel aborts the step.
            If FrameworkVersion = DesignerSettings.WhichFrameworkVersion.v1_1 AndAlso Compiler = DesignerSettings.WhichCompilerValue.DEVENV AndAlso Not CommonUtils.IsVS2003Installed Then
                Select Case MessageBox.Show(Main.MainForm.Instance, "Visual Studio 2003 is not installed on this system and cannot be used to compile your application. Would you like to use the .NET Framework compiler instead?", "Visual Studio Not Installed", MessageBoxButtons.YesNoCancel)
                    Case DialogResult.Cancel
                        e.Cancel = True
                        CType(Me.Wizard, AppWizard).Cursor = Cursors.Default
                        IsValidated = False
                        Return
                    Case DialogResult.Yes
                        If AppCodeLang = CodeLanguage.CSharp Then
                            rbtnCsc.Checked = True
                        ElseIf AppCodeLang = CodeLanguage.VB Then
                            rbtnVbc.Checked = True
                        End If
                End Select
            End If

            ' New-application checks. Each failure is collected, so all problems are reported
            ' together at the end.
            If Not IsEditMode Then
                error1 = AppWizardUtils.ValidateAppName(txtAppName.Text)
                If error1 <> "" Then errorList.Add(error1)
                error1 = AppWizardUtils.ValidateDirectory(txtAppDirectory.Text, False)
                If error1 <> "" Then
                    errorList.Add(error1)
                    ' Only the folder of a valid name is offered for overwriting: with an empty name
                    ' the folder is its parent (e.g. the default folder itself).
                ElseIf errorList.Count = 0 AndAlso Directory.Exists(txtAppDirectory.Text) AndAlso Directory.GetDirectories(txtAppDirectory.Text).Length > 0 Then
                    error1 = DirectoryName + " already exists.  Do you wish to overwrite the contents of this folder?"

                    ' A folder that already holds a designer application is refused outright and
                    ' never offered for overwriting.
                    If AppWizardUtils.IsDesignerApp(txtAppDirectory.Text, AppName) Then
                        errorList.Add("The application folder " & txtAppDirectory.Text & " contains an GalvaVik Designer application.  Open the application to edit it or choose a different folder to create a new application.")
                    Else
                        ' If the user confirms, the whole folder is deleted recursively. A failed
                        ' delete becomes a reported error instead of an exception.
                        If Not DesignerUtilities2.ConfirmAction(Wizard.Parent, "Application Wizard", error1) Then
                            errorList.Add(error1)
                            IsValidated = False
                            e.Cancel = True
                            CType(Me.Wizard, AppWizard).Cursor = Cursors.Default
                            Return
                        Else
                            Try
                                Directory.Delete(txtAppDirectory.Text, True)
                            Catch ex As Exception
                                errorList.Add("Failed to overwrite the folder " & txtAppDirectory.Text)
                            End Try
                        End If
                    End If
                End If
                error1 = AppWizardUtils.ValidateNameSpace(txtAppNamespace.Text)
                If error1 <> "" Then errorList.Add(error1)
            Else
                ' Edit mode: a language switch and a framework switch are refused when both are
                ' requested together. One at a time is allowed.
                If AppCodeLang <> DesignerApplicationSettings.Current.CodeLanguage AndAlso FrameworkVersion <> DesignerApplicationSettings.Current.FrameworkVersion Then
                    DesignerUtilities2.ShowMessage(Me.Wizard.Parent, "Application Wizard", "The application code language and the application framework version cannot be changed at the same time.  Please change only one.")
                    IsValidated = False
                    e.Cancel = True
                    wizardApp.Cursor = Cursors.Default
                    Return
                End If

                If AppCodeLang <> DesignerApplicationSettings.Current.CodeLanguage Then
                    Dim dlgMsg As String
                    Dim oldCodeLanguage, newCodeLanguage As String
                    Dim cancelSwitch As Boolean

                    ' prepare dialog message about the code language change
                    oldCodeLanguage = "C#"
                    If DesignerApplicationSettings.Current.CodeLanguage = CodeLanguage.VB Then oldCodeLanguage = "Visual Basic.NET"
                    newCodeLanguage = "C#"
                    If AppCodeLang = CodeLanguage.VB Then newCodeLanguage = "Visual Basic.NET"

                    ' Version comparison: for example, an application first created with 1.5.0 is
                    ' below 2.0.0 and gets the stronger warning when moving to C#.
                    If AppCodeLang = CodeLanguage.CSharp AndAlso New Version(2, 0, 0) > AppInfoSettings.GetApplicationSettings.OriginalVersion Then
                        dlgMsg = "Are you sure you want to switch your application's code language from " & oldCodeLanguage & " to " & newCodeLanguage & "? All " & oldCodeLanguage & "-specific files will be deleted from your application and replaced with their " & newCodeLanguage & " equivalents. Any code customizations you have made in ""safe"" files will be deleted." & vbCrLf & vbCrLf _
                        & "Also, applications originally created with older versions (pre-2.0) of GalvaVik Designer often require extensive manual changes to make their page layout files C#-compatible. For additional information, see ""GalvaVik Designer 2.0 Migration Guide.doc"" installed with GalvaVik Designer." & vbCrLf & vbCrLf & _
                           "Since this application was originally created with GalvaVik Designer version " & AppInfoSettings.GetApplicationSettings.OriginalVersion.ToString(3) & ", GalvaVik recommends this application not be converted to C#. However, should you choose to proceed, GalvaVik recommends you first make a backup copy of your application directory." & vbCrLf & vbCrLf & _
                           "Are you sure you want to proceed?"
                    Else
                        dlgMsg = "Are you sure you want to switch your application's code language from " & oldCodeLanguage & " to " & newCodeLanguage & "? All " & oldCodeLanguage & "-specific files will be deleted from your application and replaced with their " & newCodeLanguage & " equivalents. Any code customizations you have made in ""safe"" files will be deleted." & vbCrLf & vbCrLf & "You may wish to make a backup copy of your application folder before proceeding. " & vbCrLf & vbCrLf & "Are you sure you want to proceed?"
                    End If

                    ' ask for confirmation
                    cancelSwitch = False
                    If Not DesignerUtilities2.ConfirmAction(Me.Wizard.Parent, _
                                "Confirm Language Switch", dlgMsg) Then
                        cancelSwitch = True
                    End If

                    ' Confirmation is required. Declining cancels the whole step, not just the
                    ' language change.
                    If cancelSwitch Then
                        e.Cancel = True
                        IsValidated = False
                        CType(Me.Wizard, AppWizard).Cursor = Cursors.Default
                        Return
                    Else
                        AppSwitchHappened = True
                        GalvaVik.Designer.GoldParser.GoldAPI2.Reset()
                    End If
                End If

                ' Because rbtn11 is disabled for 2.0 applications in edit mode, the only framework
                ' change reachable here is 1.1 to 2.0, which the message calls irreversible.
                If FrameworkVersion <> DesignerApplicationSettings.Current.FrameworkVersion Then
                    Dim dlgMsg As String
                    dlgMsg = "Are you sure you want to switch to .NET Framework 2.0?  Once confirmed, you will not be able to switch back to an earlier version of the .NET Framework.  You may wish to make a backup copy of your application before proceeding. " & vbCrLf & vbCrLf _
                             & "Migration from .NET1.1 to 2.0 will remove all code-behind files and force a rebuild to generate new ASPX and code-behind files. This is because there is a change in the underlying structure of the application between the two frameworks. " & vbCrLf & vbCrLf _
                             & "If your application uses any third-party controls, please ensure that any DLL files in the BIN folder are compatible with .NET Framework 2.0.  Manual adjustments to your HTML layout page files may also be required. " & vbCrLf & vbCrLf & "Are you sure you want to proceed?"

                    If Not DesignerUtilities2.ConfirmAction(Me.Wizard.Parent, _
                                "Confirm .NET Framework Version Switch", dlgMsg) Then
                        e.Cancel = True
                        IsValidated = False
                        CType(Me.Wizard, AppWizard).Cursor = Cursors.Default
                        Return
                    Else
                        AppSwitchHappened = True
                        ShouldReopenApplication = True
                    End If

                End If

                ' The direction the existing theme uses is compared with the radios. Any mismatch
                ' marks a direction switch, which forces all files to be regenerated.
                If AppWizardUtils.IsAppThemeRightToLeft(tbxAppDirectoryVal.Text) Then
                    If Not rbRightToLeft.Checked Then
                        _switchingLanguageDirection = True
                    End If
                Else
                    If Not rbLeftToRight.Checked Then
                        _switchingLanguageDirection = True
                    End If
                End If

                If _switchingLanguageDirection Then
                    ' In this case, delete the styles directory and regenerate
                    ' all files including the CSS file. That way we will get a RTL appropriate
                    ' CSS file.
                    DesignerApplicationSettings.Current.RegenerateFilesOlderThan = Date.MaxValue
                End If
            End If

            ' These checks run in both modes.
            error1 = AppWizardUtils.ValidateCultureFormatting(Formatting)
            If error1 <> "" Then errorList.Add(error1)
            error1 = AppWizardUtils.ValidateCultureMessages(Messages)
            If error1 <> "" Then errorList.Add(error1)
            error1 = AppWizardUtils.ValidateVirtualDirectory(txtAppVirtualDirectory.Text)
            If error1 <> "" Then errorList.Add(error1)

            ' All collected errors are shown in one list. Nothing is started.
            If errorList.Count > 0 Then
                DesignerUtilities2.ShowErrorList(Wizard.Parent, "Application Wizard", errorList)
                CType(Me.Wizard, AppWizard).Cursor = Cursors.Default
                IsValidated = False
                e.Cancel = True
                Return
            Else
                TracingUtils.LogTracingMessage("Application Wizard:" + Me.Name + ": Code Language = " + AppCodeLang.ToString(), False)
                TracingUtils.LogTracingMessage("Application Wizard:" + Me.Name + ": Started Processing Thread", False)
                ' The application work runs on AppInfoThread. e.Cancel is set on this success path
                ' too, so the wizard does not advance from this call itself.
                Dim infoThread As New AppInfoThread(wizardApp, Me)
                infoThread.Start()

                performDeferredCodeLanguageCheck = True

                e.Cancel = True
            End If
        Catch ex As Exception
            ' Any exception cancels the step and re-enables the wizard so the user can correct the
            ' input.
            DesignerUtilities2.ShowMessage(Me.Wizard.Parent, "Application Wizard", "There was an error creating the application. The error was " & ex.Message)
            IsValidated = False
            e.Cancel = True
            CType(Me.Wizard, AppWizard).Enabled = True
            CType(Me.Wizard, AppWizard).Cursor = Cursors.Default
        Finally
            If Not performDeferredCodeLanguageCheck Then
                CType(Me.Wizard, AppWizard).Enabled = True
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Runs after successful processing. For new applications it opens the created folder, then
    ''' moves the step into edit mode and reloads it from the opened application.
    ''' </summary>
    Protected Overrides Sub SuccessfulProcessingCleanup()
        Dim wizardApp As AppWizard = CType(Me.Wizard, AppWizard)

        If wizardApp.Mode = AppWizard.EditMode.NewApplication Then
            AppSwitchHappened = False
            ShouldReopenApplication = False
            FileMenuHandler.OpenApplication(wizardApp.DirectoryName, False, False, False, False)
        End If

        ' Once an application is on 2.0 it cannot return to 1.1, matching the rule in
        ' InitializeUIFields.
        If Me.FrameworkVersion = DesignerSettings.WhichFrameworkVersion.v2_0 Then
            rbtn11.Enabled = False
        End If

        ' Application menus are refreshed once per framework change, and the flag is cleared so
        ' later runs do not repeat it.
        If FrameworkChanged Then
            ContextManager.SetOpenApplicationMenus()
            FrameworkChanged = False
        End If

        If wizardApp.Mode = AppWizard.EditMode.NewApplication Then
            'This just changes the mode of the wizard
            IsVisibleOnce = False
            IsEditMode = True ' because we called app menu reopen application
            ' Set the wizard page to in edit mode
            wizardApp.Mode = AppWizard.EditMode.EditAppliction
            Me.OnShowStep(Nothing)

        End If

        ' A confirmed language or framework switch in edit mode, or a direction switch, broadcasts
        ' Changed, Renamed and Deleted for all entities. Both flags are cleared first, so the
        ' broadcast happens once.
        If (AppSwitchHappened AndAlso wizardApp.Mode = AppWizard.EditMode.EditAppliction) _
        OrElse _switchingLanguageDirection Then
            If AppSwitchHappened Then AppSwitchHappened = False
            _switchingLanguageDirection = False
            ' Raise event for all entities that their source has changed
            RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.All, EntityChangeEventArgs.EntityAction.Changed, "", False)
            RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.All, EntityChangeEventArgs.EntityAction.Renamed, "", False)
            RaiseEntityChangeEvent(EntityChangeEventArgs.EntityType.All, EntityChangeEventArgs.EntityAction.Deleted, "", False)
        End If


        ' Request from an internal configuration file that all aspx pages get 
        ' regenerated during "GenerateAll"
        If CType(SessionState.Item("CULTURE_SETTINGS_CHANGED"), Boolean) Then
            DesignerApplicationSettings.Current.RegenerateAll = True
            SessionState.Remove("CULTURE_SETTINGS_CHANGED")

            ' Broadcast to update globalization linechart so the newly added language
            ' is automatically in use
            RaiseEntityChangeEvent( _
                EntityChangeEventArgs.EntityType.Culture, _
                EntityChangeEventArgs.EntityAction.Changed, "", False)
        End If
    End Sub

    ''' <summary>
    ''' Passes the processing result straight to the base class.
    ''' </summary>
    Protected Friend Overrides Sub HandleProcessingDone(ByVal success As Boolean, ByVal errors As ArrayList)
        MyBase.HandleProcessingDone(success, errors)
    End Sub

    ''' <summary>
    ''' Namespace and virtual directory mirror the name, and the folder's last segment is replaced.
    ''' For example, "C:\Apps\Old" with name "New" gives "C:\Apps\New". With no separator, or one
    ''' only at index 0, the default directory is used as the parent.
    ''' </summary>
    Private Sub txtAppName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAppName.TextChanged
        Me.txtAppNamespace.Text = Me.txtAppName.Text

        Dim i As Integer = txtAppDirectory.Text.LastIndexOfAny("\")
        If i < 0 Then i = txtAppDirectory.Text.LastIndexOfAny("/")
        If i > 0 Then
            txtAppDirectory.Text = txtAppDirectory.Text.Substring(0, i + 1) + txtAppName.Text
        Else : txtAppDirectory.Text = DesignerSettings.Current.Defaultdirectory + IO.Path.DirectorySeparatorChar + txtAppName.Text
        End If
        txtAppVirtualDirectory.Text = txtAppName.Text
    End Sub

    ''' <summary>
    ''' Case-sensitive prefix test on lower-case codes. For example, "ar" and "ar-SA" are
    ''' right-to-left, while "AR" or "en-US" are not. Callers pass either a two-letter code or a
    ''' full culture value.
    ''' </summary>
    Private Function IsLanguageRTL(ByVal language As String) As Boolean
        If language.StartsWith("ar") OrElse _
            language.StartsWith("di") OrElse _
            language.StartsWith("fa") OrElse _
            language.StartsWith("he") OrElse _
            language.StartsWith("pa") OrElse _
            language.StartsWith("sy") OrElse _
            language.StartsWith("ur") Then Return True
        Return False
    End Function

    Private Sub cbFormatting_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbFormatting.SelectedIndexChanged
        If _initializing Then Exit Sub

        ' Any user change of formatting requires validation again.
        Me.ShouldValidate = True
    End Sub

    ' argh... there is an extra line to "skip" in the message list, which we
    ' mark with a hard coded line of dashes. Unfortunately they change
    ' index positions depending on what other parts of the designer might or 
    ' might not have been run, so we do this the extra hard way.
    Private Sub cbMessages_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbMessages.SelectedIndexChanged
        ' The separator item is skipped by moving to the next index. That move raises this handler
        ' again for the new item, which does the author and direction update, so this call exits
        ' at once.
        Dim value As String
        If Not _initializing Then
            Me.ShouldValidate = True

            Dim uiValue As String = ""
            If cbMessages.SelectedIndex >= 0 Then
                uiValue = cbMessages.Items(cbMessages.SelectedIndex).Value
                If uiValue = "--------------------------------------------------------------------" Then
                    Me.cbMessages.SelectedIndex += 1
                    Exit Sub
                End If
                _previousUICulture = uiValue
            End If
        End If

        ' This part runs even while _initializing is set, so the author text and direction follow
        ' the selection made during population.
        value = ""
        If Not IsNothing(cbMessages.SelectedItem) Then
            value = cbMessages.SelectedItem.value
        End If
        UpdateAuthorInformation(value)
        Me.rbRightToLeft.Checked = IsLanguageRTL(value)
        Me.rbLeftToRight.Checked = Not Me.rbRightToLeft.Checked

    End Sub


    ''' <summary>
    ''' Shows a warning and returns False when the chosen folder does not exist.
    ''' </summary>
    Shared Function ValidateTargetFolder(ByVal rootFolder As String, ByVal targetFolder As String) As Boolean
        If Not Directory.Exists(targetFolder) Then
            MessageBox.Show("The folder you selected does not exist.  Please select an existing folder under the application folder " & rootFolder & ".", "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Opens a folder browser starting at rootDir. If that folder does not exist, its last
    ''' backslash segment is dropped first, for example "C:\Apps\NewApp" becomes "C:\Apps". Returns
    ''' Nothing when the dialog is cancelled.
    ''' </summary>
    Shared Function GetTargetFolder(ByVal rootDir As String, ByVal instructions As String) As String
        Dim BrowseForFolder As New System.Windows.Forms.FolderBrowserDialog

        BrowseForFolder.ShowNewFolderButton = True
        If Not Directory.Exists(rootDir) Then
            Dim i As Integer = rootDir.LastIndexOf("\")
            If i >= 0 Then rootDir = rootDir.Substring(0, i)
        End If
        BrowseForFolder.SelectedPath = rootDir
        BrowseForFolder.Description = instructions
        If BrowseForFolder.ShowDialog = DialogResult.OK Then
            Return BrowseForFolder.SelectedPath
        End If
        Return Nothing
    End Function

    Private Sub btnBrowseFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseFolder.Click
        Dim answer As String = ""
        Dim initialDirectory As String = txtAppDirectory.Text
        ' Keeps asking until the user cancels or picks a folder that exists.
        While True
            answer = GetTargetFolder(initialDirectory, "Please select a folder for your application.")
            If IsNothing(answer) Then 'the user cancelled out of the dialog
                Exit Sub
            ElseIf ValidateTargetFolder(initialDirectory, answer) Then
                ' The trailing separator lets txtAppName_TextChanged append the name. For example,
                ' "D:\Work" becomes "D:\Work\App" for the name "App".
                txtAppDirectory.Text = answer + IO.Path.DirectorySeparatorChar
                txtAppDirectory.Select()
                txtAppDirectory.Focus()
                Exit Sub
            End If
        End While
    End Sub

    Private Sub txtAppVirtualDirectory_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAppVirtualDirectory.TextChanged
        Me.ShouldValidate = True
    End Sub

    ''' <summary>
    ''' Under 1.1 the C# compiler radio takes over the VB compiler radio's checked state before that
    ''' one is cleared, so a framework compiler choice carries over to the new language. Under 2.0
    ''' both radios stay hidden.
    ''' </summary>
    Private Sub rbtnCSharp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnCSharp.CheckedChanged
        If rbtnCSharp.Checked = True Then
            If rbtn11.Checked Then
                rbtnCsc.Checked = rbtnVbc.Checked
                rbtnCsc.Visible = True
            Else ' version 2.0
                rbtnCsc.Visible = False
            End If
            rbtnVbc.Visible = False
            rbtnVbc.Checked = False
        End If
        Me.ShouldValidate = True
    End Sub

    ''' <summary>
    ''' Mirror of the C# handler: vbc inherits csc's checked state under 1.1, and csc is then hidden
    ''' and cleared.
    ''' </summary>
    Private Sub rbtnVisualBasic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnVisualBasic.CheckedChanged
        If rbtnVisualBasic.Checked = True Then
            If rbtn11.Checked Then
                rbtnVbc.Checked = rbtnCsc.Checked
                rbtnVbc.Visible = True
            Else ' version 2.0
                rbtnVbc.Visible = False
            End If
            rbtnCsc.Visible = False
            rbtnCsc.Checked = False
        End If
        Me.ShouldValidate = True
    End Sub

    Private Sub rbRightToLeft_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbRightToLeft.CheckedChanged
        Me.ShouldValidate = True
    End Sub

    Private Sub rbLeftToRight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLeftToRight.CheckedChanged
        Me.ShouldValidate = True
    End Sub


    ''' <summary>
    ''' Only build-option changes raised by other senders cause this step to reload its fields.
    ''' </summary>
    Protected Overrides Function ShouldEntityChangeForceReinitalize(ByVal sender As Object, ByVal e As EntityChangeEventArgs) As Boolean
        'Return false to not reinitialize when an entity changes
        If sender Is Me Then Return False  'no need to reinitialize step you're on

        Select Case e.Type
            Case EntityChangeEventArgs.EntityType.BuildOptions
                Return True
            Case Else
                Return False
        End Select
    End Function

    Private Sub rbtnVS2003_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.ShouldValidate = True
    End Sub

    Private Sub rbtnVS2002_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.ShouldValidate = True
    End Sub

    ''' <summary>
    ''' Checking either framework compiler radio records that choice for rbtn11_CheckedChanged.
    ''' </summary>
    Private Sub rbtnCsc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnCsc.CheckedChanged
        If rbtnCsc.Checked Then
            PreviousCheckedValueOfInternalCompiler = True
        End If
        Me.ShouldValidate = True
    End Sub

    Private Sub rbtnVbc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnVbc.CheckedChanged
        If rbtnVbc.Checked Then
            PreviousCheckedValueOfInternalCompiler = True
        End If
        Me.ShouldValidate = True
    End Sub

    ''' <summary>
    ''' Any change of Checked on either framework button sets FrameworkChanged, including the
    ''' changes InitializeUIFields makes. SuccessfulProcessingCleanup clears it after refreshing the
    ''' menus.
    ''' </summary>
    Private Sub rbtn20_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn20.CheckedChanged
        If rbtn20.Checked Then
            rbtnCsc.Visible = False
            rbtnVbc.Visible = False
            rbtn2003.Visible = False
            pnlFramework20Compiler.Visible = True
        End If
        Me.ShouldValidate = True
        FrameworkChanged = True
    End Sub
    ''' <summary>
    ''' Back on 1.1, the compiler radio for the current language is shown again. The framework
    ''' compiler is rechecked if it was the last choice, otherwise DEVENV is.
    ''' </summary>
    Private Sub rbtn11_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn11.CheckedChanged
        If rbtn11.Checked Then
            rbtn2003.Visible = True
            pnlFramework20Compiler.Visible = False

            If rbtnVisualBasic.Checked Then
                rbtnVbc.Visible = True
                If PreviousCheckedValueOfInternalCompiler Then
                    rbtnVbc.Checked = True
                Else
                    rbtn2003.Checked = True
                End If
            Else

                rbtnCsc.Visible = True
                If PreviousCheckedValueOfInternalCompiler Then
                    rbtnCsc.Checked = True
                Else
                    rbtn2003.Checked = True
                End If

            End If
        End If
        FrameworkChanged = True

        Me.ShouldValidate = True
    End Sub
    ''' <summary>
    ''' Without the license the choice reverts to inline, and the return skips validation. In edit
    ''' mode, switching from a stored inline setting to stored procedures requests full
    ''' regeneration, and switching back to the stored choice cancels that request.
    ''' </summary>
    Private Sub rbtnStoredProcedures_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnStoredProcedures.CheckedChanged
        If Not LicenseManager.IsFeatureEnabled(LicenseManager.Features.StoredProcedure) AndAlso Me.rbtnStoredProcedures.Checked Then
            Dim msg As String = LicenseManager.FeatureMessage(LicenseManager.Features.StoredProcedure)
            MessageBox.Show(msg, "Enhanced Capability", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.rbtnInline.Checked = True
            Return
        End If
        Me.ShouldValidate = True
        If IsEditMode Then
            If Not DesignerApplicationSettings.Current.GenerateStoredProcedures Then
                DesignerApplicationSettings.Current.RegenerateAll = True
            Else
                DesignerApplicationSettings.Current.RegenerateAll = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records the DEVENV choice. Unlike the other compiler handlers, it does not set
    ''' ShouldValidate.
    ''' </summary>
    Private Sub rbtn2003_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn2003.CheckedChanged
        If rbtn2003.Checked Then
            PreviousCheckedValueOfInternalCompiler = False
        End If
    End Sub
    ''' <summary>
    ''' Mirror of the stored-procedure handler, active only after initialization. Regeneration is
    ''' requested only when inline differs from the stored setting.
    ''' </summary>
    Private Sub rbtnInline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnInline.CheckedChanged
        If IsInitialized Then
            Me.ShouldValidate = True
            If IsEditMode Then
                If Not DesignerApplicationSettings.Current.GenerateStoredProcedures Then
                    DesignerApplicationSettings.Current.RegenerateAll = False
                Else
                    DesignerApplicationSettings.Current.RegenerateAll = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The license notice is only informational, and the dialog still opens. The current messages
    ''' culture is made part of SelectedLanguages first: it starts an empty list, is appended when
    ''' several languages are already chosen, and replaces a single different one. For example,
    ''' ["de"] with messages "fr" becomes ["fr"].
    ''' </summary>
    Private Sub btnLangSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLangSelect.Click
        If Not LicenseManager.IsFeatureEnabled(LicenseManager.Features.MultiLingual) Then
            Dim msg As String = LicenseManager.FeatureMessage(LicenseManager.Features.MultiLingual)
            MessageBox.Show(msg, "Enhanced Capability", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Dim uiCulture As String
        Dim li As System.Web.UI.WebControls.ListItem
        li = CType(cbMessages.Items(cbMessages.SelectedIndex), System.Web.UI.WebControls.ListItem)
        If Not li Is Nothing Then uiCulture = li.Value

        Dim resxFile As ResourceObj
        resxFile = New ResourceObj(uiCulture, False)

        If SelectedLanguages Is Nothing OrElse SelectedLanguages.Count = 0 Then
            SelectedLanguages = New ArrayList
            SelectedLanguages.Add(resxFile)
        End If
        Dim ry As ResourceObj
        If SelectedLanguages.Count > 1 Then
            Dim match As Boolean = False
            For Each ry In SelectedLanguages
                If ry.Culture.Name = resxFile.Culture.Name Then match = True
            Next
            If Not match Then
                SelectedLanguages.Add(resxFile)
            End If
        Else
            For Each ry In SelectedLanguages
                If ry.Culture.Name <> resxFile.Culture.Name Then
                    SelectedLanguages = New ArrayList
                    SelectedLanguages.Add(resxFile)
                End If
            Next
        End If


        Dim selectLangDialog As SelectLanguageDlg
        selectLangDialog = New SelectLanguageDlg(SelectedLanguages, resxFile)
        ' On OK the dialog's list replaces the selection, and ResxManager's copy is cleared, so
        ' OnShowStep no longer falls back to it while this list is non-empty.
        If selectLangDialog.ShowDialog() = DialogResult.OK Then
            SelectedLanguages = selectLangDialog.GetSelectedLanguages
            ResxManager.Instance.SelectedLanguages = Nothing
            Me.ShouldValidate = True
        End If
        selectLangDialog.Dispose()

    End Sub

    Private Sub btnVideo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVideo.Click
        ' Opens the internationalization help video.
        HelpLauncher.OpenVideos("Video:Internationalization")
    End Sub
End Class
End Namespace
