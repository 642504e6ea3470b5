' Backs a permissions panel built on CustomizedSecurityTreeView, where groups sit under top-level
' nodes and ticked children are kept in m_selectedGroups as "parent/child" keys. A mouse press on
' the tree sets m_hasChanged unless ignoreTreeViewCheckChanges is set. The node click handler runs
' only once m_isInitialized is True and ties each child's tick to its parent's tick and to its
' key. Shared helpers find or create nodes by their text and add four reserved role nodes, and
' ExtractRoles reads the <AM> section of a stored tag string.
Namespace DesignerUI
    Partial Public Class IronRoutePermissions

        ''' <summary>
        ''' When True, the mouse handler does not mark the panel changed; the node click handler
        ''' ignores this flag.
        ''' </summary>
        Private ignoreTreeViewCheckChanges As Boolean
        Private m_hasChanged As Boolean
        ''' <summary>
        ''' Keys are built from node Text, e.g. parent "Admins" and child "Editors" give
        ''' "Admins/Editors"; the list must be created before m_isInitialized is True.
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
        ''' 0 means unset and yields 272, and ControlWidth below yields 225 the same way; any
        ''' non-zero value is returned as stored.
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

        ''' <summary>
        ''' Finds a direct child by Text or appends a new one, so calling it again with the same
        ''' name returns the same node.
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
        ''' Linear search of the direct children only; the first node whose Text equals nodeText is
        ''' returned, otherwise Nothing.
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
        ''' Appends whichever of the four reserved nodes are missing, in this order, without moving
        ''' existing ones.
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
        ''' Any press on the tree marks the panel changed, even one that changes no tick.
        ''' </summary>
        Private Sub CustomizedSecurityTreeView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CustomizedSecurityTreeView.MouseDown
            If Not ignoreTreeViewCheckChanges Then
                m_hasChanged = True
            End If
        End Sub

        Private Sub CustomizedSecurityTreeView_KeyDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles CustomizedSecurityTreeView.KeyDown
        End Sub

        ''' <summary>
        ''' Returns "" when there is no &lt;AM&gt; tag. E.g. "&lt;AM&gt;Admins/Editors&lt;/AM&gt;"
        ''' gives "Admins/Editors"; taggedRoles must not be Nothing.
        ''' </summary>
        Public Overrides Function ExtractRoles(ByVal taggedRoles As String) As String
            If taggedRoles.IndexOf("<AM>") = -1 Then
                Return ""
            End If
            Dim startIndex As Integer = taggedRoles.IndexOf("<AM>") + "<AM>".Length
            Dim endIndex As Integer = taggedRoles.IndexOf("</AM>")
            ' A close tag that is missing (-1) or comes before the open tag makes the section run
            ' to the end of the string, e.g. "<AM>Admins" gives "Admins".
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

            ' The pattern is lowered with the invariant culture so the tests below ignore case.
            matchString = matchString.Trim.ToLower(System.Globalization.CultureInfo.InvariantCulture)

            ' if tagged string is nothing, its always false
            If taggedString Is Nothing OrElse taggedString.Trim() = "" Then
                Return False
            Else
                taggedString = taggedString.Trim.ToLower(System.Globalization.CultureInfo.InvariantCulture)
            End If
            ' Only a * at the start or end is a wildcard: "*x*" uses Contains, "*x" EndsWith, "x*"
            ' StartsWith and "x" an exact match. Against "admins", "adm*" is True and "*adm" is
            ' False.
            If (matchString.StartsWith("*", StringComparison.InvariantCulture)) Then

                If (matchString.Length = 1) Then
                    Return True
                End If
                If (matchString.EndsWith("*", StringComparison.InvariantCulture)) Then
                    ' With nothing between the two stars, "**" accepts any non-blank tagged
                    ' string.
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
        ''' The stored role string is used as its own display name.
        ''' </summary>
        Public Overrides Function GetRoleDisplayName(ByVal role As String) As String
            Return role
        End Function

        ''' <summary>
        ''' Does nothing until m_isInitialized is True. Unticking a top-level node clears all its
        ''' children and their keys, and ticking one adds no key. Ticking a child ticks its parent
        ''' and adds "parent/child" once.
        ''' </summary>
        Private Sub CustomizedSecurityTreeView_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles CustomizedSecurityTreeView.NodeMouseClick
            If m_isInitialized Then
                If e.Node.Parent Is Nothing Then
                    If Not e.Node.Checked Then
                        For Each childNode As TreeNode In e.Node.Nodes
                            ' Changing Checked in code does not raise NodeMouseClick, so clearing
                            ' the children here cannot loop back into this handler.
                            childNode.Checked = False
                            Dim childKey As String = e.Node.Text & "/" & childNode.Text
                            m_selectedGroups.Remove(childKey)
                        Next
                    End If
                Else
                    Dim nodeKey As String = e.Node.Parent.Text & "/" & e.Node.Text
                    If e.Node.Checked Then
                        ' The parent is ticked to match its selected child; its own tick is not
                        ' stored as a key.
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

    End Class

End Namespace
