' Runs the application options dialog, which edits settings through a property grid and tracks
' whether the general options were changed. The constructor stores the new-application flag and
' the shared settings, builds the form, lists the tab names in display order, sets up the option
' pages, then wires the key, close and load handlers. Each grid change walks up the changed item's
' parents, and HasChanges is set only when a node named "GeneralAppOptions" is found. DisplayNames
' maps internal option keys to display text: ProcessSearchMode looks up the text for a key, and
' GetKeyFromValue finds the key for a given text.
Imports GalvaVik.Designer
Imports BaseClasses.Utils

Namespace DesignerUI
    Friend Class ApplicationOptionsDialog

#Region " Form Varables "

        Friend DefaultValues As PropertyTable
        Friend PropertyValues As PropertyTable = New PropertyTable
        Friend IsNewApp As Boolean
        ''' <summary>
        ''' This field is Shared, so every instance sees the settings passed to the most recently
        ''' constructed dialog; when it is Nothing, ApplyThemeSettings falls back to
        ''' AppInfoSettings.Current.
        ''' </summary>
        Friend Shared AppSettings As AppInfoSettings
        'This is the page tabs that need to exist (also the order here is the order they will be displayed in)
        Friend TabNames As ArrayList = New ArrayList
        Friend DialogOutcome As DialogResult = DialogResult.None
        ''' <summary>
        ''' Backing field for the private AvailableOptions property; being Friend, other code in the
        ''' assembly can also read or replace the array directly.
        ''' </summary>
        Friend AvailableOptionsField() As [Option]
        ''' <summary>
        ''' Backing field for the private SelectedOptions property, open to direct access in the
        ''' same way.
        ''' </summary>
        Friend SelectedOptionsField() As [Option]

#End Region

#Region " Helper Variables for tracking changes to property table "
        ''' <summary>
        ''' Keys are internal option names and values are display text; the table is filled once by
        ''' AddSearchModeToHashtable.
        ''' </summary>
        Friend DisplayNames As Hashtable = New Hashtable
        ''' <summary>
        ''' This is set to True only by the grid change handler, and only for changes under the
        ''' general options node.
        ''' </summary>
        Friend HasChanges As Boolean = False
#End Region

        ''' <summary>
        ''' With no arguments, the dialog is for an existing application and the shared AppSettings
        ''' is cleared to Nothing.
        ''' </summary>
        Friend Sub New(Optional ByVal isNewApplication As Boolean = False, Optional ByVal aiS As AppInfoSettings = Nothing)
            MyBase.New()
            IsNewApp = isNewApplication
            ' This overwrites the shared value even when aiS is Nothing, which also affects any
            ' other open instance.
            AppSettings = aiS

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            TabNames.Add("UniversalPanelOptions")
            TabNames.Add("General")

            ' This runs after InitializeComponent and after TabNames is filled, so the controls
            ' and the tab list already exist when the pages are set up.
            InitAppOptionsPages(isNewApplication)

            AddHandler Me.KeyDown, AddressOf ApplicationOptionsDialog_KeyDown
            AddHandler Me.FormClosed, AddressOf ApplicationOptionsDialog_FormClosed
            AddHandler Me.Load, AddressOf ApplicationOptionsDialog_Load
        End Sub

        Private Property AvailableOptions() As [Option]()
            Get
                Return AvailableOptionsField
            End Get
            Set(ByVal Value As [Option]())
                AvailableOptionsField = Value
            End Set
        End Property

        Private Property SelectedOptions() As [Option]()
            Get
                Return SelectedOptionsField
            End Get
            Set(ByVal Value As [Option]())
                SelectedOptionsField = Value
            End Set
        End Property

#Region "General Page"

        ''' <summary>
        ''' The theme option string comes from the dialog's own settings when present; otherwise it
        ''' comes from the current application settings.
        ''' </summary>
        Private Sub ApplyThemeSettings()

            Dim availableThemes() As ThemeProperties
            If AppSettings Is Nothing Then
                availableThemes = SharedUtils.GetAvailableThemes(AppInfoSettings.Current.GetOptionString("Theme", Nothing, ""))
            Else
                availableThemes = SharedUtils.GetAvailableThemes(AppSettings.GetOptionString("Theme", Nothing, ""))
            End If

            LoadPropertyGrid()
            ' KeyPreview lets the form receive key presses before the focused control, so the
            ' KeyDown handler wired in the constructor sees them.
            Me.KeyPreview = True
        End Sub

#Region " Validation Functions "

        ''' <summary>
        ''' A name is rejected if DesignerContext treats it as either a reserved or a standard
        ''' folder; Or evaluates both checks even when the first is True.
        ''' </summary>
        Private Function IsValidAppName(ByVal value As String) As Boolean
            If DesignerContext.IsReservedFolder(value, False) Or _
                    DesignerContext.IsStandardFolder(value, False) Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Nothing or an empty string counts as valid. The four reserved page names are compared
        ''' after invariant upper-casing, so "temp" and "TEMP" both return False.
        ''' </summary>
        Private Function IsValidRecordPageLocatoin(ByVal value As String) As Boolean
            If IsNothing(value) OrElse value = "" Then
                Return True
            End If

            'Is that a reserved page name?
            If StringUtils.InvariantUCase(value).Equals(StringUtils.InvariantUCase("Shared")) OrElse _
                    StringUtils.InvariantUCase(value).Equals(StringUtils.InvariantUCase("Header and Footer")) OrElse _
                        StringUtils.InvariantUCase(value).Equals(StringUtils.InvariantUCase("Temp")) OrElse _
                            StringUtils.InvariantUCase(value).Equals(StringUtils.InvariantUCase("Menu Panels")) Then
                Return False
            End If

            Return True
        End Function

#End Region

        Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click

            HelpLauncher.ShowHelpTopic(Me, "ApplicationWizardOptions")

        End Sub

        ''' <summary>
        ''' Only the exact, case-sensitive "CSharp" maps to C#; any other string gives Visual Basic
        ''' .NET, and a Nothing value throws.
        ''' </summary>
        Private Function FormatLanguage(ByVal value As String) As String
            If value.Equals("CSharp") Then
                Return "C#"
            Else
                Return "Visual Basic .NET"
            End If
        End Function

        ''' <summary>
        ''' Only the exact "v2_0" maps to 2.0; every other string is reported as 3.5.
        ''' </summary>
        Private Function FormatVersion(ByVal value As String) As String
            If value.Equals("v2_0") Then
                Return ".NET Framework 2.0"
            Else
                Return ".NET Framework 3.5"
            End If
        End Function

#Region "Format Functions"
        'Format all boolean options as BoolEnum instead.
        ''' <summary>
        ''' Convert the boolen to BoolEnum
        ''' </summary>
        ''' <param name="value"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function FormatBoolEnum(ByVal value As Boolean) As BoolEnum
            If value Then
                Return BoolEnum.True
            Else
                Return BoolEnum.False
            End If
        End Function
        ''' <summary>
        ''' Convert the BoolEnum to boolean
        ''' </summary>
        ''' <param name="value"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function FormatBoolEnum(ByVal value As BoolEnum) As Boolean
            ' Any value other than BoolEnum.True, including an undefined one, converts to False.
            If value = BoolEnum.True Then
                Return True
            Else
                Return False
            End If
        End Function

#End Region

        ''' <summary>
        ''' This is a reverse lookup that scans every entry and compares display text
        ''' case-insensitively. For example, "label on top" returns "LabelOnTop", while unknown text
        ''' such as "Foo" is returned unchanged.
        ''' </summary>
        Private Function GetKeyFromValue(ByVal value As String) As String

            Dim e As IDictionaryEnumerator = DisplayNames.GetEnumerator()
            While e.MoveNext()
                If String.Compare(CStr(e.Value), value, True) = 0 Then
                    Return e.Key.ToString()
                End If
            End While

            Return value

        End Function

        Private Sub AddSearchModeToHashtable()
            ' The count check keeps repeated calls from calling Add again, since Hashtable.Add
            ' throws on a duplicate key.
            If DisplayNames.Count = 0 Then
                DisplayNames.Add("ShowRecordPage", "Show Record Page")
                DisplayNames.Add("EditRecordPage", "Edit Record Page")
                DisplayNames.Add("DefaultToTheme", "Design Theme Default")
                DisplayNames.Add("AboveTable", "Above Table")
                DisplayNames.Add("AboveColumn", "Above Column")
                DisplayNames.Add("LabelOnSide", "Label on Side")
                DisplayNames.Add("LabelOnTop", "Label on Top")
                DisplayNames.Add("WordsStartingWithSearchString", "Words starting with search string")
                DisplayNames.Add("AnywhereInString", "Any text containing search string")
                DisplayNames.Add("AtBeginningOfMatchedString", "At beginning of matched string")
                DisplayNames.Add("InMiddleOfMatchedString", "In middle of matched string")
                DisplayNames.Add("AtEndOfMatchedString", "At end of matched string")
            End If
        End Sub

        ''' <summary>
        ''' The Hashtable indexer yields Nothing for a missing key, so "AboveTable" becomes "Above
        ''' Table" and an unknown key is returned as given.
        ''' </summary>
        Private Function ProcessSearchMode(ByVal value As String) As String
            If IsNothing(DisplayNames(value)) Then
                Return value
            Else
                Return CStr(DisplayNames(value))
            End If
        End Function

        ''' <summary>
        ''' This method looks at changes to the property grid that affect whether there are unsaved changes. 
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub ApplicationOptionsDialog_PropertyValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles gridControl.PropertyValueChanged
            If GridItemUtil(e.ChangedItem) Then
                HasChanges = True
            End If
        End Sub

        ''' <summary>
        ''' This method processes a grid change and determines whether it belongs to 
        ''' the general application options. 
        ''' </summary>
        ''' <param name="gridItemNode"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GridItemUtil(ByVal gridItemNode As System.Windows.Forms.GridItem) As Boolean

            ' The name check is case-sensitive. The recursion climbs through Parent until it
            ' reaches a match or a node without a descriptor; at the root, Parent is Nothing, so
            ' it returns False.
            If Not IsNothing(gridItemNode) AndAlso Not IsNothing(gridItemNode.PropertyDescriptor) AndAlso _
                        Not IsNothing(gridItemNode.PropertyDescriptor.Name) Then
                If gridItemNode.PropertyDescriptor.Name = "GeneralAppOptions" Then
                    Return True
                Else
                    Return GridItemUtil(gridItemNode.Parent)
                End If
            Else
                Return False
            End If

        End Function
#End Region

    End Class
End Namespace
