Imports GalvaVik.Designer

Public Class PageBuilderGroupTests

    Private Const OrdersDefinition As String =
        "<XMLDefinition Generator=""GalvaVik Designer"" Version=""1.3.9"" DocType=""TABLE"" Type=""GENERIC""><ColumnDefinition>" &
        "<Column InternalName=""id"" Priority=""1"" ColumnNum=""0""><columnName>id</columnName><columnType>Number</columnType><columnPK>Y</columnPK></Column>" &
        "</ColumnDefinition><TableName>Orders</TableName></XMLDefinition>"

    <Fact>
    Public Sub QuickButtonsThatChangeRecordsNeedTheTablesPermission()
        Dim table As New Designer.Schema.TableDefinition2(OrdersDefinition)
        table.CanDeleteRecords(DefinitionDocument.DataSources.Database) = False
        table.CanEditRecords(DefinitionDocument.DataSources.User) = True
        Assert.False(WizardHelpers.CanAddQuickButton(table, "RowDeleteButton", Nothing))
        Assert.True(WizardHelpers.CanAddQuickButton(table, "EditButton", Nothing))
        Assert.True(WizardHelpers.CanAddQuickButton(table, "ExportButton", Nothing))
    End Sub

End Class
