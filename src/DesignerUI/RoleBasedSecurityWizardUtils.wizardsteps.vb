Namespace DesignerUI
    Partial Friend Class RoleBasedSecurityWizardUtils

        ''' <summary>
        ''' Fills the combo with the sorted field names of the application's linked table of that
        ''' name; a table the application has not linked gives no fields.
        ''' </summary>
        Friend Shared Sub PopulateFieldList(ByVal tableName As String, ByVal combo As ComboBox, ByVal clearList As Boolean)
            Dim fields As New ArrayList()
            Dim tableDef As Designer.SchemaManagement.XmlTableDefinition = Designer.SchemaManagement.Common.SchemaMgr.GetCurrentlyLinkedTableDefinition(tableName)
            If tableDef IsNot Nothing Then
                For Each column As Designer.SchemaManagement.ColumnDefinition In tableDef.GetColumns()
                    fields.Add(column.FieldName)
                Next
            End If
            PopulateFieldList(fields, combo, clearList, True)
        End Sub

    End Class
End Namespace
