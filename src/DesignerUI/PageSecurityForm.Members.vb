Imports System.IO
Imports GalvaVik.Designer

Namespace DesignerUI
    Partial Friend Class PageSecurityForm

        Private Const PageSettingsTag As String = "BaseClasses:BasePageSettings"
        Private Const LoginRequiredAttribute As String = "LoginRequired"

        Private _pageLayoutPath As String = ""

        ''' <summary>The layout file of the page whose security the panel shows and edits.</summary>
        Friend Property PageLayoutPath() As String
            Get
                Return _pageLayoutPath
            End Get
            Set(ByVal value As String)
                _pageLayoutPath = If(value, "")
            End Set
        End Property

        Private ReadOnly Property Permissions() As SecuritySettings
            Get
                Return CType(SecuritySettings, SecuritySettings)
            End Get
        End Property

        Private ReadOnly Property HasPage() As Boolean
            Get
                Return _pageLayoutPath <> "" AndAlso File.Exists(_pageLayoutPath)
            End Get
        End Property

        Private Sub InitializeDisplay()
            PatternTextBox.Text = _defaultPattern
            QtyTextBox.Text = _maxResults.ToString()
            SelectedOnlyCheckBox.Checked = _selectedOnly
            PagesSecurityInfoTip.InfoText = "Choose who may open the page: everyone, signed-in users, users not signed in, no one, or signed-in users with the roles checked."
            SecurityNotConfiguredLabel.Text = "Role-based security is not configured for this application."
            AddHandler SecuritySettings.Validating, AddressOf OnValidatingContent
        End Sub

        ''' <summary>
        ''' Reads the page's permission, the LoginRequired attribute of its BasePageSettings (as the
        ''' security wizards write it), and shows it: a role list (plain, or the PRoles section of
        ''' tagged role markup) checks those roles.
        ''' </summary>
        Private Sub LoadPageSecurity()
            _roleXmlBase = ""
            If HasPage Then
                _roleXmlBase = If(DesignTemplateHelper.GetAttributeValue(File.ReadAllText(_pageLayoutPath), PageSettingsTag, LoginRequiredAttribute), "")
            End If
            _roleXmlOverride = _roleXmlBase
            Dim value As String = _roleXmlBase
            If value.IndexOf("<PRoles>") >= 0 AndAlso value.IndexOf("</PRoles>") > value.IndexOf("<PRoles>") Then
                Dim start As Integer = value.IndexOf("<PRoles>") + "<PRoles>".Length
                value = value.Substring(start, value.IndexOf("</PRoles>") - start)
            End If
            _isInitializing = True
            Select Case value
                Case ""
                    Permissions.rbtnEveryone.Checked = True
                Case "NOT_ANONYMOUS"
                    Permissions.rbtnSignedIn.Checked = True
                Case "ANONYMOUS"
                    Permissions.rbtnNotSignedIn.Checked = True
                Case "NO_ACCESS"
                    Permissions.rbtnNoOne.Checked = True
                Case Else
                    Permissions.rbtnSpecificRoles.Checked = True
                    For i As Integer = 0 To Permissions.lbxRoles.Items.Count - 1
                        Permissions.lbxRoles.SetItemChecked(i, False)
                    Next
                    For Each role As String In value.Split(";"c)
                        If role.Trim() = "" Then Continue For
                        Dim index As Integer = Permissions.lbxRoles.Items.IndexOf(role.Trim())
                        If index < 0 Then index = Permissions.lbxRoles.Items.Add(role.Trim())
                        Permissions.lbxRoles.SetItemChecked(index, True)
                    Next
            End Select
            _isInitializing = False
            _isDirty = False
        End Sub

        ''' <summary>
        ''' Writes the permission chosen into the page's LoginRequired attribute when it changed. In
        ''' tagged role markup only the PRoles section is replaced (MergeRoleXml).
        ''' </summary>
        Private Sub SavePageSecurity()
            If _isInitializing OrElse Not _securityEnabled OrElse Not HasPage Then Return
            Dim code As String = Permissions.GetRequiredRolesFromUI()
            Dim newValue As String
            If _roleXmlBase.IndexOf("<") >= 0 Then
                newValue = MergeRoleXml(_roleXmlBase, "<PRoles>" & code & "</PRoles>")
            Else
                newValue = code
            End If
            If newValue = _roleXmlBase Then Return
            Dim html As String = File.ReadAllText(_pageLayoutPath)
            SharedUtils.WriteTextFile(_pageLayoutPath, DesignTemplateHelper.SetAttributeValue(html, PageSettingsTag, LoginRequiredAttribute, newValue), False, True)
            _roleXmlBase = newValue
            _roleXmlOverride = newValue
            _isDirty = False
        End Sub

        ''' <summary>
        ''' Security is edited only for a page of an application whose security is configured (a
        ''' security provider or a roles table); otherwise the panel says why it is inactive.
        ''' </summary>
        Private Sub UpdateControlStates()
            Dim configured As Boolean = HasSecurityProvider OrElse HasRolesTable
            _securityEnabled = configured AndAlso HasPage
            SecurityNotConfiguredLabel.Visible = Not configured
            UnsecurableTagLabel.Visible = configured AndAlso Not HasPage
            InactivePanel.Visible = Not _securityEnabled
            ContentPanel.Enabled = _securityEnabled
            SecuritySettings.Enabled = _securityEnabled
        End Sub

    End Class
End Namespace
