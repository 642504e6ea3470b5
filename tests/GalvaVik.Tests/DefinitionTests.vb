Imports System.IO
Imports GalvaVik.Designer

Public Class DefinitionTests

    ''' <summary>
    ''' This is a one-column definition, a Number primary key id, with no ConnectionName.
    ''' </summary>
    Private Const OrdersDefinition As String =
        "<XMLDefinition Generator=""GalvaVik Designer"" Version=""1.3.9"" DocType=""TABLE"" Type=""GENERIC""><ColumnDefinition>" &
        "<Column InternalName=""id"" Priority=""1"" ColumnNum=""0""><columnName>id</columnName><columnType>Number</columnType><columnPK>Y</columnPK></Column>" &
        "</ColumnDefinition><TableName>Orders</TableName></XMLDefinition>"

    ''' <summary>
    ''' The "N" Guid makes each temp file name unique. The files are left in the temp folder
    ''' afterwards.
    ''' </summary>
    Private Shared Function WriteTemp(ByVal content As String) As String
        Dim filePath As String = Path.Combine(Path.GetTempPath(), "core2-" & Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(filePath, content)
        Return filePath
    End Function

    <Fact>
    Public Sub ADefinitionFileIsValidOnlyWhenItIsWellFormedAndOfTheSameKind()
        Dim definition As New Definition(OrdersDefinition)
        Assert.True(definition.ValidateFile(WriteTemp(OrdersDefinition)))
        ' The same definition with DocType changed to UI is rejected, and so is an unclosed root
        ' element. A well-formed file is therefore not enough; its DocType must also match.
        Assert.False(definition.ValidateFile(WriteTemp(OrdersDefinition.Replace("DocType=""TABLE""", "DocType=""UI"""))))
        Assert.False(definition.ValidateFile(WriteTemp("<XMLDefinition DocType=""TABLE"">")))
        ' This name carries no Guid, so the test expects that no such file exists.
        Assert.False(definition.ValidateFile(Path.Combine(Path.GetTempPath(), "core2-missing.xml")))
        Assert.Equal("Orders", definition.GetTableName())
    End Sub

    <Fact>
    Public Sub ATableDefinitionIsUsableWhenItNamesItsTableAndHasColumnsAndKnowsItsFile()
        Dim filePath As String = WriteTemp(OrdersDefinition)
        ' Built from an XmlTableDefinition that read the file, the table reports the file's path
        ' as FullName. Built from a string, FullName is Nothing.
        Dim table As New Designer.Schema.TableDefinition2(New SchemaManagement.XmlTableDefinition(filePath))
        Assert.True(table.Validate())
        Assert.Equal(filePath, table.FullName)
        ' Removing the only Column element leaves an empty ColumnDefinition, which makes Validate
        ' return False.
        Dim noColumns As New Designer.Schema.TableDefinition2(OrdersDefinition.Replace(
            "<Column InternalName=""id"" Priority=""1"" ColumnNum=""0""><columnName>id</columnName><columnType>Number</columnType><columnPK>Y</columnPK></Column>", ""))
        Assert.False(noColumns.Validate())
        Assert.Null(noColumns.FullName)
    End Sub

    <Fact>
    Public Sub SortByFieldOrdersTheColumnsAscendingOrDescending()
        Dim table As New GalvaVik.Designer.TableDefinition2(OrdersDefinition.Replace(
            "<Column InternalName=""id"" Priority=""1"" ColumnNum=""0""><columnName>id</columnName><columnType>Number</columnType><columnPK>Y</columnPK></Column>",
            "<Column InternalName=""x""><columnName>Cherry</columnName></Column><Column InternalName=""y""><columnName>apple</columnName></Column><Column InternalName=""z""><columnName>Banana</columnName></Column>"))
        ' With False the order is ascending and case is ignored: apple, Banana, Cherry. An ordinal
        ' sort would put Banana and Cherry before apple. True reverses this to Cherry, Banana,
        ' apple.
        table.SortByField(table.CurrentElement, "columnName", False)
        Assert.Equal({"y", "z", "x"}, table.GetNamesInPriorityOrder(table.CurrentElement).Cast(Of String)())
        table.SortByField(table.CurrentElement, "columnName", True)
        Assert.Equal({"x", "z", "y"}, table.GetNamesInPriorityOrder(table.CurrentElement).Cast(Of String)())
    End Sub

End Class
