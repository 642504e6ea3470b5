' Three partial wizard steps back a role-based security setup screen. PagesSecurityStep holds
' search and pattern state, keeps non-digit keys out of the quantity box, tests whether an
' application path is a configured site root, and turns permission types into labels.
' SecuritySummaryStep only builds its designer components. SecurityModeStep shows the user store
' and role store kept in Web.config through WebConfigEditor. UpdateUserStoreType checks the stored
' choices with IsLoading raised, so they are not counted as edits; a later user click sets
' HasChanges. ApplySecuritySelections, called first by SaveSettings, writes the choices back and
' clears that flag.
Imports BaseClasses
Imports GalvaVik.Designer

Namespace DesignerUI

Partial Public Class PagesSecurityStep
	Inherits TSWizards.BaseStep

	''' <summary>
	''' Returns MaxResultsValue, which starts at 100.
	''' </summary>
	Friend ReadOnly Property Qty() As Integer
		Get
			Return MaxResultsValue
		End Get
	End Property

	''' <summary>
	''' Returns PatternValue, which starts as "*", the same text as both wildcard constants.
	''' </summary>
	Friend ReadOnly Property Pattern() As String
		Get
			Return PatternValue
		End Get
	End Property

	Friend Property SearchText() As String
		Get
			Return SearchTextValue
		End Get
		Set(ByVal Value As String)
			SearchTextValue = Value
		End Set
	End Property

	Friend Property PatternText() As String
		Get
			Return PatternTextValue
		End Get
		Set(ByVal Value As String)
			PatternTextValue = Value
		End Set
	End Property


	''' <summary>
	''' Holds a Schema.TableDefinition2, while AppInfo below holds a Designer.TableDefinition2; the
	''' two share a name but are different types.
	''' </summary>
	Friend Property DesignerContext() As GalvaVik.Designer.Schema.TableDefinition2
		Get
			Return DesignerContextValue
		End Get
		Set(ByVal Value As GalvaVik.Designer.Schema.TableDefinition2)
			DesignerContextValue = Value
		End Set
	End Property

	Friend Property AppInfo() As GalvaVik.Designer.TableDefinition2
		Get
			Return AppInfoValue
		End Get
		Set(ByVal Value As GalvaVik.Designer.TableDefinition2)
			AppInfoValue = Value
		End Set
	End Property

	Friend Property Connection() As BaseClasses.Configuration.DatabaseConnection
		Get
			Return ConnectionValue
		End Get
		Set(ByVal Value As BaseClasses.Configuration.DatabaseConnection)
			ConnectionValue = Value
		End Set
	End Property

#Region " Constants "

	'User defined layout coordinates
	Friend Const Gap As Integer = 15
	Friend Const PanelWidth As Integer = 275
	Friend Const MinPanelWidth As Integer = 150
	Friend Const ListWidth As Integer = 400
	Friend Const RowHeight As Integer = 30
	Friend Const LargeSpacing As Integer = 200
	Friend Const DefaultMaxResults As Integer = 100

	Friend Const WildcardAll As String = "*"
	Friend Const WildcardPages As String = "*"

	''' <summary>
	''' These sit in the Constants region but are writable instance fields, open to any code in the
	''' assembly.
	''' </summary>
	Friend SelectionChanged As Boolean = False
	Friend SelectedCount As Integer = 0
	Friend RoleLimit As Integer = 150
	Friend PageLimit As Integer = 150
	Friend SecurityLimit As Integer = 150

	Friend SearchTextValue As String
	''' <summary>
	''' Starts equal to DefaultMaxResults but is a separate field, so changing the constant does not
	''' change this starting value.
	''' </summary>
	Friend MaxResultsValue As Integer = 100
	Friend PatternValue As String = "*"
	Friend PatternTextValue As String

#End Region

#Region " Fields "

	Friend DesignerContextValue As GalvaVik.Designer.Schema.TableDefinition2
	Friend AppInfoValue As GalvaVik.Designer.TableDefinition2
	Friend ConnectionValue As BaseClasses.Configuration.DatabaseConnection

	Friend CurrentIndex As Integer = 0

#End Region

	Private Sub TS_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlPages.Resize
	End Sub

	' Used to ensure that only numbers are entered 
	Friend InvalidKeyPressed As Boolean = False

	''' <summary>
	''' KeyDown runs before KeyPress for the same keystroke and records the verdict in
	''' InvalidKeyPressed, because KeyPress only sees the character and not the key code. Examples:
	''' "5" on the top row (D5) or keypad (NumPad5) leaves the flag False; "A" is outside both
	''' ranges and is not Back or Delete, so it sets the flag.
	''' </summary>
	Private Sub NumericTextBoxKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbxQty.KeyDown
		InvalidKeyPressed = False

		If e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9 Then
			If e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9 Then
				If e.KeyCode <> Keys.Back AndAlso e.KeyCode <> Keys.Delete Then
					InvalidKeyPressed = True
				End If
			End If
		End If

		' The test is equality, so Shift alone marks the key invalid (Shift+5 is rejected), while
		' Shift combined with Ctrl or Alt does not match here.
		If Control.ModifierKeys = Keys.Shift Then
			InvalidKeyPressed = True
		End If
	End Sub

	' Used to ensure that only numbers are entered 
	Private Sub NumericTextBoxKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxQty.KeyPress
		' Setting Handled keeps the character out of the text box; the flag comes from the KeyDown
		' of the same keystroke.
		If Me.InvalidKeyPressed Then
			e.Handled = True
		End If
	End Sub

	Private Enum KeyCategory As Integer
		Option0
		Option1
		Option2
		Option3
		Option4
		Option5
		Option6
		Option7
	End Enum

	''' <summary>
	''' Removes every occurrence of the application directory plus a backslash, then turns
	''' backslashes into slashes. For example, with directory C:\App, C:\App\Admin\Default becomes
	''' Admin/Default. The result is true when it equals either configured value after invariant
	''' upper-casing, so the comparison ignores case. A path outside the directory keeps its full
	''' text, apart from the slashes.
	''' </summary>
	Friend Function IsProtectedPath(ByVal appPath As String) As Boolean
		Dim sitePath As String
		Dim siteRoot As String = GalvaVik.Designer.DesignerContext.GetConfigValueKey6()
		Dim virtualSiteRoot As String = GalvaVik.Designer.DesignerContext.GetConfigValueKey7()
		sitePath = appPath.Replace(GalvaVik.Designer.SharedUtils.GetApplicationDirectory() & "\", "")
		sitePath = sitePath.Replace("\", "/")
		If (BaseClasses.Utils.StringUtils.InvariantUCase(siteRoot) = BaseClasses.Utils.StringUtils.InvariantUCase(sitePath)) OrElse (BaseClasses.Utils.StringUtils.InvariantUCase(virtualSiteRoot) = BaseClasses.Utils.StringUtils.InvariantUCase(sitePath)) Then
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' SpecificRole gives an empty string. Any value not listed falls out of the Select, so the
	''' function returns Nothing, the String default.
	''' </summary>
	Private Function GetTextForSettings(ByVal details As PermissionType) As String
		Select Case details
			Case PermissionType.Everyone
				Return "Everyone"
			Case PermissionType.NoOne
				Return "No one"
			Case PermissionType.SignedIn
				Return "Signed-in users"
			Case PermissionType.NotSignedIn
				Return "Not signed-in users"
			Case PermissionType.SpecificRole
				Return ""
		End Select
	End Function

End Class

Partial Friend Class SecuritySummaryStep
	Inherits TSWizards.BaseStep

	Friend Sub New()
		MyBase.New()

		'This call is required by the Win Form Designer.
		InitializeComponent()

	End Sub

End Class

Partial Friend Class SecurityModeStep
    Inherits TSWizards.BaseStep

#Region "Public fields"
    ''' <summary>
    ''' While True, OnSelectionChanged ignores radio changes, so buttons checked in code are not
    ''' counted as user edits.
    ''' </summary>
    Friend IsLoading As Boolean = False
#End Region

#Region "Shared fields"
    ''' <summary>
    ''' Shared, so a change here affects every instance. These are the fallback values when
    ''' Web.config holds no setting.
    ''' </summary>
    Friend Shared DefaultSecurity As String = "None"
    Friend Shared DefaultRoles As String = "None"
#End Region

    ''' <summary>
    ''' IsLoading is raised around InitializeComponent, and the seven handlers are attached only
    ''' afterwards, so Checked values set by the designer never reach OnSelectionChanged.
    ''' </summary>
    Friend Sub New()
        MyBase.New()
        Me.IsLoading = True

        'This call is required by the Win Form Designer.
        InitializeComponent()
        Me.IsInitialized = False
        Me.IsLoading = False

        ' rbtnWindowsSecurity, rbtnASPMemSecurity and rbtnASPMemRoles are wired through Handles
        ' clauses to empty subs, so checking them does not set HasChanges.
        AddHandler rbtnRoleBasedSecurity.CheckedChanged, AddressOf rbtnRoleBasedSecurity_CheckedChanged
        AddHandler rbtnActiveDirectorySecurity.CheckedChanged, AddressOf rbtnActiveDirectorySecurity_CheckedChanged
        AddHandler rbtnNoneSecurity.CheckedChanged, AddressOf rbtnNoneSecurity_CheckedChanged
        AddHandler rbtnProprietoryRoles.CheckedChanged, AddressOf rbtnProprietoryRoles_CheckedChanged
        AddHandler rbtnAzMan.CheckedChanged, AddressOf rbtnAzMan_CheckedChanged
        AddHandler rbtnWindowsRoles.CheckedChanged, AddressOf rbtnWindowsRoles_CheckedChanged
        AddHandler rbtnNoneRoles.CheckedChanged, AddressOf rbtnNoneRoles_CheckedChanged
    End Sub
#Region "Fields"

    Friend IsInitialized As Boolean
    Friend PreviousDirectory As String = ""
    Friend LastSavedPath As String = ""

    ''' <summary>
    ''' Set by OnSelectionChanged and cleared by ApplySecuritySelections once Web.config is saved.
    ''' </summary>
    Friend HasChanges As Boolean = False

#End Region

    Private Sub rbtnASPMemRoles_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnASPMemRoles.CheckedChanged
    End Sub

    Private Sub rbtnASPMemSecurity_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnASPMemSecurity.CheckedChanged
    End Sub

    Private Sub rbtnWindowsSecurity_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnWindowsSecurity.CheckedChanged
    End Sub

    ''' <summary>
    ''' The Web.config application settings the step keeps the chosen user store and role store
    ''' in, where the page and control permission panels read them.
    ''' </summary>
    Friend Const UserSourceOption As BaseClasses.Configuration.ApplicationSettings.ConfigurationKey = BaseClasses.Configuration.ApplicationSettings.ConfigurationKey.ProprietorySecurity
    Friend Const RoleSourceOption As BaseClasses.Configuration.ApplicationSettings.ConfigurationKey = BaseClasses.Configuration.ApplicationSettings.ConfigurationKey.ProprietoryRoles

    Private Sub rbtnRoleBasedSecurity_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        OnSelectionChanged(sender)
    End Sub

    Private Sub rbtnActiveDirectorySecurity_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        OnSelectionChanged(sender)
    End Sub

    Private Sub rbtnNoneSecurity_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        OnSelectionChanged(sender)
    End Sub

    Private Sub rbtnProprietoryRoles_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        OnSelectionChanged(sender)
    End Sub

    Private Sub rbtnAzMan_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        OnSelectionChanged(sender)
    End Sub

    Private Sub rbtnWindowsRoles_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        OnSelectionChanged(sender)
    End Sub

    Private Sub rbtnNoneRoles_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        OnSelectionChanged(sender)
    End Sub

    ''' <summary>A choice the user checks (not one set while loading) is a pending change.</summary>
    Private Sub OnSelectionChanged(ByVal sender As Object)
        ' Switching radio buttons raises CheckedChanged on both the old and the new button; the
        ' Checked test counts only the newly checked one.
        If Not IsLoading AndAlso CType(sender, RadioButton).Checked Then HasChanges = True
    End Sub

    ''' <summary>The user store of the checked security button; Nothing when none is checked.</summary>
    Friend Function GetSelectedSecurity() As String
        ' The first checked button wins. These strings must match the Case labels in
        ' UpdateUserStoreType, or a saved value will reload as None.
        If rbtnRoleBasedSecurity.Checked Then Return "ProprietorySecurity"
        If rbtnActiveDirectorySecurity.Checked Then Return "ActiveDirectory"
        If rbtnWindowsSecurity.Checked Then Return "Windows"
        If rbtnASPMemSecurity.Checked Then Return "ASPMembership"
        If rbtnNoneSecurity.Checked Then Return "None"
        Return Nothing
    End Function

    ''' <summary>
    ''' The role store of the checked roles button, named as the wizard's page settings name it;
    ''' Nothing when none is checked.
    ''' </summary>
    Private Function GetSelectedRoles() As String
        ' The role strings differ from the security ones, for example ProprietoryRoles and
        ' WindowsUsersGroups, and must match the second Select in UpdateUserStoreType.
        If rbtnProprietoryRoles.Checked Then Return "ProprietoryRoles"
        If rbtnAzMan.Checked Then Return "AzMan"
        If rbtnWindowsRoles.Checked Then Return "WindowsUsersGroups"
        If rbtnASPMemRoles.Checked Then Return "ASPMembership"
        If rbtnNoneRoles.Checked Then Return "None"
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes the checked user store and role store into the application's Web.config. A group
    ''' with nothing checked keeps its stored value, or the default when none is stored.
    ''' </summary>
    Friend Sub ApplySecuritySelections()
        ' Each call builds a fresh editor, so stored values are read at the time of the call.
        Dim settings As New GalvaVik.Designer.WebConfigEditor()
        Dim security As String = GetSelectedSecurity()
        ' Example: with no security button checked and no stored setting, security becomes
        ' DefaultSecurity, "None".
        If security Is Nothing Then security = GetStoredValue(settings, UserSourceOption, DefaultSecurity)
        Dim roles As String = GetSelectedRoles()
        If roles Is Nothing Then roles = GetStoredValue(settings, RoleSourceOption, DefaultRoles)
        settings.SetSetting(UserSourceOption, security)
        settings.SetSetting(RoleSourceOption, roles)
        settings.Save(False)
        ' Cleared only after Save returns; if Save throws, the pending-change flag stays set.
        HasChanges = False
    End Sub

    ''' <summary>The stored value of the setting, or defaultValue when Web.config has none.</summary>
    Private Shared Function GetStoredValue(ByVal settings As GalvaVik.Designer.WebConfigEditor, ByVal key As BaseClasses.Configuration.ApplicationSettings.ConfigurationKey, ByVal defaultValue As String) As String
        ' A missing setting gives defaultValue. A setting that exists returns its Value as stored.
        Dim item As GalvaVik.Designer.AppSettingsItem = settings.GetSetting(key)
        If item Is Nothing Then Return defaultValue
        Return item.Value
    End Function

    ''' <summary>Checks the buttons of the stored user store and role store.</summary>
    Friend Sub UpdateUserStoreType()
        Dim settings As New GalvaVik.Designer.WebConfigEditor()
        ' The previous IsLoading is saved and restored rather than set to False, so a caller
        ' already loading stays in that state. Setting Checked below raises CheckedChanged, which
        ' must not set HasChanges.
        Dim wasLoading As Boolean = IsLoading
        IsLoading = True
        Select Case GetStoredValue(settings, UserSourceOption, DefaultSecurity)
            Case "ProprietorySecurity" : rbtnRoleBasedSecurity.Checked = True
            Case "ActiveDirectory" : rbtnActiveDirectorySecurity.Checked = True
            Case "Windows" : rbtnWindowsSecurity.Checked = True
            Case "ASPMembership" : rbtnASPMemSecurity.Checked = True
            ' Any stored value not listed, for example "Custom", checks the None button.
            Case Else : rbtnNoneSecurity.Checked = True
        End Select
        Select Case GetStoredValue(settings, RoleSourceOption, DefaultRoles)
            Case "ProprietoryRoles" : rbtnProprietoryRoles.Checked = True
            Case "AzMan" : rbtnAzMan.Checked = True
            Case "WindowsUsersGroups" : rbtnWindowsRoles.Checked = True
            Case "ASPMembership" : rbtnASPMemRoles.Checked = True
            Case Else : rbtnNoneRoles.Checked = True
        End Select
        IsLoading = wasLoading
    End Sub

    Friend Sub SaveSettings(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Web.config is written first, even when the application settings file below is not saved.
        Me.ApplySecuritySelections()

        Dim appDirectory As String = GalvaVik.Designer.SharedUtils.GetApplicationDirectory()
        ' With no application directory, or no settings file path, the settings are saved without
        ' the check. Otherwise they are saved only when CheckIfSaveSuccess returns True.
        If appDirectory IsNot Nothing AndAlso appDirectory.Trim() <> "" Then
            Dim appInfoPath As String = GalvaVik.Designer.AppInfoSettings.GetFilePath(appDirectory)
            If appInfoPath IsNot Nothing AndAlso appInfoPath <> "" Then
                If GalvaVik.DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(appInfoPath, False, True, "saved") Then
                    GalvaVik.Designer.AppInfoSettings.Current.SaveAppSettings()
                End If
            Else
                GalvaVik.Designer.AppInfoSettings.Current.SaveAppSettings()
            End If
        Else
            GalvaVik.Designer.AppInfoSettings.Current.SaveAppSettings()
        End If
    End Sub

End Class
End Namespace
