Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.ComponentDefinitions.Generated

Partial Friend Class CompositorHelper

    ''' <summary>
    ''' A FieldStatistic over one column: the function (e.g. "Sum") and the scope ("CurrentPage"
    ''' for a page total, "AllPages" for a grand total) as attributes, the column's table and field
    ''' as passthrough attributes, fed by the table panel it sits in.
    ''' </summary>
    Friend Shared Sub AddAggregateTotal(ByVal compositorName As String, ByVal aggregateFunction As String, ByVal scope As String, ByVal column As Schema.ColumnDefinition, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal asTemplate As Boolean, ByVal component As ComponentDefinition)
        EnsureCompositor(compositorName, "FieldStatistic", component)
        component.CreateOrUpdateCompositorAttribute(compositorName, "FieldStatisticFunction", aggregateFunction)
        component.CreateOrUpdateCompositorAttribute(compositorName, "FieldStatisticScope", scope)
        component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "Table", column.TableAliasName)
        component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "Field", column.UniqueName)
        If (Not insideControl Is Nothing) AndAlso (insideControl.Trim() <> "") Then
            CreateProducerConsumerBindings(insideControl, "Table", compositorName, "FieldStatistic", asTemplate, component)
        End If
        CompositorCreateAttribute(compositorName, insideControl, insideItemTemplate, component)
    End Sub

    ''' <summary>
    ''' A helper working on one definition: its instance members are the shared ones with the
    ''' component argument left out.
    ''' </summary>
    Friend Sub New(ByVal component As ComponentDefinition)
        Definition = component
    End Sub

    Friend Function HasCompositor(ByVal compositorName As String) As Boolean
        Return CompositorExists(compositorName, Definition)
    End Function

    Friend Sub RemovePassThroughAttribute(ByVal compositorName As String, ByVal attributeName As String)
        Definition.RemoveCompositorPassthroughAttribute(compositorName, attributeName, False)
    End Sub

    Friend Sub SetPassThroughAttributeWithType(ByVal compositorName As String, ByVal attributeName As String, ByVal attributeValue As String, ByVal underlyingType As PassThroughValueType)
        SetPassThroughAttributeWithType(compositorName, attributeName, attributeValue, underlyingType, Definition)
    End Sub

    Friend Sub CreateHyperLinkCompositor(ByVal compositorName As String, ByVal hyperLinkNavigateUrlText As String, ByVal hyperLinkTextText As String, ByVal createTextAsResource As Boolean, ByVal tooltipText As String, ByVal createTooltipAsResource As Boolean, ByVal cssClassText As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean)
        CreateHyperLinkCompositor(compositorName, hyperLinkNavigateUrlText, hyperLinkTextText, createTextAsResource, tooltipText, createTooltipAsResource, cssClassText, insideControl, insideItemTemplate, Definition)
    End Sub

End Class
