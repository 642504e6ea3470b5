Namespace DesignerUI
Partial Friend Class ConsumerSearchDialog

    ''' <summary>The search operators, starting at the bound compositor's (is equal to when it has none).</summary>
    Private Sub InitializeControls()
        PopulateOperators(GetValueString("SearchOperator"), OperatorComboBoxControl)
        CaseSensitiveCheckBoxControl.Checked = String.Equals(GetValueString("CaseSensitive"), "True", StringComparison.OrdinalIgnoreCase)
    End Sub

    ''' <summary>
    ''' One row for each compositor of the definition that consumes an event of another (its event
    ''' bindings name it as consumer); the consumers list shows the rows.
    ''' </summary>
    Private Sub LoadConsumers(ByVal table As DataTable)
        If DefinitionValue IsNot Nothing Then
            For Each compositor As GalvaVik.Designer.ComponentDefinitions.ComponentAttributeGroup In DefinitionValue.GetCompositors()
                If compositor.IsEventConsumer() Then
                    table.Rows.Add(compositor.GetAttribute("Name"))
                End If
            Next
        End If
        ConsumersListBoxControl.DisplayMember = "Consumer Name"
        ConsumersListBoxControl.DataSource = table
    End Sub

End Class
End Namespace
