Namespace Designer

    ' Waits for TablePropertiesList (src/Designer/TableProperties.vb, itself waiting for
    ' ForeignKeyInfo and Schema.ApplicationDataCache): move into src/Designer/PredefinedPages/ then.
    Partial Public Class PredefinedPageManger

        Private Shared Sub InitializeTableProps(ByVal page As PreDefinedPageProperties, ByVal tableName As String)
            Dim list As New TablePropertiesList()
            list.TableName = tableName
            page.PanelProps.TablePropsList = list
        End Sub

        ''' <summary>The table panel's buttons lead to the table's record pages (edit, add, show).</summary>
        Public Sub InitializeButtonUrls(ByVal page As PreDefinedPageProperties)
            Dim list As TablePropertiesList = page.PanelProps.TablePropsList
            If list Is Nothing Then Return
            list.EditPageURL = PanelBuilder.GetEditPageRedirectURL(list.TableName, "Edit", "Record")
            list.NewPageURL = PanelBuilder.GetNewPageRedirectURL(list.TableName, "Add", "Record")
            list.ViewPageURL = PanelBuilder.GetViewPageRedirectURL(list.TableName, "Show", "Record")
        End Sub

    End Class

End Namespace
