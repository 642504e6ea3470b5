' Backs a permissions panel whose adUserGroups tree holds groups as children of top-level nodes
' and records ticked children in m_selectedGroups as "parent/child" keys. Mouse presses on the
' tree set m_hasChanged unless ignoreTreeViewCheckChanges is set. The node click handler acts only
' once m_isInitialized is True and keeps parent ticks, child ticks and the key list consistent.
' Shared helpers find or add tree nodes by their text and add four reserved role nodes when they
' are missing. ExtractRoles reads the <WUG> section of a stored tag string, and
' DistinguishingDomainNames splits an LDAP path into lowered name parts.
Namespace DesignerUI

    Partial Public Class IronDataAccessPermissions

        ''' <summary>
        ''' Shared, created once as an empty list; every instance of the panel reads and changes the
        ''' same list.
        ''' </summary>
        Public Shared Property RoleItems() As New List(Of RoleItem)

        ''' <summary>
        ''' When True, the mouse handler leaves m_hasChanged alone; it does not affect the node
        ''' click handler.
        ''' </summary>
        Private ignoreTreeViewCheckChanges As Boolean
        Private m_hasChanged As Boolean
        ''' <summary>
        ''' Keys are built from node Text as "parent/child", e.g. "Sales/Managers"; the list must
        ''' exist before m_isInitialized is True.
        ''' </summary>
        Private m_selectedGroups As List(Of String)
        Private m_isInitialized As Boolean
        Private m_currentRoles As String
        Private m_permissionName As String
        Private m_schemaInterface As GalvaVik.Designer.SchemaManagement.SchemaManager
        Private m_routesNavigator As GalvaVik.Designer.ApplicationNavigator
        Private m_controlHeight As Integer
        Private m_controlWidth As Integer
        Private m_dataBase As BaseClasses.Configuration.DatabaseConnection

        Public Overrides ReadOnly Property IsInitialized() As Boolean
            Get
                Return m_isInitialized
            End Get
        End Property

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

        ''' <summary>
        ''' 0 means unset and yields 272; ControlWidth below follows the same rule with 225.
        ''' </summary>
        Private Property ControlHeight() As Integer
            Get
                If m_controlHeight = 0 Then
                    Return 272
                End If
                Return m_controlHeight
            End Get
            Set(value As Integer)
                m_controlHeight = value
            End Set
        End Property

        Private Property ControlWidth() As Integer
            Get
                If m_controlWidth = 0 Then
                    Return 225
                End If
                Return m_controlWidth
            End Get
            Set(value As Integer)
                m_controlWidth = value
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
        ''' Always True for this panel.
        ''' </summary>
        Private ReadOnly Property BlankHelpWhenHidden() As Boolean
            Get
                Return True
            End Get
        End Property

        Private Function DistinguishingDomainNames(ByVal ouString As String) As List(Of String)
            Dim colon As Char() = New Char(0) {";"c}
            Dim peroid As Char() = New Char(1) {"."c, ","c}
            Dim forwardslash As Char() = New Char(0) {"/"c}
            Dim results As New List(Of String)()
            If ouString Is Nothing Then
                Return results
            End If
            If ouString = "" Then
                Return results
            End If
            Dim indexLDAP As Integer = ouString.IndexOf("LDAP://")
            If indexLDAP = -1 Then
                Return results
            End If
            Dim ouArray As String() = ouString.Substring(indexLDAP + 7).Split(forwardslash, StringSplitOptions.RemoveEmptyEntries)
            If ouArray(0).ToLower().Contains("dc=") Then
                Dim domainArray As String() = ouArray(0).ToLower().Split(peroid, StringSplitOptions.RemoveEmptyEntries)
                Dim noOfDc As Integer = 0
                For Each fqdn As String In domainArray
                    If fqdn.Contains("dc=") Then
                        noOfDc = noOfDc + 1
                    End If
                Next
                If noOfDc > 1 Then
                    For Each fqdn As String In domainArray
                        If fqdn.Contains("dc=") Then
                            Dim distinguishingName As String = fqdn.Substring(fqdn.IndexOf("dc=") + 3).ToLower()
                            If noOfDc > 1 Then
                                results.Add(distinguishingName)
                            End If
                            ' Counting down means the final dc= part arrives with noOfDc at 1 and
                            ' is skipped.
                            noOfDc = noOfDc - 1
                        End If
                    Next
                End If
            ElseIf ouArray(0).ToLower().Contains(".") Then
                Dim fqDomName As String() = ouArray(0).ToLower().Split(peroid, StringSplitOptions.RemoveEmptyEntries)
                For count As Integer = 0 To fqDomName.Length - 2
                    results.Add(fqDomName(count).ToLower())
                Next
                ' The second segment's dc= parts are added by the same all-but-last rule, skipping
                ' names already present; in the example above the result stays "corp", "example".
                If ouArray.Length = 2 Then
                    Dim fqGroupName As String() = ouArray(1).ToLower().Split(peroid, StringSplitOptions.RemoveEmptyEntries)
                    Dim noOfDc As Integer = 0
                    For Each fqdn As String In fqGroupName
                        If fqdn.Contains("dc=") Then
                            noOfDc = noOfDc + 1
                        End If
                    Next
                    If noOfDc > 1 Then
                        For Each fqdn As String In fqGroupName
                            If fqdn.Contains("dc=") Then
                                Dim distinguishingName As String = fqdn.Substring(fqdn.IndexOf("dc=") + 3).ToLower()
                                If Not results.Contains(distinguishingName) And noOfDc > 1 Then
                                    results.Add(distinguishingName)
                                End If
                                noOfDc = noOfDc - 1
                            End If
                        Next
                    End If
                End If
            End If
            Return results
        End Function

        ''' <summary>
        ''' Returns the existing child with that Text, or adds one at the end and returns it, so
        ''' repeated calls never create duplicates at this level.
        ''' </summary>
        Public Shared Function EnsureChildNodeExists(ByRef parentNodes As TreeNodeCollection, ByVal childName As String) As TreeNode
            Dim childNode As TreeNode = FindNode(parentNodes, childName)
            If IsNothing(childNode) Then
                childNode = New TreeNode(childName)
                parentNodes.Add(childNode)
            End If
            Return childNode
        End Function

        ''' <summary>
        ''' Searches the direct children only, without recursing; the first node whose Text equals
        ''' nodeText wins, and Nothing is returned when none does.
        ''' </summary>
        Public Shared Function FindNode(ByRef nodes As TreeNodeCollection, ByVal nodeText As String) As TreeNode
            For Each node As TreeNode In nodes
                If node.Text = nodeText Then
                    Return node
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Adds the four reserved top-level nodes in this order, but only the missing ones; nodes
        ''' that already exist keep their positions.
        ''' </summary>
        Private Sub EnsureReservedRolesExist(ByRef groups As TreeNodeCollection)
            EnsureChildNodeExists(groups, "Everyone")
            EnsureChildNodeExists(groups, "Signed-in users")
            EnsureChildNodeExists(groups, "Not signed-in users")
            EnsureChildNodeExists(groups, "No one")
        End Sub

        Public Overrides Sub Cleanup()

        End Sub

        ''' <summary>
        ''' Any mouse press on the tree counts as a change unless ignoreTreeViewCheckChanges is set.
        ''' </summary>
        Private Sub adUserGroups_MouseDown(sender As Object, e As MouseEventArgs) Handles adUserGroups.MouseDown
            If Not ignoreTreeViewCheckChanges Then
                m_hasChanged = True
            End If
        End Sub

        Private Sub adUserGroups_KeyDown(sender As Object, e As EventArgs) Handles adUserGroups.KeyDown

        End Sub

        ''' <summary>
        ''' Text without &lt;WUG&gt; always gives "", with no untagged fallback. E.g.
        ''' "&lt;WUG&gt;Sales/Managers&lt;/WUG&gt;" gives "Sales/Managers"; a missing or misplaced
        ''' close tag makes the section run to the end.
        ''' </summary>
        Public Overrides Function ExtractRoles(ByVal taggedRoles As String) As String
            If taggedRoles.IndexOf("<WUG>") = -1 Then
                Return ""
            End If
            Dim startIndex As Integer = taggedRoles.IndexOf("<WUG>") + "<WUG>".Length
            Dim endIndex As Integer = taggedRoles.IndexOf("</WUG>")
            If endIndex < startIndex Then
                endIndex = taggedRoles.Length
            End If
            Return taggedRoles.Substring(startIndex, endIndex - startIndex)
        End Function

        ' This function returns true if match is found or match tag is
        ' not given.
        ' taggedString is the string to be searched. Search is case insensitive.
        Private Function Match(ByVal taggedString As String, ByVal matchString As String) As Boolean

            ' if match tag is not specified, it is always true.
            If matchString Is Nothing OrElse matchString.Trim() = "" Then
                Return True
            End If

            ' Both strings are compared after trimming and lowering with the invariant culture.
            matchString = matchString.Trim.ToLower(System.Globalization.CultureInfo.InvariantCulture)

            ' if tagged string is nothing, its always false
            If taggedString Is Nothing OrElse taggedString.Trim() = "" Then
                Return False
            Else
                taggedString = taggedString.Trim.ToLower(System.Globalization.CultureInfo.InvariantCulture)
            End If
            ' Wildcards are recognised only at the ends: "*x*" tests Contains, "*x" EndsWith, "x*"
            ' StartsWith, and plain "x" needs an exact match. Against "domainusers", "*users" is
            ' True and "domain" is False.
            If (matchString.StartsWith("*", StringComparison.InvariantCulture)) Then

                If (matchString.Length = 1) Then
                    Return True
                End If
                If (matchString.EndsWith("*", StringComparison.InvariantCulture)) Then
                    ' "**" leaves an empty middle, so it matches any non-blank tagged string.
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

            Return False
        End Function

        ''' <summary>
        ''' The stored role text is shown unchanged.
        ''' </summary>
        Public Overrides Function GetRoleDisplayName(ByVal role As String) As String
            Return role
        End Function

        ''' <summary>
        ''' A top-level node is a parent. Unticking one unticks every child and drops each
        ''' "parent/child" key, while ticking one adds no key. Ticking a child also ticks its parent
        ''' and adds its key once; unticking a child drops the key.
        ''' </summary>
        Private Sub adUserGroups_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles adUserGroups.NodeMouseClick
            If m_isInitialized Then
                If e.Node.Parent Is Nothing Then
                    If Not e.Node.Checked Then
                        For Each childNode As TreeNode In e.Node.Nodes
                            ' Setting Checked in code does not raise NodeMouseClick, so this loop
                            ' does not re-enter the handler.
                            childNode.Checked = False
                            Dim childKey As String = e.Node.Text & "/" & childNode.Text
                            m_selectedGroups.Remove(childKey)
                        Next
                    End If
                Else
                    Dim nodeKey As String = e.Node.Parent.Text & "/" & e.Node.Text
                    If e.Node.Checked Then
                        ' The parent is ticked so that a selected child is never shown under an
                        ' unticked parent.
                        e.Node.Parent.Checked = True
                        If Not m_selectedGroups.Contains(nodeKey) Then
                            m_selectedGroups.Add(nodeKey)
                        End If
                    Else
                        m_selectedGroups.Remove(nodeKey)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Pairs a role name with a group name, both fixed when the item is constructed.
        ''' </summary>
        Public Class RoleItem
            Private m_roleName As String
            Private m_groupName As String

            Public Sub New(ByVal roleName As String, ByVal groupName As String)
                m_roleName = roleName
                m_groupName = groupName
            End Sub
        End Class

    End Class

End Namespace
