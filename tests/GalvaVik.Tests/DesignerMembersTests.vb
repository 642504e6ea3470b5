Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports GalvaVik.Designer

Public Class DesignerMembersTests

    <Fact>
    Public Sub ReservedWordsComeFromTheShippedFileKeyedInUpperCase()
        ' Keys are stored upper-case, so "CLASS" is found and "Class" is not. A caller must
        ' upper-case a word before the lookup.
        Dim registry As ReservedWordRegistry = ReservedWordRegistry.ActiveInstance
        Assert.Equal("_", registry.Suffix)
        Assert.Equal("", registry.GlobalPrefix)
        Assert.True(registry.ReservedWords.ContainsKey("CLASS"))
        Assert.False(registry.ReservedWords.ContainsKey("Class"))
    End Sub

    <Fact>
    Public Sub SiteMapRemoveNodeDropsOnlyTheNodeWithThatUrl()
        Dim builder As New SiteMapBuilder()
        ' The document is set directly on the builder rather than loaded from a file. Home is the
        ' parent node, with Orders and Customers as its children.
        builder._xmlDocument = New XmlDocument()
        builder._xmlDocument.LoadXml("<siteMap><siteMapNode title=""Home"" url=""Default.aspx"">" &
                                     "<siteMapNode title=""Orders"" url=""Orders/ShowOrders.aspx"" />" &
                                     "<siteMapNode title=""Customers"" url=""Customers/ShowCustomers.aspx"" /></siteMapNode></siteMap>")

        builder.RemoveNode("Orders/ShowOrders.aspx")
        ' A url that no node carries leaves the document unchanged and does not throw.
        builder.RemoveNode("Nowhere.aspx")

        Dim urls As New List(Of String)
        ' GetElementsByTagName returns nodes in document order, so Home comes first, followed by
        ' the remaining child.
        For Each node As XmlElement In builder._xmlDocument.GetElementsByTagName("siteMapNode")
            urls.Add(node.GetAttribute("url"))
        Next
        Assert.Equal(New String() {"Default.aspx", "Customers/ShowCustomers.aspx"}, urls.ToArray())
    End Sub

    <Fact>
    Public Sub CaseIsApplicableOnlyToFieldTypesThatOfferCaseOptions()
        Dim doc As New XmlDocument()
        Dim stringColumn As XmlElement = doc.CreateElement("Column")
        ' Only the TYPE tag is written into each bare Column element. That is enough for
        ' IsCaseApplicable to tell the String column, true, from the Number column, false.
        Definition.WriteColumnTag(stringColumn, Definition.columnTags.TYPE, FieldTypeRegistry.StringType)
        Dim numberColumn As XmlElement = doc.CreateElement("Column")
        Definition.WriteColumnTag(numberColumn, Definition.columnTags.TYPE, FieldTypeRegistry.NumberType)

        Assert.True(FieldTypeRegistry.IsCaseApplicable(New Schema.ColumnDefinition(stringColumn, Nothing)))
        Assert.False(FieldTypeRegistry.IsCaseApplicable(New Schema.ColumnDefinition(numberColumn, Nothing)))
    End Sub

    <Fact>
    Public Sub OverwritePromptShowsOnlyTheChoicesGivenAndAnswersYesNoOrCancel()
        Dim files As New List(Of String)(New String() {"C:\Shop\Orders.aspx", "C:\Shop\Orders.aspx.vb"})
        ' The fourth argument becomes the window caption and the file list is joined by
        ' Environment.NewLine. The test expects the first option label on the Yes button, no
        ' visible No button, and the Cancel button answering DialogResult.Cancel.
        Using prompt As New OverwriteForm("Overwrite these files?", "They are read-only.", files, "Save Changes?", New ActivationOptions(New String() {"Overwrite", "", "Cancel"}))
            Assert.Equal("Save Changes?", prompt.Text)
            Assert.Equal("C:\Shop\Orders.aspx" & Environment.NewLine & "C:\Shop\Orders.aspx.vb", prompt.FilesTextBox.Text)
            Assert.Equal("Overwrite", prompt.OverwriteYesButton.Text)
            Assert.Equal(DialogResult.Yes, prompt.OverwriteYesButton.DialogResult)
            Assert.False(prompt.NoButton.Visible)
            Assert.Equal(DialogResult.Cancel, prompt.CancelButton.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub ImlParseErrorNamesTheLineAndColumnOfTheUnclosedTagInLineFeedText()
        Dim ex As Exception = Record.Exception(Sub() Call New ImlParser.FastImlParser().Parse("<html>" & vbLf & "<body>" & vbLf & "<GEN:Text NAME=""Title"""))
        Assert.IsType(Of ImlParser.ImlParseException)(ex)
        Assert.Contains("Line 3, Column 1.", ex.Message)
    End Sub

    ' Queries loaded into a new panel, which holds none yet, become its queries.
    <Fact>
    Public Sub NewPanelLoadsTheQueriesGiven()
        Dim panel As New PanelControl()
        Dim link As New Hashtable From {{"ForeignKeyName", "FK_Orders_Customers"},
            {"LeftQueryContent", New Hashtable From {{"Prefix", "Orders"}, {"Suffix", "CustomerID"}, {"Type", "TableField"}}},
            {"RightQueryContent", New Hashtable From {{"Prefix", "Customers"}, {"Suffix", "CustomerID"}, {"Type", "Control"}}}}
        ' The expected prefix, Customers, is the Prefix of RightQueryContent, not of
        ' LeftQueryContent.
        panel.LoadQueries(New ArrayList From {link})
        Assert.Equal("Customers", panel.GetFirstQueryPrefix())
        Assert.Equal("FK_Orders_Customers", panel.GetFirstForeignKeyName())
    End Sub

End Class
