Imports GalvaVik.Designer.ComponentDefinitions

Namespace DesignerUI.Editing
Partial Friend Class QueryPanel

    ''' <summary>
    ''' Takes the panel's page size and sort orders from its compositor in cbf, the way
    ''' MigrationHelpers.ApplyComponentAttributes reads them; settings cbf lacks keep their defaults.
    ''' </summary>
    Private Sub ApplyUniformedProcessing(ByVal recordName As String, ByVal cbf As ComponentDefinition)
        If Not cbf.IsCompositorExisting(recordName) Then Return
        Dim compositor As ComponentAttributeGroup = cbf.GetCompositor(recordName)
        If compositor.IsPropertyExists("PageSize", False) Then MaxRowsValue = Convert.ToUInt32(compositor.GetPropertyString("PageSize", False))
        If compositor.IsPropertyExists("DataReaderSortBy", False) Then DefaultSortOrderValue = compositor.GetPropertyString("DataReaderSortBy", False)
        If compositor.IsPropertyExists("DataReaderAlwaysSortBy", False) Then SecondarySortOrderValue = compositor.GetPropertyString("DataReaderAlwaysSortBy", False)
    End Sub

End Class
End Namespace
