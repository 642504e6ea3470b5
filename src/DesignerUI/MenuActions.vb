Imports System.IO
Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement

Namespace DesignerUI

    ''' <summary>
    ''' Tools > Synchronize Database Schema and the Application Explorer's relink items: the tables
    ''' linked into the application are compared with their databases, and the changes found are
    ''' taken into the application's table definitions. Results go to the output area.
    ''' </summary>
    Partial Friend NotInheritable Class MenuActions

        ' The linked tables whose database table differs from their definition, as found by the
        ' last scan.
        Private Shared ReadOnly _changedTables As New ArrayList()

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Scan Only: reads every linked table from its database and reports each one that has
        ''' changed or is gone. Custom queries have no table of their own and are skipped.
        ''' </summary>
        Friend Shared Sub ScanForChanges()
            Dim schema As SchemaManager = Common.SchemaMgr
            schema.ClearScannedTables()
            _changedTables.Clear()
            For Each linked As XmlTableDefinition In schema.GetCurrentlyLinkedTableDefinitions()
                If linked.Connection Is Nothing OrElse linked.Type = Definition.TABLETYPES.VIRTUAL Then
                    Continue For
                End If
                Dim scanned As TableSchemaManager
                Try
                    scanned = schema.ScanTable(linked.TableName, linked.Connection)
                Catch ex As Exception
                    Post(MessageHub.MessageLevel.Warning, "Unable to read table " & linked.TableName & " from database " & linked.Connection.DatabaseName & ". " & ex.Message)
                    Continue For
                End Try
                If scanned Is Nothing Then
                    Post(MessageHub.MessageLevel.Warning, "Table " & linked.TableName & " no longer exists in database " & linked.Connection.DatabaseName & ".")
                ElseIf Not SameColumns(linked, scanned.TableDefintionAccordingToSchema) Then
                    _changedTables.Add(linked)
                    Post(MessageHub.MessageLevel.Information, "Table " & linked.TableName & " has changed in database " & linked.Connection.DatabaseName & ".")
                End If
            Next
            If _changedTables.Count = 0 Then
                Post(MessageHub.MessageLevel.Success, "No database schema changes were found.")
            End If
        End Sub

        ''' <summary>
        ''' Takes the database's version of each table the last scan found changed (with tableName,
        ''' of that table only): its definition file is rewritten and the new definition is linked
        ''' in place of the old one.
        ''' </summary>
        Friend Shared Sub AcceptChanges(Optional ByVal tableName As String = Nothing)
            Dim schema As SchemaManager = Common.SchemaMgr
            Dim anyAccepted As Boolean = False
            For Each linked As XmlTableDefinition In _changedTables.ToArray()
                If Not IsNothing(tableName) AndAlso Not String.Equals(linked.TableName, tableName, StringComparison.OrdinalIgnoreCase) Then
                    Continue For
                End If
                Dim scanned As TableSchemaManager = schema.GetCachedTableSchemaManager(linked.Connection.DatabaseServer, linked.Connection.DatabaseName, linked.TableName)
                If scanned Is Nothing Then
                    Continue For
                End If
                Dim accepted As XmlTableDefinition = scanned.TableDefintionAccordingToSchema
                KeepVirtualKeys(linked, accepted)
                If Not IsNothing(linked.FilePath) Then
                    File.WriteAllText(linked.FilePath, accepted.Definition.DefinitionElement.OuterXml)
                    accepted = New XmlTableDefinition(linked.FilePath)
                    accepted.Connection = linked.Connection
                End If
                schema.Link(accepted)
                _changedTables.Remove(linked)
                Post(MessageHub.MessageLevel.Success, "The changes to table " & linked.TableName & " were accepted.")
                anyAccepted = True
            Next
            If Not anyAccepted Then
                Post(MessageHub.MessageLevel.Information, "No database schema changes to accept were found. Scan for changes first.")
            End If
        End Sub

        ''' <summary>
        ''' The keys set in the designer (virtual primary and foreign keys) stay with the columns
        ''' the database still has.
        ''' </summary>
        Private Shared Sub KeepVirtualKeys(ByVal linked As XmlTableDefinition, ByVal accepted As XmlTableDefinition)
            For Each column As ColumnDefinition In linked.GetColumns()
                Dim target As ColumnDefinition = accepted.GetColumnByAnyName(column.DisplayName)
                If IsNothing(target) Then
                    Continue For
                End If
                If column(DefinitionDocument.DataSources.User) Then
                    target(DefinitionDocument.DataSources.User) = True
                    target.PrimaryKey = column.PrimaryKey
                End If
                For Each key As ForeignKey In column.GetForeignKeys(True, ForeignKey.ForeignKeyType.Implicit)
                    If key.IsVirtual Then
                        Dim keyColumn As ForeignKeyColumn = CType(key.Columns(0), ForeignKeyColumn)
                        target.SetForeignKey(key.Name, key.ParentTable, key.ParentOwner, key.KeyType, keyColumn.ParentColumn, keyColumn.ParentColumn)
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' The same columns in the same order, each with the same name, type, length and primary
        ''' key flag (unless the user set the key in the designer). Names are compared without regard to case.
        ''' </summary>
        Private Shared Function SameColumns(ByVal linked As XmlTableDefinition, ByVal scanned As XmlTableDefinition) As Boolean
            Dim linkedColumns() As ColumnDefinition = linked.GetColumns()
            Dim scannedColumns() As ColumnDefinition = scanned.GetColumns()
            If linkedColumns.Length <> scannedColumns.Length Then
                Return False
            End If
            For i As Integer = 0 To linkedColumns.Length - 1
                Dim a As ColumnDefinition = linkedColumns(i)
                Dim b As ColumnDefinition = scannedColumns(i)
                If Not String.Equals(a.DisplayName, b.DisplayName, StringComparison.OrdinalIgnoreCase) OrElse _
                   a.Type <> b.Type OrElse (a.PrimaryKey <> b.PrimaryKey AndAlso Not a(DefinitionDocument.DataSources.User)) OrElse _
                   Definition.ReadColumnTag(a.Element, Definition.columnTags.LENGTH_SET) <> Definition.ReadColumnTag(b.Element, Definition.columnTags.LENGTH_SET) Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' The table of the node selected in the Application Explorer: the table its definition
        ''' file holds, or the table a database node names. Nothing when no table is selected.
        ''' </summary>
        Friend Shared Function GetSelectedTableName() As String
            Dim node As TypedTreeNode = Main.MainForm.Instance.objTreeView.FindSelectedNode()
            If IsNothing(node) OrElse IsNothing(node.Tag) Then
                Return Nothing
            End If
            Dim tag As String = CStr(node.Tag)
            If File.Exists(tag) Then
                If Not tag.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then
                    Return Nothing
                End If
                Return New XmlTableDefinition(tag).TableName
            End If
            If node.NodeType = TypedTreeNode.TreeNodeType.DatabaseTable Then
                Return tag
            End If
            Return Nothing
        End Function

        Private Shared Sub Post(ByVal level As MessageHub.MessageLevel, ByVal message As String)
            MessageHub.PostMessage(level, message, MessageHub.MessagePriority.Normal, False)
        End Sub

    End Class

End Namespace
