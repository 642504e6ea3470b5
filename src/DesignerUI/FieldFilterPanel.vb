Namespace DesignerUI
Partial Friend Class FieldFilterPanel

    Friend OperatorItems As System.Collections.ArrayList

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
        ' Created before InitializeStep, so the list exists when that step runs.
        OperatorItems = New System.Collections.ArrayList()
        InitializeStep()
        ' These handlers are attached after InitializeStep, so control values set during setup do
        ' not trigger them.
        AddHandler cbxCaseSensitive.CheckedChanged, AddressOf cbxCaseSensitive_CheckedChanged
        AddHandler EnableStep.CheckedChanged, AddressOf EnableStep_CheckedChanged
        AddHandler cmbOperator.SelectedValueChanged, AddressOf cmbOperator_SelectedValueChanged
    End Sub

    Protected Sub CaseSensitiveCheckBox(ByVal selectedValue As String, ByVal combo As System.Windows.Forms.ComboBox)
        Dim items As System.Collections.ArrayList = New System.Collections.ArrayList(50)
        items.Add(New NamedValue("contains", "Contains"))
        items.Add(New NamedValue("is equal to", "Equals"))
        items.Add(New NamedValue("starts with", "Starts_With"))
        items.Add(New NamedValue("ends with", "Ends_With"))
        TagBinderBase.PopulateComboBox(selectedValue, items, combo, True, False, False)
    End Sub


    ''' <summary>The operator the search uses (an operator list value such as "Contains").</summary>
    Friend SearchOperator As String = "Contains"
    Friend IsCaseSensitive As Boolean

    ''' <summary>
    ''' Fills the operator list (its items are kept in OperatorItems) with the saved operator
    ''' selected, and enables the step's controls as the enable box says.
    ''' </summary>
    Private Sub InitializeStep()
        CaseSensitiveCheckBox(SearchOperator, cmbOperator)
        OperatorItems.Clear()
        OperatorItems.AddRange(cmbOperator.Items)
        cbxCaseSensitive.Checked = IsCaseSensitive
        EnableStepControls()
    End Sub

    Private Sub EnableStepControls()
        PageBuilderOrderedFieldSelector1.Enabled = EnableStep.Checked
        cmbOperator.Enabled = EnableStep.Checked
        cbxCaseSensitive.Enabled = EnableStep.Checked
    End Sub

    Private Sub cbxCaseSensitive_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        IsCaseSensitive = cbxCaseSensitive.Checked
    End Sub

    Private Sub EnableStep_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        EnableStepControls()
    End Sub

    ''' <summary>Keeps the chosen item's value (e.g. "Starts_With"), not its text.</summary>
    Private Sub cmbOperator_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As System.Web.UI.WebControls.ListItem = TryCast(cmbOperator.SelectedItem, System.Web.UI.WebControls.ListItem)
        If item IsNot Nothing Then
            SearchOperator = item.Value
        End If
    End Sub

End Class
End Namespace
