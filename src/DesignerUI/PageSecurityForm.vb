Imports System.ComponentModel
Imports GalvaVik.Designer

Namespace DesignerUI
    Partial Friend Class PageSecurityForm
        Inherits RefreshableControlBase

        ' Fields
        Friend _refreshOnFocus As Boolean = True
        Friend _searchText As String = ""
        Friend _isInitializing As Boolean = False
        Friend _selectedOnly As Boolean = False
        Friend _patternText As String = ""
        Friend _defaultPattern As String = "a*"
        Friend _maxResults As Integer = 100
        Friend WithEvents RoleGroupBox2 As GroupBox
        Friend WithEvents SearchTextLabel As Label
        Friend WithEvents PagesSecurityInfoTip As InfoIconControl
        Friend WithEvents PatternTextBox As TextBox
        Friend WithEvents QtyTextBox As TextBox
        Friend WithEvents QtyLabel As Label
        Friend WithEvents OkButton As Button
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
        Friend _isDirty As Boolean = False
        Friend _keyFilterBlocked As Boolean = False

        ' Methods
        Friend Sub New()
            ' The flag stays raised through both setup calls and is lowered only after both
            ' return.
            _isInitializing = True
            Me.InitializeComponent()
            Me.InitializeDisplay()
            _isInitializing = False
        End Sub 'New

        ''' <summary>
        ''' Owned components are disposed only on an explicit Dispose, not during finalization.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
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
            If Me.Visible Then
                Me.LoadPageSecurity()
            End If
            Me.UpdateControlStates()
        End Sub 'PageSecurityForm_AfterRefresh

        Private Sub PageSecurityForm_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave
            Me.SavePageSecurity()
        End Sub 'PageSecurityForm_Leave

        ''' <summary>
        ''' Skipped on the designer surface so project settings are neither loaded nor saved there.
        ''' Hiding saves the edits and showing reloads them.
        ''' </summary>
        Private Sub PageSecurityForm_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
            If Not IsNothing(Me.Site) AndAlso Me.Site.DesignMode Then
                Return
            End If

            If Not Me.Visible Then
                Me.SavePageSecurity()
            Else
                Me.LoadPageSecurity()
            End If
            Me.UpdateControlStates()
        End Sub 'PageSecurityForm_VisibleChanged

        ''' <summary>
        ''' Saves only while the panel is shown, focus is inside it and _refreshOnFocus is set. The
        ''' validation is never cancelled.
        ''' </summary>
        Private Sub OnValidatingContent(ByVal sender As Object, ByVal e As CancelEventArgs)
            If Me.Visible AndAlso Me.ContainsFocus AndAlso _refreshOnFocus Then
                Me.SavePageSecurity()
            End If
        End Sub 'OnValidatingContent

        Private ReadOnly Property HasSecurityProvider() As Boolean
            Get
                Dim result As Boolean = DesignerContext.HasSecurityProviderSetting()
                Return result
            End Get
        End Property

        Private ReadOnly Property HasRolesTable() As Boolean
            Get
                Dim result As Boolean = DesignerContext.HasRolesTableOption(DesignerContext.GetApplicationShortName())
                Return result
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
                current = "<PRoles>" & current & "</PRoles>"
            ElseIf current.Trim().IndexOf("<") > 1 Then
                If current.IndexOf("<PRoles>") = -1 Then
                    current = "<PRoles>" & current.Substring(0, current.IndexOf("<")) & "</PRoles>" & current.Substring(current.IndexOf("<"))
                Else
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
                    merged = before & section & after
                Else
                    merged = current & section
                End If
            ElseIf section.IndexOf("<PRoles>") >= 0 Then
                If section.IndexOf("<PRoles>") + "<PRoles>".Length = section.IndexOf("</PRoles>") Then
                    section = ""
                End If
                If current.IndexOf("<PRoles>") >= 0 Then
                    Dim before, after As String
                    Dim startIndex As Integer = current.IndexOf("<PRoles>")
                    before = current.Substring(0, startIndex)
                    Dim endIndex As Integer = current.IndexOf("</PRoles>") + "</PRoles>".Length
                    after = current.Substring(endIndex, current.Length - endIndex)
                    merged = before & section & after
                Else
                    merged = current & section
                End If
            ElseIf section.IndexOf("<AM>") >= 0 Then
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
                    merged = current & section
                End If
            Else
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
                Dim pagePath As String = DesignerUtilities.CombinePath(definition.GetSelfAttribute("GenerateDirectory"), definition.GetSelfAttribute("Name") & ".aspx")
                Dim firstPage As String = DesignerContext.GetConfigValueKey6()
                Dim secondPage As String = DesignerContext.GetConfigValueKey7()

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
            _keyFilterBlocked = False

            If e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9 Then
                If e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9 Then
                    If e.KeyCode <> Keys.Back AndAlso e.KeyCode <> Keys.Delete Then
                        _keyFilterBlocked = True
                    End If
                End If
            End If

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
                e.Handled = True
            End If
        End Sub 'QtyTextBox_KeyPress

    End Class 'PageSecurityForm
End Namespace
