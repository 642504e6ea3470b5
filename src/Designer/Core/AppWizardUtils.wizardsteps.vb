Namespace Designer

    Partial Friend Class AppWizardUtils

        ''' <summary>
        ''' The field list a table's panel starts with: one entry per column of the table, in its
        ''' order, justified by its type. With addDefaults, and a template that shows fields, each
        ''' field and its label are shown; on an editing page (forEditPage) a field is editable
        ''' unless the database fills it or it is read-only. oneToManyForeignKey is the key tying
        ''' the table to its parent record, for a table shown below one.
        ''' </summary>
        Friend Shared Function GetDefaultTableProps(ByVal tableDef As SchemaManagement.XmlTableDefinition, ByVal template As PanelTemplate, ByVal oneToManyForeignKey As Schema.ColumnInfo, ByVal addDefaults As Boolean, ByVal forEditPage As Boolean, ByVal schemaMgr As SchemaManagement.SchemaManager) As TablePropertiesList
            Dim list As New TablePropertiesList()
            list.TableDef = New Schema.TableDefinition2(tableDef)
            list.TableName = tableDef.TableName
            If tableDef.Connection IsNot Nothing Then
                list.DatabaseServer = tableDef.Connection.DatabaseServer
                list.DatabaseName = tableDef.Connection.DatabaseName
            End If
            list.OneToManyForeignKey = oneToManyForeignKey
            Dim showDefaults As Boolean = addDefaults AndAlso (template Is Nothing OrElse template.AreFieldsSupported)
            For Each column As SchemaManagement.ColumnDefinition In tableDef.GetColumns()
                Dim field As New TableProperties()
                field.FieldName = column.FieldName
                field.DisplayName = column.DisplayName
                field.Justification = GetJustification(tableDef, column.FieldName, schemaMgr)
                If showDefaults Then
                    field.ShowField = True
                    field.ShowLabel = True
                    field.Editable = forEditPage AndAlso IsEnteredByUser(column)
                End If
                list.AddTableProperties(field)
            Next
            Return list
        End Function

        ''' <summary>False for an identity, computed or read-only column.</summary>
        Private Shared Function IsEnteredByUser(ByVal column As SchemaManagement.ColumnDefinition) As Boolean
            For Each tag As Definition.columnTags In New Definition.columnTags() {Definition.columnTags.IDENTITY, Definition.columnTags.COMPUTED_IN_DB, Definition.columnTags.READ_ONLY}
                If BaseClasses.Utils.StringUtils.InvariantUCase(Definition.ReadColumnTag(column.Element, tag)) = "Y" Then Return False
            Next
            Return True
        End Function

    End Class

End Namespace
