Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes

Public Class QueryTests

    ' The page builder registers each table of the panel under its alias, then re-adds the aliases
    ' its where clauses name when they are missing: an alias counts as present whatever its case,
    ' and adding it again points it at the new table instead of adding a second entry.
    <Fact>
    Public Sub TableAliasesAreFoundWithoutCaseAndReAddingReplacesTheTable()
        Dim query As New QueryDefinition()
        query.AddTableAlias("o", "Orders")
        Assert.True(query.TableAliasExists("O"))
        Assert.False(query.TableAliasExists("Orders"))
        query.AddTableAlias("O", "OrderArchive")
        Assert.Equal(1, query.GetAllTableAliases().Count)
        Assert.Equal("OrderArchive", query.GetAllTableAliases()("o"))
    End Sub

    ' Templates are offered in panel type order: tables before single records, showing before
    ' editing, and any template of another kind last.
    <Fact>
    Public Sub TemplatesSortByPanelTypeOrder()
        Dim addOne As New PanelTemplate() With {.PanelType = "Add One Record"}
        Dim showMany As New PanelTemplate() With {.PanelType = "show multiple records"}
        Dim editOne As New PanelTemplate() With {.PanelType = "Edit One Record"}
        Dim page As New PageTemplate()
        Dim items As New ArrayList(New Object() {page, addOne, editOne, showMany})
        items.Sort(New GalvaVik.DesignerUI.ItemComparer())
        Assert.Equal(New Object() {showMany, editOne, addOne, page}, items.ToArray())
    End Sub

End Class
