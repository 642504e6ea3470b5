Namespace DesignerUI

    Partial Friend Class RoleUserStep

        ''' <summary>
        ''' Starts from the application's configured role table: its role and user ID fields
        ''' become the defaults, and the table is the one the table group reopens on.
        ''' </summary>
        Private Sub SetupStep()
            For Each tableDef As Designer.SchemaManagement.XmlTableDefinition In Designer.ApplicationFunctions.GetLinkedNonVirtualTables(True)
                If Not Designer.Definition.isUserType(tableDef.Type) Then Continue For
                Dim def As Designer.Definition = tableDef.Definition
                If Not def.GetIsRoleTable Then Continue For
                DefaultRoleField = def.GetRoleRoleIDField
                DefaultUserField = def.GetRoleUserIDField
                LastRoleField = tableDef.TableName
                DbConnectionField = tableDef.Connection
                DbGroupTableField.SetLastTable(tableDef.TableName)
                DbGroupTableField.SetLastDatabase(tableDef.Connection.DatabaseName)
                DbGroupTableField.SetLastServer(tableDef.Connection.DatabaseServer)
            Next
        End Sub

        ''' <summary>Fills the table group's list of servers of the application's connections.</summary>
        Private Sub InitCategories()
            DbGroupTableField.InitializeServerList(False)
        End Sub

        ''' <summary>
        ''' Each ID box shows the field chosen so far, or the configured default while none is
        ''' chosen; the boxes can be used only while no error has been counted.
        ''' </summary>
        Private Sub UpdateWatermarks()
            RoleIdComboField.Text = If(String.IsNullOrEmpty(RoleIdField), DefaultRoleField, RoleIdField)
            UserIdComboField.Text = If(String.IsNullOrEmpty(UserIdField), DefaultUserField, UserIdField)
            RoleIdComboField.Enabled = ShowNoRoleStore()
            UserIdComboField.Enabled = ShowNoRoleStore()
        End Sub

    End Class

    Partial Friend Class CredentialsStep

        ''' <summary>Fills the table group's list of servers of the application's connections.</summary>
        Private Sub SetupStep()
            DbGroupTableField.InitializeServerList(False)
        End Sub

        ''' <summary>The field boxes are as wide as the table group above them.</summary>
        Private Sub SetControlWidths()
            UserNameComboField.Width = DbGroupTableField.Width
            PasswordComboField.Width = DbGroupTableField.Width
            UserIdComboField.Width = DbGroupTableField.Width
        End Sub

        ''' <summary>The field boxes start with the user name, password and user ID fields held by the step.</summary>
        Private Sub InitializeValues()
            UserNameComboField.Text = UserNameValue
            PasswordComboField.Text = PasswordValue
            UserIdComboField.Text = UserIdValue
        End Sub

    End Class

End Namespace
