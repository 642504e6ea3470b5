Imports System.Text.RegularExpressions
Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement

Namespace DesignerUI
    ''' <summary>
    ''' The "Grant access to:" panel of the page security step: who may open the selected pages
    ''' (everyone, signed-in users, users not signed in, no one, or the roles checked in the list),
    ''' given as the permission code a page's LoginRequired attribute holds ("", "NOT_ANONYMOUS",
    ''' "ANONYMOUS", "NO_ACCESS" or roles separated by ";").
    ''' </summary>
    Friend Class SecuritySettings
        Inherits ValueResolverControl

        Friend RoleTableDefn As XmlTableDefinition
        Friend UserTableDefn As Definition
        Friend RoleTableDBConnection As BaseClasses.Configuration.DatabaseConnection

        Friend WithEvents rbtnEveryone As New RadioButton()
        Friend WithEvents rbtnSignedIn As New RadioButton()
        Friend WithEvents rbtnNotSignedIn As New RadioButton()
        Friend WithEvents rbtnNoOne As New RadioButton()
        Friend WithEvents rbtnSpecificRoles As New RadioButton()
        Friend WithEvents lbxRoles As New CheckedListBox()

        Public Sub New()
            MyBase.New()
            Dim top As Integer = 0
            For Each button As RadioButton In New RadioButton() {rbtnEveryone, rbtnSignedIn, rbtnNotSignedIn, rbtnNoOne, rbtnSpecificRoles}
                button.Location = New Point(0, top)
                button.Size = New Size(280, 20)
                top += 22
                Me.Controls.Add(button)
            Next
            rbtnEveryone.Text = "Everyone"
            rbtnSignedIn.Text = "Signed-in users"
            rbtnNotSignedIn.Text = "Not signed-in users"
            rbtnNoOne.Text = "No one"
            rbtnSpecificRoles.Text = "Signed-in users with these roles:"
            lbxRoles.Location = New Point(16, top)
            lbxRoles.Size = New Size(264, 120)
            lbxRoles.CheckOnClick = True
            lbxRoles.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            Me.Controls.Add(lbxRoles)
            rbtnEveryone.Checked = True
            lbxRoles.Enabled = False
        End Sub

        ''' <summary>The page's permission code from its layout HTML.</summary>
        Friend Overrides Function ResolveValue(ByVal htmlText As String) As String
            If htmlText Is Nothing Then Return ""
            Dim tag As Match = Regex.Match(htmlText, "<BaseClasses:BasePageSettings\b[^>]*>", RegexOptions.IgnoreCase)
            If Not tag.Success Then Return ""
            Dim value As Match = Regex.Match(tag.Value, "\bLoginRequired\s*=\s*""([^""]*)""", RegexOptions.IgnoreCase)
            If Not value.Success Then Return ""
            Return value.Groups(1).Value
        End Function

        ''' <summary>
        ''' Starts at Everyone; the sign-in choices need no table, the role choice needs a user
        ''' table and a roles table.
        ''' </summary>
        Friend Sub InitializeRadioButtons()
            Dim hasUsers As Boolean = UserTableDefn IsNot Nothing
            rbtnSignedIn.Enabled = True
            rbtnNotSignedIn.Enabled = True
            rbtnSpecificRoles.Enabled = hasUsers AndAlso RoleTableDefn IsNot Nothing
            rbtnEveryone.Checked = True
        End Sub

        ''' <summary>
        ''' Lists the roles of the roles table (the distinct values of its role field), unchecked.
        ''' The list stays empty when the table cannot be read.
        ''' </summary>
        Friend Sub InitializeRolesList()
            lbxRoles.Items.Clear()
            If RoleTableDefn Is Nothing OrElse RoleTableDBConnection Is Nothing Then Return
            Dim roleField As String = RoleTableDefn.RoleRoleId
            If roleField Is Nothing OrElse roleField = "" Then Return
            ' Read through the connection of the roles table, as the wizard reads its schema.
            Dim provider As SchemaProvider = SchemaProvider.ForConnection(RoleTableDBConnection)
            If provider Is Nothing Then Return
            Try
                provider.Initialize()
                lbxRoles.Items.AddRange(provider.Reader.GetColumnValues(RoleTableDefn.TableName, roleField).ToArray())
            Catch ex As Exception
                lbxRoles.Items.Clear()
            Finally
                provider.Uninitialize()
            End Try
        End Sub

        ''' <summary>The permission code of the current choice.</summary>
        Friend Function GetRequiredRolesFromUI() As String
            If rbtnNoOne.Checked Then Return "NO_ACCESS"
            If rbtnSignedIn.Checked Then Return "NOT_ANONYMOUS"
            If rbtnNotSignedIn.Checked Then Return "ANONYMOUS"
            If rbtnSpecificRoles.Checked Then
                Dim roles As New ArrayList()
                For Each role As Object In lbxRoles.CheckedItems
                    roles.Add(role.ToString())
                Next
                ' No role checked grants no one.
                If roles.Count = 0 Then Return "NO_ACCESS"
                Return String.Join(";", CType(roles.ToArray(GetType(String)), String()))
            End If
            Return ""
        End Function

        ''' <summary>How a role of a permission code is shown: its name.</summary>
        Friend Function GetCustomRoleDisplayName(ByVal role As String) As String
            Return role
        End Function

        Private Sub rbtnSpecificRoles_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbtnSpecificRoles.CheckedChanged
            lbxRoles.Enabled = rbtnSpecificRoles.Checked
        End Sub

    End Class
End Namespace
