Namespace Designer
    Partial Friend Class TemplateGenerator

        ''' <summary>The record classes of the table (RecordBase and Record templates), for a query as for a table.</summary>
        Friend Sub GenerateRecordClass()
            SearchAndReplace_QueryRecordTemplate()
            SearchAndReplace_RecordTemplate()
        End Sub

        ''' <summary>The embedded definition class every other class of the table builds on (TableAccessDefinition template).</summary>
        Friend Sub GenerateBaseClass()
            SearchAndReplace_TableDefTemplate()
        End Sub

        ''' <summary>The table access classes (TableAccessBase and TableAccess templates).</summary>
        Friend Sub GenerateTableClass()
            SearchAndReplace_TableAccessTemplate()
        End Sub

        ''' <summary>The SQL access classes, the table as the database shows it (SqlAccessBase and SqlAccess templates).</summary>
        Friend Sub GenerateViewClass()
            SearchAndReplace_TableSqlFiles()
        End Sub

        ''' <summary>
        ''' The DataAccess templates keep the record collection in the table access class; no file
        ''' of its own is written, the step is reported.
        ''' </summary>
        Friend Sub GenerateControllerClass()
            SearchAndReplace_RecordCollectionTemplate()
            DisplayProgress("The record collection of " & TableName & " is in its table access class", MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Low)
        End Sub

        ''' <summary>
        ''' The DataAccess templates keep the shared helper methods in the table access base class;
        ''' no file of its own is written, the step is reported.
        ''' </summary>
        Friend Sub GenerateFactoryClass()
            SearchAndReplace_SharedHelperMethods()
            DisplayProgress("The shared helper methods of " & TableName & " are in its table access base class", MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Low)
        End Sub

        ''' <summary>
        ''' The DataAccess templates have no interface template: the table's members are those of
        ''' its table access and record classes. The step is reported.
        ''' </summary>
        Friend Sub GenerateInterfaceClass()
            DisplayProgress("The members of " & TableName & " are those of its table access and record classes", MessageHub.MessageLevel.Information, MessageHub.MessagePriority.Low)
        End Sub

    End Class
End Namespace
