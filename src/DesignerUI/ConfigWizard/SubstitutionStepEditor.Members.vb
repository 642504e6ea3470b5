Option Strict Off

Namespace DesignerUI.ConfigWizard

Partial Class SubstitutionStepEditor

    ''' <summary>
    ''' Starts the editor with an empty substitution table and the plain value panel showing.
    ''' </summary>
    Private Sub InitializeEditor()
        _isInitializing = True
        If _substitutionTable Is Nothing Then
            _substitutionTable = New Hashtable
        End If
        ShowCustomValuePanel(CustomValuePanelTypes.EnterValue)
        _isInitializing = False
    End Sub

    ''' <summary>
    ''' Shows the one value panel that fits the selected substitution and hides the others.
    ''' </summary>
    Private Sub ShowCustomValuePanel(ByVal panelType As CustomValuePanelTypes)
        SubstitutionValuesListBox.Visible = (panelType = CustomValuePanelTypes.SubstitutionValuesListBox)
        TableFieldSelectorPanel.Visible = (panelType = CustomValuePanelTypes.TableFieldPanel)
        ControlsSelectorPanel.Visible = (panelType = CustomValuePanelTypes.ControlsPanel)
        OpenFileDialogPanel.Visible = (panelType = CustomValuePanelTypes.OpenFileDialog)
        EnterValuePanel.Visible = (panelType = CustomValuePanelTypes.EnterValue)
        EnterResourcePanel.Visible = (panelType = CustomValuePanelTypes.EnterResource)
    End Sub

    ''' <summary>The name of the substitution selected in the list, or "" when none is.</summary>
    Private Function SelectedSubstitutionName() As String
        If SubstitutionsListBox.SelectedItem Is Nothing Then
            Return ""
        End If
        Return Convert.ToString(SubstitutionsListBox.SelectedItem)
    End Function

    ''' <summary>
    ''' Stores a value for the selected substitution, so the wizard substitutes it on Finish.
    ''' </summary>
    Private Sub SetSubstitutionValue(ByVal value As String)
        If _isInitializing Then Return
        Dim name As String = SelectedSubstitutionName()
        If name = "" Then Return
        _substitutionTable(name) = value
        _isValueChanged = True
        _isDirty = True
    End Sub

    ''' <summary>
    ''' The first radio button takes a resource key from the list, the second a new literal value;
    ''' the value stored is the one the chosen control holds, and ShowAsLabel shows what it
    ''' displays as.
    ''' </summary>
    Private Sub UpdateResourceValue()
        Dim value As String
        Dim shown As String
        If FirstRadioButton.Checked Then
            value = ResourceComboBox.Text
            shown = value
            Dim resources As SortedList = LoadResourceList()
            If Not resources Is Nothing AndAlso resources.ContainsKey(value) Then
                shown = Convert.ToString(resources(value))
            End If
        Else
            value = NewValueTextBox.Text
            shown = value
        End If
        _pendingValue = value
        ShowAsLabel.Text = DisplaysAsPrefix & shown
        SetSubstitutionValue(value)
    End Sub

    ''' <summary>
    ''' A value that names a loaded resource selects it in the resource list; any other value is
    ''' taken as a new literal.
    ''' </summary>
    Private Sub LoadPassthroughValue(ByVal value As GalvaVik.Designer.ComponentDefinitions.PassthroughValue)
        _isInitializing = True
        Dim resources As SortedList = LoadResourceList()
        ResourceComboBox.Items.Clear()
        If Not resources Is Nothing Then
            For Each key As Object In resources.Keys
                ResourceComboBox.Items.Add(key)
            Next
        End If
        If Not resources Is Nothing AndAlso resources.ContainsKey(value.Value) Then
            FirstRadioButton.Checked = True
            ResourceComboBox.Text = value.Value
        Else
            SecondRadioButton.Checked = True
            NewValueTextBox.Text = value.Value
        End If
        _isResourceLoaded = True
        _isInitializing = False
        UpdateResourceValue()
    End Sub

    Private Sub SubstitutionsListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        _isInitializing = True
        Dim name As String = SelectedSubstitutionName()
        If name <> "" AndAlso _substitutionTable.ContainsKey(name) Then
            ValueTextBox.Text = Convert.ToString(_substitutionTable(name))
        Else
            ValueTextBox.Text = ""
        End If
        ShowCustomValuePanel(CustomValuePanelTypes.EnterValue)
        _isInitializing = False
    End Sub

    ''' <summary>The value list and the controls beside it keep the splitter's new width.</summary>
    Private Sub VerticalSplitter_SplitterMoved(ByVal sender As Object, ByVal e As SplitterEventArgs)
        LeftPanel.Width = e.SplitX
    End Sub

    Private Sub ChildControlComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        SetSubstitutionValue(ChildControlComboBox.Text)
    End Sub

    Private Sub ParentControlComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        SetSubstitutionValue(ParentControlComboBox.Text)
    End Sub

    Private Sub SubstitutionValuesListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        If SubstitutionValuesListBox.SelectedItem Is Nothing Then Return
        Dim item As Object = SubstitutionValuesListBox.SelectedItem
        If TypeOf item Is System.Web.UI.WebControls.ListItem Then
            SetSubstitutionValue(DirectCast(item, System.Web.UI.WebControls.ListItem).Value)
        Else
            SetSubstitutionValue(Convert.ToString(item))
        End If
    End Sub

    ''' <summary>The chosen file's path becomes the substitution's value.</summary>
    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If FileDialog.ShowDialog(Me) = DialogResult.OK Then
            SelectedFileLabel.Text = FileDialog.FileName
            SetSubstitutionValue(FileDialog.FileName)
        End If
    End Sub

    Private Sub ValueTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        SetSubstitutionValue(ValueTextBox.Text)
    End Sub

    Private Sub EnterResourcePanel_Leave(ByVal sender As Object, ByVal e As EventArgs)
        UpdateResourceValue()
    End Sub

    Private Sub FirstRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        ResourceComboBox.Enabled = FirstRadioButton.Checked
        NewValueTextBox.Enabled = Not FirstRadioButton.Checked
        UpdateResourceValue()
    End Sub

    Private Sub SecondRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        NewValueTextBox.Enabled = SecondRadioButton.Checked
        ResourceComboBox.Enabled = Not SecondRadioButton.Checked
        UpdateResourceValue()
    End Sub

End Class

End Namespace
