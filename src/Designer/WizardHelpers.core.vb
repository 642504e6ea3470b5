Imports BaseClasses.Utils

Namespace Designer

Partial Friend Class WizardHelpers

    ''' <summary>
    ''' True when a node of the namespace (the parts between dots and underscores) is a reserved
    ''' word of the designer's list, whatever its case: "MyCompany.Class.Orders" contains one.
    ''' </summary>
    Friend Shared Function ContainsReservedWord(ByVal appNameSpace As String) As Boolean
        For Each node As String In appNameSpace.Split("."c, "_"c)
            If node <> "" AndAlso ReservedWords.Instance.IsReserved(node) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' True when the column's value is entered on a page that adds a record: the database does
    ''' not fill it (identity or computed) and it is not read-only.
    ''' </summary>
    Friend Shared Function IsAddRecordNode(ByVal column As Schema.ColumnDefinition) As Boolean
        Return Not IsColumnFlagSet(column, Definition.columnTags.IDENTITY) AndAlso _
               Not IsColumnFlagSet(column, Definition.columnTags.COMPUTED_IN_DB) AndAlso _
               Not IsColumnFlagSet(column, Definition.columnTags.READ_ONLY)
    End Function

    Private Shared Function IsColumnFlagSet(ByVal column As Schema.ColumnDefinition, ByVal tag As Definition.columnTags) As Boolean
        Return StringUtils.InvariantUCase(Definition.ReadColumnTag(column.Element, tag)) = "Y"
    End Function

    ''' <summary>
    ''' The field list of a table for a page's panel: one entry per column of the table, in its
    ''' order, with the pages its record buttons lead to. With addDefaults each field and its
    ''' label are shown, and a field is editable when its value is entered on an add page (only
    ''' for an editing page, forEditPage). columnInfo is the foreign key linking the table to its
    ''' parent record, for a table shown below one.
    ''' </summary>
    Friend Shared Function GetTablePropertiesList(ByVal tableDefinition As Schema.TableDefinition2, ByVal buttonActions As ButtonActionCatalog, ByVal columnInfo As Schema.ColumnInfo, ByVal forEditPage As Boolean, ByVal addDefaults As Boolean, ByVal dataCache As Schema.ApplicationDataCache) As TablePropertiesList
        Dim list As New TablePropertiesList()
        list.TableDef = tableDefinition
        list.TableName = tableDefinition.GetTableName()
        list.SchemaMgr = dataCache
        list.OneToManyForeignKey = columnInfo
        list.EditPageURL = PanelBuilder.GetEditPageRedirectURL(list.TableName, "Edit", "Record")
        list.NewPageURL = PanelBuilder.GetNewPageRedirectURL(list.TableName, "Add", "Record")
        list.ViewPageURL = PanelBuilder.GetViewPageRedirectURL(list.TableName, "Show", "Record")
        For Each column As Schema.ColumnDefinition In tableDefinition.ColumnDefinitions
            Dim field As New TableProperties()
            field.FieldName = column.FieldName
            field.DisplayName = column.DisplayName
            If addDefaults Then
                field.ShowField = True
                field.ShowLabel = True
                field.Editable = forEditPage AndAlso IsAddRecordNode(column)
            End If
            list.AddTableProperties(field)
        Next
        Return list
    End Function

End Class

End Namespace
