Namespace DesignerUI
    ''' <summary>
    ''' Base of the permission panels (routes, controls, data access): each reads the roles of a
    ''' tagged permission value and shows who is granted access, against the application's schema,
    ''' navigator and database.
    ''' </summary>
    Public MustInherit Class IronSecurityPermissionsBase
        Inherits System.Windows.Forms.UserControl

        Public MustOverride ReadOnly Property IsInitialized() As Boolean
        Public MustOverride Property HasChanged() As Boolean
        Public MustOverride Property SchemaInterface() As GalvaVik.Designer.SchemaManagement.SchemaManager
        Public MustOverride Property RoutesNavigator() As GalvaVik.Designer.ApplicationNavigator
        Public MustOverride Property Database() As BaseClasses.Configuration.DatabaseConnection

        ''' <summary>The roles inside the panel's tag of a permission value.</summary>
        Public MustOverride Function ExtractRoles(ByVal taggedRoles As String) As String

        ''' <summary>Releases what the panel loaded; nothing by default.</summary>
        Public Overridable Sub Cleanup()
        End Sub

        ''' <summary>How a role is shown; its own name by default.</summary>
        Public Overridable Function GetRoleDisplayName(ByVal role As String) As String
            Return role
        End Function

    End Class
End Namespace
