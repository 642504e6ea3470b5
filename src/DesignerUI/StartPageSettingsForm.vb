' Settings dialog whose combo boxes choose the start, error, forbidden and sign-in pages. The
' constructor wires its handlers in code, the first Activated event runs RefreshCleanup once
' behind a wait cursor, and SetSelectedIndex picks combo entries by their text.
Imports BaseClasses.Configuration

Namespace DesignerUI
Partial Friend Class StartPageSettingsForm
#Region "Form startup and cleanup procedures"
    Friend Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Handlers are attached here rather than with Handles. The sign-in combo gets two
        ' TextChanged handlers, which run in the order they were added.
        AddHandler KeyDown, AddressOf StartPageSettingsForm_KeyDown
        AddHandler FormClosed, AddressOf StartPageSettingsForm_FormClosed
        AddHandler Load, AddressOf StartPageSettingsForm_Load
        AddHandler _startPageComboBox.TextChanged, AddressOf StartPageComboBox_TextChanged
        AddHandler _errorPageComboBox.TextChanged, AddressOf ErrorPageComboBox_TextChanged
        AddHandler _forbiddenPageComboBox.TextChanged, AddressOf ForbiddenPageComboBox_TextChanged
        AddHandler _signInPageComboBox.TextChanged, AddressOf SignInPageComboBox_TextChanged
        AddHandler _signInPageComboBox.TextChanged, AddressOf ValidatePages
        AddHandler _okButton.Click, AddressOf OkButton_Click
    End Sub

    Friend _initialized As Boolean = False
    ''' <summary>
    ''' _initialized makes the setup run only on the first activation; DoEvents lets pending
    ''' messages run before the wait cursor goes up.
    ''' </summary>
    Private Sub StartPageSettingsForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If _initialized Then
            Return
        End If
        System.Windows.Forms.Application.DoEvents()
        Dim saveCursor As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        RefreshCleanup()
        Cursor.Current = saveCursor
        _initialized = True
    End Sub
#End Region

#Region "Static data"
    ''' <summary>
    ''' Ten fixed paths. Entry 5 comes from the configured sign-in URL, with "/" turned into "\" to
    ''' match the form of the others.
    ''' </summary>
    Friend Shared Function GetPageFilePaths() As String()
        Dim pagePaths(9) As String
        pagePaths(0) = "Presentation Layer (Pages)\Shared\LargeListSelector.aspx"
        pagePaths(1) = "Presentation Layer (Pages)\Shared\SelectFileToImport.aspx"
        pagePaths(2) = "Presentation Layer (Pages)\Shared\ImportData.aspx"
        pagePaths(3) = "Presentation Layer (Pages)\Shared\ExportFieldValue.aspx"
        pagePaths(4) = "Presentation Layer (Pages)\Shared\DateSelector.aspx"
        pagePaths(5) = ApplicationSettings.Current.SignInPageUrl.Replace("/", "\")
        pagePaths(6) = "Presentation Layer (Pages)\default.aspx"
        pagePaths(7) = "Sign In.html"
        pagePaths(8) = "Sign Out Confirmation.html"
        pagePaths(9) = "Sign Out"
        Return pagePaths
    End Function
#End Region

    Private Sub SetSelectedIndex(ByVal cmb As ComboBox, ByVal key As String)
        ' FindStringExact ignores case. A page named but not found gives the first item; no page
        ' named (or an empty list) gives none, so OK leaves that page unset.
        Dim index As Integer = cmb.FindStringExact(key)
        If index >= 0 Then
            cmb.SelectedIndex = index
        ElseIf cmb.Items.Count >= 1 AndAlso key <> "" Then
            cmb.SelectedIndex = 0
        Else
            cmb.SelectedIndex = -1
        End If
    End Sub


    ''' <summary>
    ''' Opens the ConfigureStartPage help topic for this form.
    ''' </summary>
    Private Sub HelpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        HelpLauncher.ShowHelpTopic(Me, "ConfigureStartPage")
    End Sub
End Class
End Namespace
