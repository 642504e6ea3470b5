' Backs a permissions panel where the user picks one access choice with radio buttons and, for the
' specific-groups choice, ticks role nodes in a tree. The constructor wires the five radio buttons
' and the tree's key press to handlers that set m_hasChanged. Mouse handlers on the tree also set
' m_hasChanged, and once m_isInitialized is True they keep m_selectedRoles in step with the ticked
' nodes. ignoreTreeViewCheckChanges is one flag that every one of these handlers reads before
' marking the panel changed. ExtractRoles pulls the role list out of the <PRoles> section of a
' stored tag string. Two settings, ProprietoryRoles and ProprietorySecurity, are cached and read
' either from the console host or through WebConfigEditor.
Imports GalvaVik.Designer
Imports BaseClasses.Configuration

Namespace DesignerUI

    Partial Public Class IronControlPermissions

        ''' <summary>
        ''' When True, every change handler in this class skips setting m_hasChanged; it does not
        ''' stop the node click handler from updating m_selectedRoles.
        ''' </summary>
        Private ignoreTreeViewCheckChanges As Boolean
        ''' <summary>
        ''' Appended to the warning shown by ReachableRolesTable; if it is Nothing the message
        ''' simply ends after the fixed sentence, since VB string + Nothing yields the string.
        ''' </summary>
        Private RolesTableUnreachableReason As String
        Private m_hasChanged As Boolean
        Private m_isInitialized As Boolean
        ''' <summary>
        ''' Holds TreeNode.Name (not Text) of each ticked role node, without duplicates; it must be
        ''' created before m_isInitialized becomes True, because the node click handler uses it
        ''' without a null check.
        ''' </summary>
        Private m_selectedRoles As List(Of String)
        Private m_controlHeight As Integer
        Private m_controlWidth As Integer
        Private m_currentRoles As String
        Private m_permissionName As String
        Private m_schemaInterface As GalvaVik.Designer.SchemaManagement.SchemaManager
        Private m_routesNavigator As GalvaVik.Designer.ApplicationNavigator
        Private m_dataBase As BaseClasses.Configuration.DatabaseConnection

        ''' <summary>
        ''' The handlers are attached after InitializeComponent because the radio buttons and tree
        ''' only exist once it has run; AddHandler on a control that is still Nothing would throw.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
            AddHandler OpenAccessRadioButton.CheckedChanged, AddressOf OpenAccessRadioButton_CheckedChanged
            AddHandler UnrestrictedAccessRadioButton.CheckedChanged, AddressOf UnrestrictedAccessRadioButton_CheckedChanged
            AddHandler SpecificGroupsRadioButton.CheckedChanged, AddressOf SpecificGroupsRadioButton_CheckedChanged
            AddHandler UserAppAccessRadioButton.CheckedChanged, AddressOf UserAppAccessRadioButton_CheckedChanged
            AddHandler DenyAllAccessRadioButton.CheckedChanged, AddressOf DenyAllAccessRadioButton_CheckedChanged
            AddHandler ProprietorySecurityGroupBox.KeyDown, AddressOf ProprietorySecurityGroupBox_KeyDown
        End Sub

        ''' <summary>
        ''' A stored 0 means unset, so the getter falls back to 269 and assigning 0 restores that
        ''' default; any other value, negative included, is returned as stored.
        ''' </summary>
        Public Property ControlHeight() As Integer
            Get
                If m_controlHeight = 0 Then
                    Return 269
                End If
                Return m_controlHeight
            End Get
            Set(value As Integer)
                m_controlHeight = value
            End Set
        End Property

        ''' <summary>
        ''' Same rule as ControlHeight: 0 yields the default of 328.
        ''' </summary>
        Public Property ControlWidth() As Integer
            Get
                If m_controlWidth = 0 Then
                    Return 328
                End If
                Return m_controlWidth
            End Get
            Set(value As Integer)
                m_controlWidth = value
            End Set
        End Property

        Public Overrides ReadOnly Property IsInitialized() As Boolean
            Get
                Return m_isInitialized
            End Get
        End Property

        ''' <summary>
        ''' Set to True by the input handlers below; only the setter ever clears it.
        ''' </summary>
        Public Overrides Property HasChanged() As Boolean
            Get
                Return m_hasChanged
            End Get
            Set(value As Boolean)
                m_hasChanged = value
            End Set
        End Property

        Public Property CurrentRoles() As String
            Get
                Return m_currentRoles
            End Get
            Set(value As String)
                m_currentRoles = value
            End Set
        End Property

        Public Property PermissionName() As String
            Get
                Return m_permissionName
            End Get
            Set(value As String)
                m_permissionName = value
            End Set
        End Property

        Public Overrides Property SchemaInterface() As GalvaVik.Designer.SchemaManagement.SchemaManager
            Get
                Return m_schemaInterface
            End Get
            Set(value As GalvaVik.Designer.SchemaManagement.SchemaManager)
                m_schemaInterface = value
            End Set
        End Property

        Public Overrides Property RoutesNavigator() As GalvaVik.Designer.ApplicationNavigator
            Get
                Return m_routesNavigator
            End Get
            Set(value As GalvaVik.Designer.ApplicationNavigator)
                m_routesNavigator = value
            End Set
        End Property

        Public Overrides Property Database() As BaseClasses.Configuration.DatabaseConnection
            Get
                Return m_dataBase
            End Get
            Set(value As BaseClasses.Configuration.DatabaseConnection)
                m_dataBase = value
            End Set
        End Property

        ''' <summary>
        ''' Cache behind ProprietoryRoles; VB compares Nothing as equal to "", so both an unset
        ''' field and an empty stored value cause a fresh read on the next access.
        ''' </summary>
        Private pProprietoryRoles As String

        ''' <summary>
        ''' Returns False only when the setting text is "None"; every other value, including the
        ''' fallback "ProprietoryRoles", gives True.
        ''' </summary>
        Private ReadOnly Property ProprietoryRoles() As Boolean
            Get
                If pProprietoryRoles = "" Then
                    ' In the console host the value comes from ConsoleApplication; otherwise it is
                    ' read from the web config through WebConfigEditor.
                    If BaseApplicationForm.isRunningInGalvaVikConsole Then
                        pProprietoryRoles = ConsoleApplication.ProprietoryRoles
                    Else
                        Dim appsrvc As New WebConfigEditor
                        Dim appitem As AppSettingsItem = appsrvc.GetSetting(ApplicationSettings.ConfigurationKey.ProprietoryRoles)
                        ' A missing key gets the default text, and writing it back is attempted.
                        ' Any exception from the save is swallowed, so the default still applies
                        ' for this instance, and the non-empty cache stops a second attempt.
                        If appitem Is Nothing Then
                            pProprietoryRoles = "ProprietoryRoles"
                            Try
                                appsrvc.SetSetting(ApplicationSettings.ConfigurationKey.ProprietoryRoles, "ProprietoryRoles")
                                appsrvc.Save(False)
                            Catch exa As Exception

                            End Try

                        Else
                            pProprietoryRoles = appitem.Value
                        End If

                    End If

                End If
                If pProprietoryRoles = "None" Then
                    Return False
                End If
                Return True
            End Get
        End Property


        ''' <summary>
        ''' Cache behind ProprietorySecurity, filled by the same rules as pProprietoryRoles.
        ''' </summary>
        Private pProprietorySecurity As String

        ''' <summary>
        ''' Unlike ProprietoryRoles this returns the raw setting text rather than a flag. With no
        ''' stored key, it returns "ProprietorySecurity" and tries to save that value.
        ''' </summary>
        Private ReadOnly Property ProprietorySecurity() As String
            Get
                If pProprietorySecurity = "" Then
                    If BaseApplicationForm.isRunningInGalvaVikConsole Then
                        pProprietorySecurity = ConsoleApplication.ProprietorySecurity
                    Else
                        Dim appsrvc As New WebConfigEditor
                        Dim appitem As AppSettingsItem = appsrvc.GetSetting(ApplicationSettings.ConfigurationKey.ProprietorySecurity)
                        If appitem Is Nothing Then
                            pProprietorySecurity = "ProprietorySecurity"
                            Try
                                appsrvc.SetSetting(ApplicationSettings.ConfigurationKey.ProprietorySecurity, "ProprietorySecurity")
                                appsrvc.Save(False)
                            Catch exa As Exception

                            End Try

                        Else
                            pProprietorySecurity = appitem.Value
                        End If
                    End If


                End If
                Return pProprietorySecurity
            End Get

        End Property

        ''' <summary>
        ''' Builds a new array on each call; roles(2) declares upper bound 2, so it holds three
        ''' ComboItem entries built from the codes ANONYMOUS, NOT_ANONYMOUS and NO_ACCESS and their
        ''' captions.
        ''' </summary>
        Private Function RolesList() As Object()
            Dim roles(2) As Object
            roles(0) = New ComboItem("ANONYMOUS", "Not signed-in users")
            roles(1) = New ComboItem("NOT_ANONYMOUS", "Signed-in users")
            roles(2) = New ComboItem("NO_ACCESS", "No one")

            Return roles
        End Function

        ''' <summary>
        ''' A choice the user checks marks the panel changed, unless ignoreTreeViewCheckChanges is
        ''' set; the group tree is open only for "specific groups".
        ''' </summary>
        Private Sub OnAccessChoiceChanged(ByVal sender As Object)
            ' Reads SpecificGroupsRadioButton directly rather than sender, so Enabled comes out
            ' right whichever of the two events raised by one switch arrives last.
            ProprietorySecurityGroupBox.Enabled = SpecificGroupsRadioButton.Checked
            ' A switch raises CheckedChanged for the cleared button and for the newly checked one;
            ' only the latter passes this test. sender must be a RadioButton or CType throws
            ' InvalidCastException.
            If CType(sender, RadioButton).Checked AndAlso Not ignoreTreeViewCheckChanges Then
                m_hasChanged = True
            End If
        End Sub

        ''' <summary>
        ''' All five radio handlers just forward to OnAccessChoiceChanged, so each choice follows
        ''' the same rules.
        ''' </summary>
        Private Sub OpenAccessRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            OnAccessChoiceChanged(sender)
        End Sub

        Private Sub UnrestrictedAccessRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            OnAccessChoiceChanged(sender)
        End Sub

        Private Sub SpecificGroupsRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            OnAccessChoiceChanged(sender)
        End Sub

        Private Sub UserAppAccessRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            OnAccessChoiceChanged(sender)
        End Sub

        Private Sub DenyAllAccessRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            OnAccessChoiceChanged(sender)
        End Sub

        ''' <summary>
        ''' The space bar checks a group node, so a key press marks the panel changed like a mouse
        ''' press, unless ignoreTreeViewCheckChanges is set.
        ''' </summary>
        Private Sub ProprietorySecurityGroupBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If Not ignoreTreeViewCheckChanges Then
                m_hasChanged = True
            End If
        End Sub

        ''' <summary>
        ''' Any mouse press on the tree counts as a change, even one on empty space that ticks
        ''' nothing.
        ''' </summary>
        Private Sub ProprietorySecurityGroupBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ProprietorySecurityGroupBox.MouseDown
            If Not ignoreTreeViewCheckChanges Then
                m_hasChanged = True
            End If
        End Sub

        Private Sub ReachableRolesTable()
            ' Example: with the reason "Timeout." the text ends "...unreachable.  Timeout."; the
            ' box is modal with only an OK button and an exclamation icon.
            Windows.Forms.MessageBox.Show("It is not possible to edit your security settings because your Roles table is currently unreachable.  " + RolesTableUnreachableReason, "Unreachable Roles Table", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
        End Sub

        ' This function returns true if match is found or match tag is
        ' not given.
        ' taggedString is the string to be searched. Search is case insensitive.
        Private Function Match(ByVal taggedString As String, ByVal matchString As String) As Boolean

            ' if match tag is not specified, it is always true.
            If matchString Is Nothing OrElse matchString.Trim() = "" Then
                Return True
            End If

            ' Both strings are trimmed and lowered with the invariant culture, so "*ADMIN*" and
            ' "*admin*" behave the same.
            matchString = matchString.Trim.ToLower(System.Globalization.CultureInfo.InvariantCulture)

            ' if tagged string is nothing, its always false
            If taggedString Is Nothing OrElse taggedString.Trim() = "" Then
                Return False
            Else
                taggedString = taggedString.Trim.ToLower(System.Globalization.CultureInfo.InvariantCulture)
            End If
            ' Only a leading or trailing * acts as a wildcard; a * in the middle is compared
            ' literally. Against "siteadmins": "*admin*" is True through Contains, "*admins"
            ' through EndsWith, "site*" through StartsWith, and "site" is False because it is not
            ' an exact match.
            If (matchString.StartsWith("*", StringComparison.InvariantCulture)) Then

                If (matchString.Length = 1) Then
                    Return True
                End If
                If (matchString.EndsWith("*", StringComparison.InvariantCulture)) Then
                    ' "**" has nothing between the stars, so like "*" it matches any non-blank
                    ' tagged string.
                    If (matchString.Length = 2) Then
                        Return True
                    End If

                    ' Use this logic to check for '*xyz*'

                    If (taggedString.Contains(matchString.Substring(1, matchString.Length - 2))) Then
                        Return True
                    End If
                Else

                    ' Use this logic to check for '*xyz'

                    If (taggedString.EndsWith(matchString.Substring(1), StringComparison.InvariantCultureIgnoreCase)) Then
                        Return True
                    End If
                End If
            ElseIf (matchString.EndsWith("*", StringComparison.InvariantCulture)) Then
                If (taggedString.StartsWith(matchString.Substring(0, matchString.Length - 1), StringComparison.InvariantCultureIgnoreCase)) Then
                    ' Use this logic to check for 'xyz*'
                    Return True
                End If
            Else

                ' Use this logic to check for 'xyz'

                If (taggedString.Equals(matchString.Trim(), StringComparison.InvariantCultureIgnoreCase)) Then
                    Return True
                End If
            End If

            ' Reached when the pattern's wildcard form was chosen but its test failed; e.g. "adm*"
            ' against "users".
            Return False
        End Function

        ''' <summary>
        ''' Example: "&lt;PRoles&gt;Admin;Sales&lt;/PRoles&gt;" gives "Admin;Sales". Text without
        ''' &lt;PRoles&gt; is returned whole when it contains no "&lt;/", so untagged roles pass
        ''' through, and gives "" when it holds other closing tags. taggedRoles must not be Nothing,
        ''' since IndexOf is called on it directly.
        ''' </summary>
        Public Overrides Function ExtractRoles(ByVal taggedRoles As String) As String
            If taggedRoles.IndexOf("<PRoles>") = -1 Then
                If taggedRoles.IndexOf("</") = -1 Then
                    Return taggedRoles
                End If
                Return ""
            End If
            Dim startIndex As Integer = taggedRoles.IndexOf("<PRoles>") + "<PRoles>".Length
            Dim endIndex As Integer = taggedRoles.IndexOf("</PRoles>")
            ' A missing close tag (IndexOf returns -1) or one that comes before the open tag makes
            ' the section run to the end of the string; e.g. "<PRoles>Admin" gives "Admin".
            If endIndex < startIndex Then
                endIndex = taggedRoles.Length
            End If
            Return taggedRoles.Substring(startIndex, endIndex - startIndex)
        End Function

        ''' <summary>
        ''' Does nothing until m_isInitialized is True. Ticking a node adds its Name once, and
        ''' unticking removes it; List.Remove on a name that is not present simply returns False.
        ''' </summary>
        Private Sub ProprietorySecurityGroupBox_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles ProprietorySecurityGroupBox.NodeMouseClick
            If m_isInitialized Then
                Dim roleName As String = e.Node.Name
                If e.Node.Checked Then
                    If Not m_selectedRoles.Contains(roleName) Then m_selectedRoles.Add(roleName)
                Else
                    m_selectedRoles.Remove(roleName)
                End If
            End If
        End Sub

    End Class

End Namespace
