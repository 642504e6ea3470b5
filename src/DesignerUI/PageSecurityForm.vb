Imports System.ComponentModel
Imports GalvaVik.Designer

Namespace DesignerUI
    Partial Friend Class PageSecurityForm
        Inherits RefreshableControlBase

        ' Fields
        Friend _refreshOnFocus As Boolean = True
        ''' <summary>
        ''' Empty rather than Nothing, so text operations on it need no null check.
        ''' </summary>
        Friend _searchText As String = ""
        ''' <summary>
        ''' Raised only while the constructor builds the controls, so code that runs during setup
        ''' can tell setup from a user edit.
        ''' </summary>
        Friend _isInitializing As Boolean = False
        Friend _selectedOnly As Boolean = False
        Friend _patternText As String = ""
        Friend _defaultPattern As String = "a*"
        ''' <summary>
        ''' Default of 100.
        ''' </summary>
        Friend _maxResults As Integer = 100
        Friend WithEvents RoleGroupBox2 As GroupBox
        Friend WithEvents SearchTextLabel As Label
        Friend WithEvents PagesSecurityInfoTip As InfoIconControl
        Friend WithEvents PatternTextBox As TextBox
        Friend WithEvents QtyTextBox As TextBox
        Friend WithEvents QtyLabel As Label
        Friend WithEvents OkButton As Button
        ''' <summary>
        ''' Defaults to True.
        ''' </summary>
        Friend _securityEnabled As Boolean = True
        Friend _components As IContainer
        Friend _roleXmlBase As String = ""
        Friend _roleXmlOverride As String = ""
        Friend WithEvents SecuritySettings As ValueResolverControl
        Friend WithEvents ContentPanel As Panel
        Friend WithEvents HeaderInfoTip As InfoIconControl
        Friend WithEvents InactiveInfoTip As InfoIconControl
        Friend WithEvents FooterPanel As Panel
        Friend WithEvents FooterInfoTip As InfoIconControl
        Friend WithEvents SelectedOnlyCheckBox As CheckBox
        Friend WithEvents FooterInfoLabel As Label
        Friend WithEvents InactivePanel As Panel
        Friend WithEvents UnsecurableTagLabel As Label
        Friend WithEvents SecurityNotConfiguredLabel As Label
        Friend WithEvents PermissionsLabel As Label
        ''' <summary>
        ''' Starts False, so a freshly built panel has no pending edits.
        ''' </summary>
        Friend _isDirty As Boolean = False
        ''' <summary>
        ''' Shared between the two QtyTextBox key handlers: KeyDown sets it and the KeyPress that
        ''' follows reads it, so it only means something for the keystroke in progress.
        ''' </summary>
        Friend _keyFilterBlocked As Boolean = False

        ' Methods
        Friend Sub New()
            ' The flag stays raised through both setup calls and is lowered only after both
            ' return.
            _isInitializing = True
            ' InitializeComponent creates every control and the components container, so they
            ' already exist when InitializeDisplay runs.
            Me.InitializeComponent()
            Me.InitializeDisplay()
            _isInitializing = False
        End Sub 'New

        ''' <summary>
        ''' Owned components are disposed only on an explicit Dispose, not during finalization.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The container is created in InitializeComponent. The Nothing check covers disposal
            ' of an instance whose setup never got that far.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
            ' The base class is disposed on both paths, whatever the value of disposing.
            MyBase.Dispose(disposing)
        End Sub 'Dispose

        ''' <summary>
        ''' Edits are saved only while the panel is shown, because a hidden panel already saved when
        ''' VisibleChanged fired.
        ''' </summary>
        Private Sub PageSecurityForm_BeforeRefresh(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.BeforeRefresh
            If Me.Visible Then
                Me.SavePageSecurity()
            End If
        End Sub 'PageSecurityForm_BeforeRefresh

        ''' <summary>
        ''' Control states are updated even when the panel is hidden. Only loading needs it to be
        ''' visible.
        ''' </summary>
        Private Sub PageSecurityForm_AfterRefresh(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.AfterRefresh
            ' Loading comes first, so control states are updated after the loaded values are in
            ' place.
            If Me.Visible Then
                Me.LoadPageSecurity()
            End If
            Me.UpdateControlStates()
        End Sub 'PageSecurityForm_AfterRefresh

        Private Sub PageSecurityForm_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave
            ' Saves with no visibility, focus or design-mode check, unlike the other save paths.
            Me.SavePageSecurity()
        End Sub 'PageSecurityForm_Leave

        ''' <summary>
        ''' Skipped on the designer surface so project settings are neither loaded nor saved there.
        ''' Hiding saves the edits and showing reloads them.
        ''' </summary>
        Private Sub PageSecurityForm_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
            ' Site is Nothing outside a designer, so it is tested before DesignMode is read.
            If Not IsNothing(Me.Site) AndAlso Me.Site.DesignMode Then
                Return
            End If

            If Not Me.Visible Then
                Me.SavePageSecurity()
            Else
                Me.LoadPageSecurity()
            End If
            ' Runs after both the save and the load branch, so control states follow every
            ' visibility change.
            Me.UpdateControlStates()
        End Sub 'PageSecurityForm_VisibleChanged

        ''' <summary>
        ''' Saves only while the panel is shown, focus is inside it and _refreshOnFocus is set. The
        ''' validation is never cancelled.
        ''' </summary>
        Private Sub OnValidatingContent(ByVal sender As Object, ByVal e As CancelEventArgs)
            ' Because of the ContainsFocus condition, validation raised while focus is elsewhere
            ' does not save.
            If Me.Visible AndAlso Me.ContainsFocus AndAlso _refreshOnFocus Then
                Me.SavePageSecurity()
            End If
        End Sub 'OnValidatingContent

        ''' <summary>
        ''' Read from DesignerContext on every access and never cached, so a changed setting shows
        ''' up on the next read.
        ''' </summary>
        Private ReadOnly Property HasSecurityProvider() As Boolean
            Get
                Return DesignerContext.HasSecurityProviderSetting()
            End Get
        End Property

        ''' <summary>
        ''' Asks about the roles-table option for the current application's short name. It is
        ''' queried again on every access.
        ''' </summary>
        Private ReadOnly Property HasRolesTable() As Boolean
            Get
                Return DesignerContext.HasRolesTableOption(DesignerContext.GetApplicationShortName())
            End Get
        End Property

        ''' <summary>
        ''' Replaces one section of the page-role markup with the given section. Only the first of
        ''' &lt;WUG&gt;, &lt;PRoles&gt; or &lt;AM&gt; found in section is used, checked in that
        ''' order. A section holding none of them returns current, normalized, and ignores section.
        ''' Nothing on either side counts as empty.
        ''' </summary>
        Private Function MergeRoleXml(ByVal current As String, ByVal section As String) As String
            If current Is Nothing Then
                current = ""
            End If
            If section Is Nothing Then
                section = ""
            End If

            ' Trimmed equality returns section as given and skips normalization.
            If current.Trim() = section.Trim() Then
                Return section
            End If

            ' Bare text with no closing tag is treated as a role list, e.g. "Admin" becomes
            ' "<PRoles>Admin</PRoles>".
            If current.IndexOf("</") = -1 And current.Length > 0 Then
                ' Whitespace-only text also lands here, since the length is tested before
                ' trimming. "  " becomes "<PRoles>  </PRoles>".
                current = "<PRoles>" & current & "</PRoles>"
            ElseIf current.Trim().IndexOf("<") > 0 Then
                If current.IndexOf("<PRoles>") = -1 Then
                    current = "<PRoles>" & current.Substring(0, current.IndexOf("<")) & "</PRoles>" & current.Substring(current.IndexOf("<"))
                Else
                    ' A PRoles block already exists, so the leading text is dropped instead of
                    ' wrapped: "x<PRoles>A</PRoles>" becomes "<PRoles>A</PRoles>".
                    current = current.Substring(current.IndexOf("<"))
                End If
            End If

            Dim merged As String
            If section.IndexOf("<WUG>") >= 0 Then
                ' An empty element such as "<WUG></WUG>" clears section, so the existing block is
                ' removed rather than replaced. For example, "<PRoles>A</PRoles><WUG>B</WUG>"
                ' merged with "<WUG></WUG>" gives "<PRoles>A</PRoles>".
                If section.IndexOf("<WUG>") + "<WUG>".Length = section.IndexOf("</WUG>") Then
                    section = ""
                End If
                If current.IndexOf("<WUG>") >= 0 Then
                    Dim before, after As String
                    ' The replaced span runs from the first opening tag to the first closing tag.
                    ' When current has no such block, section is appended after it.
                    Dim startIndex As Integer = current.IndexOf("<WUG>")
                    before = current.Substring(0, startIndex)
                    Dim endIndex As Integer = current.IndexOf("</WUG>") + "</WUG>".Length
                    after = current.Substring(endIndex, current.Length - endIndex)
                    ' The whole section string is spliced in, including any text around its tag.
                    merged = before & section & after
                Else
                    ' Appending a cleared section leaves current unchanged.
                    merged = current & section
                End If
            ElseIf section.IndexOf("<PRoles>") >= 0 Then
                ' For "<PRoles></PRoles>", 0 + 8 equals 8, so the section is cleared.
                If section.IndexOf("<PRoles>") + "<PRoles>".Length = section.IndexOf("</PRoles>") Then
                    section = ""
                End If
                If current.IndexOf("<PRoles>") >= 0 Then
                    Dim before, after As String
                    Dim startIndex As Integer = current.IndexOf("<PRoles>")
                    before = current.Substring(0, startIndex)
                    ' Worked case: current "<PRoles>A</PRoles><AM>X</AM>" has "</PRoles>" at 9, so
                    ' endIndex is 18 and after is "<AM>X</AM>". With section "<PRoles>B</PRoles>"
                    ' the result is "<PRoles>B</PRoles><AM>X</AM>".
                    Dim endIndex As Integer = current.IndexOf("</PRoles>") + "</PRoles>".Length
                    after = current.Substring(endIndex, current.Length - endIndex)
                    merged = before & section & after
                Else
                    ' For example, "<WUG>B</WUG>" merged with "<PRoles>A</PRoles>" gives
                    ' "<WUG>B</WUG><PRoles>A</PRoles>". New blocks always go at the end.
                    merged = current & section
                End If
            ElseIf section.IndexOf("<AM>") >= 0 Then
                ' For "<AM></AM>", 0 + 4 equals 4, the index of "</AM>".
                If section.IndexOf("<AM>") + "<AM>".Length = section.IndexOf("</AM>") Then
                    section = ""
                End If
                If current.IndexOf("<AM>") >= 0 Then
                    Dim before, after As String
                    Dim startIndex As Integer = current.IndexOf("<AM>")
                    before = current.Substring(0, startIndex)
                    Dim endIndex As Integer = current.IndexOf("</AM>") + "</AM>".Length
                    after = current.Substring(endIndex, current.Length - endIndex)
                    merged = before & section & after
                Else
                    ' For example, "<PRoles>A</PRoles>" merged with "<AM>M</AM>" gives
                    ' "<PRoles>A</PRoles><AM>M</AM>".
                    merged = current & section
                End If
            Else
                ' Returns the normalized current, so bare role text still comes back wrapped in
                ' PRoles tags.
                Return current
            End If

            Return merged
        End Function 'MergeRoleXml

        ''' <summary>
        ''' True only when the path GenerateDirectory/Name.aspx exactly equals one of the two
        ''' configured pages. A missing setting or any exception gives False.
        ''' </summary>
        Private Shared Function IsConfiguredPage(ByVal definition As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition) As Boolean
            Try
                ' The directory and the page name plus ".aspx" are joined by
                ' DesignerUtilities.CombinePath before the comparison.
                Dim pagePath As String = DesignerUtilities.CombinePath(definition.GetSelfAttribute("GenerateDirectory"), definition.GetSelfAttribute("Name") & ".aspx")
                Dim firstPage As String = DesignerContext.GetConfigValueKey6()
                Dim secondPage As String = DesignerContext.GetConfigValueKey7()

                ' Both settings must be present. If either is Nothing, the page never matches,
                ' even if it equals the one that is set.
                If firstPage Is Nothing OrElse secondPage Is Nothing Then
                    Return False
                End If

                If pagePath = firstPage OrElse pagePath = secondPage Then
                    Return True
                End If

                Return False
            Catch ex As Exception
            End Try
            Return False
        End Function 'IsConfiguredPage

        ''' <summary>
        ''' Only top-row digits, keypad digits, Backspace and Delete pass. Shift as the sole
        ''' modifier blocks even digits, so Shift+0 cannot type a symbol. The flag is reset on every
        ''' key down.
        ''' </summary>
        Private Sub QtyTextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles QtyTextBox.KeyDown
            ' Without this reset, a blocked key would keep suppressing input from later allowed
            ' keys.
            _keyFilterBlocked = False

            ' Depends on Keys.D0 to D9 and NumPad0 to NumPad9 being contiguous enum values. A key
            ' outside both ranges, other than Backspace or Delete, is blocked.
            If e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9 Then
                If e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9 Then
                    If e.KeyCode <> Keys.Back AndAlso e.KeyCode <> Keys.Delete Then
                        _keyFilterBlocked = True
                    End If
                End If
            End If

            ' An exact match, so combinations such as Ctrl+Shift are not blocked by this test.
            If Control.ModifierKeys = Keys.Shift Then
                _keyFilterBlocked = True
            End If
        End Sub 'QtyTextBox_KeyDown

        ''' <summary>
        ''' Only character input is suppressed. Arrows and other keys that raise no KeyPress still
        ''' act, even though KeyDown flagged them.
        ''' </summary>
        Private Sub QtyTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles QtyTextBox.KeyPress
            If _keyFilterBlocked Then
                ' Handled suppresses only this character.
                e.Handled = True
            End If
        End Sub 'QtyTextBox_KeyPress


        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me._components = New System.ComponentModel.Container()
            Me.RoleGroupBox2 = New GroupBox()
            Me.SearchTextLabel = New Label()
            Me.PagesSecurityInfoTip = New InfoIconControl()
            Me.PatternTextBox = New TextBox()
            Me.QtyTextBox = New TextBox()
            Me.QtyLabel = New Label()
            Me.OkButton = New Button()
            Me.ContentPanel = New Panel()
            Me.HeaderInfoTip = New InfoIconControl()
            Me.InactiveInfoTip = New InfoIconControl()
            Me.FooterPanel = New Panel()
            Me.FooterInfoTip = New InfoIconControl()
            Me.SelectedOnlyCheckBox = New CheckBox()
            Me.FooterInfoLabel = New Label()
            Me.InactivePanel = New Panel()
            Me.UnsecurableTagLabel = New Label()
            Me.SecurityNotConfiguredLabel = New Label()
            Me.PermissionsLabel = New Label()
            Me.SuspendLayout()
            '
            'RoleGroupBox2
            '
            Me.RoleGroupBox2.Name = "RoleGroupBox2"
            Me.RoleGroupBox2.Location = New System.Drawing.Point(8, 8)
            Me.RoleGroupBox2.Size = New System.Drawing.Size(320, 96)
            Me.RoleGroupBox2.TabIndex = 0
            Me.RoleGroupBox2.Text = "Role Group Box2"
            Me.Controls.Add(Me.RoleGroupBox2)
            '
            'SearchTextLabel
            '
            Me.SearchTextLabel.Name = "SearchTextLabel"
            Me.SearchTextLabel.Location = New System.Drawing.Point(8, 110)
            Me.SearchTextLabel.Size = New System.Drawing.Size(320, 20)
            Me.SearchTextLabel.TabIndex = 1
            Me.SearchTextLabel.Text = "Search Text"
            Me.Controls.Add(Me.SearchTextLabel)
            '
            'PagesSecurityInfoTip
            '
            Me.PagesSecurityInfoTip.Name = "PagesSecurityInfoTip"
            Me.PagesSecurityInfoTip.Location = New System.Drawing.Point(8, 136)
            Me.PagesSecurityInfoTip.Size = New System.Drawing.Size(16, 16)
            Me.PagesSecurityInfoTip.TabIndex = 2
            Me.Controls.Add(Me.PagesSecurityInfoTip)
            '
            'PatternTextBox
            '
            Me.PatternTextBox.Name = "PatternTextBox"
            Me.PatternTextBox.Location = New System.Drawing.Point(8, 158)
            Me.PatternTextBox.Size = New System.Drawing.Size(320, 20)
            Me.PatternTextBox.TabIndex = 3
            Me.Controls.Add(Me.PatternTextBox)
            '
            'QtyTextBox
            '
            Me.QtyTextBox.Name = "QtyTextBox"
            Me.QtyTextBox.Location = New System.Drawing.Point(8, 184)
            Me.QtyTextBox.Size = New System.Drawing.Size(320, 20)
            Me.QtyTextBox.TabIndex = 4
            Me.Controls.Add(Me.QtyTextBox)
            '
            'QtyLabel
            '
            Me.QtyLabel.Name = "QtyLabel"
            Me.QtyLabel.Location = New System.Drawing.Point(8, 210)
            Me.QtyLabel.Size = New System.Drawing.Size(320, 20)
            Me.QtyLabel.TabIndex = 5
            Me.QtyLabel.Text = "Qty"
            Me.Controls.Add(Me.QtyLabel)
            '
            'OkButton
            '
            Me.OkButton.Name = "OkButton"
            Me.OkButton.Location = New System.Drawing.Point(8, 236)
            Me.OkButton.Size = New System.Drawing.Size(90, 24)
            Me.OkButton.TabIndex = 6
            Me.OkButton.Text = "Ok"
            Me.Controls.Add(Me.OkButton)
            '
            'ContentPanel
            '
            Me.ContentPanel.Name = "ContentPanel"
            Me.ContentPanel.Location = New System.Drawing.Point(8, 266)
            Me.ContentPanel.Size = New System.Drawing.Size(320, 96)
            Me.ContentPanel.TabIndex = 7
            Me.Controls.Add(Me.ContentPanel)
            '
            'HeaderInfoTip
            '
            Me.HeaderInfoTip.Name = "HeaderInfoTip"
            Me.HeaderInfoTip.Location = New System.Drawing.Point(8, 368)
            Me.HeaderInfoTip.Size = New System.Drawing.Size(16, 16)
            Me.HeaderInfoTip.TabIndex = 8
            Me.Controls.Add(Me.HeaderInfoTip)
            '
            'InactiveInfoTip
            '
            Me.InactiveInfoTip.Name = "InactiveInfoTip"
            Me.InactiveInfoTip.Location = New System.Drawing.Point(8, 390)
            Me.InactiveInfoTip.Size = New System.Drawing.Size(16, 16)
            Me.InactiveInfoTip.TabIndex = 9
            Me.Controls.Add(Me.InactiveInfoTip)
            '
            'FooterPanel
            '
            Me.FooterPanel.Name = "FooterPanel"
            Me.FooterPanel.Location = New System.Drawing.Point(8, 412)
            Me.FooterPanel.Size = New System.Drawing.Size(320, 96)
            Me.FooterPanel.TabIndex = 10
            Me.Controls.Add(Me.FooterPanel)
            '
            'FooterInfoTip
            '
            Me.FooterInfoTip.Name = "FooterInfoTip"
            Me.FooterInfoTip.Location = New System.Drawing.Point(8, 514)
            Me.FooterInfoTip.Size = New System.Drawing.Size(16, 16)
            Me.FooterInfoTip.TabIndex = 11
            Me.Controls.Add(Me.FooterInfoTip)
            '
            'SelectedOnlyCheckBox
            '
            Me.SelectedOnlyCheckBox.Name = "SelectedOnlyCheckBox"
            Me.SelectedOnlyCheckBox.Location = New System.Drawing.Point(8, 536)
            Me.SelectedOnlyCheckBox.Size = New System.Drawing.Size(320, 20)
            Me.SelectedOnlyCheckBox.TabIndex = 12
            Me.SelectedOnlyCheckBox.Text = "Selected Only"
            Me.Controls.Add(Me.SelectedOnlyCheckBox)
            '
            'FooterInfoLabel
            '
            Me.FooterInfoLabel.Name = "FooterInfoLabel"
            Me.FooterInfoLabel.Location = New System.Drawing.Point(8, 562)
            Me.FooterInfoLabel.Size = New System.Drawing.Size(320, 20)
            Me.FooterInfoLabel.TabIndex = 13
            Me.FooterInfoLabel.Text = "Footer Info"
            Me.Controls.Add(Me.FooterInfoLabel)
            '
            'InactivePanel
            '
            Me.InactivePanel.Name = "InactivePanel"
            Me.InactivePanel.Location = New System.Drawing.Point(8, 588)
            Me.InactivePanel.Size = New System.Drawing.Size(320, 96)
            Me.InactivePanel.TabIndex = 14
            Me.Controls.Add(Me.InactivePanel)
            '
            'UnsecurableTagLabel
            '
            Me.UnsecurableTagLabel.Name = "UnsecurableTagLabel"
            Me.UnsecurableTagLabel.Location = New System.Drawing.Point(8, 690)
            Me.UnsecurableTagLabel.Size = New System.Drawing.Size(320, 20)
            Me.UnsecurableTagLabel.TabIndex = 15
            Me.UnsecurableTagLabel.Text = "Unsecurable Tag"
            Me.Controls.Add(Me.UnsecurableTagLabel)
            '
            'SecurityNotConfiguredLabel
            '
            Me.SecurityNotConfiguredLabel.Name = "SecurityNotConfiguredLabel"
            Me.SecurityNotConfiguredLabel.Location = New System.Drawing.Point(8, 716)
            Me.SecurityNotConfiguredLabel.Size = New System.Drawing.Size(320, 20)
            Me.SecurityNotConfiguredLabel.TabIndex = 16
            Me.SecurityNotConfiguredLabel.Text = "Security Not Configured"
            Me.Controls.Add(Me.SecurityNotConfiguredLabel)
            '
            'PermissionsLabel
            '
            Me.PermissionsLabel.Name = "PermissionsLabel"
            Me.PermissionsLabel.Location = New System.Drawing.Point(8, 742)
            Me.PermissionsLabel.Size = New System.Drawing.Size(320, 20)
            Me.PermissionsLabel.TabIndex = 17
            Me.PermissionsLabel.Text = "Permissions"
            Me.Controls.Add(Me.PermissionsLabel)
            '
            'PageSecurityForm
            '
            Me.SecuritySettings = New SecuritySettings()
            Me.SecuritySettings.Name = "SecuritySettings"
            Me.SecuritySettings.Location = New System.Drawing.Point(8, 768)
            Me.SecuritySettings.Size = New System.Drawing.Size(320, 96)
            Me.Controls.Add(Me.SecuritySettings)
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 640)
            Me.Name = "PageSecurityForm"
            Me.ResumeLayout(False)
        End Sub
    End Class 'PageSecurityForm
End Namespace
