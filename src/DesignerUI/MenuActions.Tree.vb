Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement

Namespace DesignerUI

    Partial Friend NotInheritable Class MenuActions

        ''' <summary>
        ''' Include Table: links the database table selected in the Application Explorer (its
        ''' node's Tag is the table name, the connection node above it holds the connection name)
        ''' into the application, as read from the database now.
        ''' </summary>
        Friend Shared Sub IncludeTable()
            Dim frmMain As Main.MainForm = Main.MainForm.Instance
            ' TryCast yields Nothing when the selection is not a TypedTreeNode, so with no
            ' selection, another node kind or an untagged node nothing happens and nothing is
            ' posted.
            Dim tableNode As TypedTreeNode = TryCast(frmMain.objTreeView.SelectedNode, TypedTreeNode)
            If IsNothing(tableNode) OrElse IsNothing(tableNode.Tag) Then
                Return
            End If
            Dim connectionNode As TreeNode = tableNode.Parent
            ' Intermediate nodes, such as group nodes, are climbed past until a TypedTreeNode of
            ' type DatabaseConnection is met; reaching the root without one ends the action
            ' silently.
            Do While Not IsNothing(connectionNode) AndAlso Not (TypeOf connectionNode Is TypedTreeNode AndAlso CType(connectionNode, TypedTreeNode).NodeType = TypedTreeNode.TreeNodeType.DatabaseConnection)
                connectionNode = connectionNode.Parent
            Loop
            If IsNothing(connectionNode) Then
                Return
            End If
            Dim connectionName As String = CStr(connectionNode.Tag)
            ' Nothing here means the tree names a connection the application's connection manager
            ' does not know, so a warning is posted and nothing is linked.
            Dim connection As BaseClasses.Configuration.DatabaseConnection = New DatabaseConnectionManager().GetConnection(connectionName)
            If IsNothing(connection) Then
                Post(MessageHub.MessageLevel.Warning, "The application has no database connection named " & connectionName & ".")
                Return
            End If
            Dim tableName As String = CStr(tableNode.Tag)
            Dim definition As XmlTableDefinition
            ' A read failure and a missing table both end with a warning, so the schema manager is
            ' changed only when a definition was actually read.
            Try
                definition = SchemaManager.GetTableSchema(tableName, connectionName, connection)
            Catch ex As Exception
                Post(MessageHub.MessageLevel.Warning, "Unable to read table " & tableName & " from database " & connection.DatabaseName & ". " & ex.Message)
                Return
            End Try
            If IsNothing(definition) Then
                Post(MessageHub.MessageLevel.Warning, "Table " & tableName & " does not exist in database " & connection.DatabaseName & ".")
                Return
            End If
            ' The definition is linked before the Added event is raised, so the event's handlers
            ' run after the table is linked.
            Common.SchemaMgr.Link(definition)
            frmMain.MainEntityChangeHandler.RaiseEntityChangeEvent(frmMain, New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.Table, EntityChangeEventArgs.EntityAction.Added, tableName, True))
            Post(MessageHub.MessageLevel.Success, "Table " & tableName & " was included in the application.")
        End Sub

        ''' <summary>Allow Editing: switches editing in the Application Explorer on or off.</summary>
        Friend Shared Sub AllowEditing()
            With Main.MainForm.Instance.objTreeView
                ' The flag is flipped from its current value and the menu check mark is copied
                ' from the result, so both show the same state after each call.
                .AllowEditing = Not .AllowEditing
                .miAllowEditing.Checked = .AllowEditing
            End With
        End Sub

    End Class

End Namespace
