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

End Class
End Namespace
