Imports BaseClasses.Utils
Imports GalvaVik.Designer

Namespace DesignerUI
Partial Friend Class SortOrderPanel

    Friend _sortItems As System.Collections.Hashtable
    Friend _isUpdating As Boolean
    ''' <summary>
    ''' Shared, so every SortOrderPanel reads and changes the same list through sortByFields.
    ''' </summary>
    Friend Shared _sortOrderValues As New System.Collections.ArrayList()

    Friend Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call 
        InitializeUI()

        AddHandler _alwaysSortByDescendingButton.Click, AddressOf AlwaysSortByDescendingButton_Click
        AddHandler _alwaysSortByAscendingButton.Click, AddressOf AlwaysSortByAscendingButton_Click
        AddHandler _sortByDescendingButton.Click, AddressOf SortByDescendingButton_Click
        AddHandler _sortByAscendingButton.Click, AddressOf SortByAscendingButton_Click
        AddHandler _secondarySortCombo.SelectedValueChanged, AddressOf SecondarySortCombo_SelectedValueChanged
        AddHandler _primarySortCombo.SelectedValueChanged, AddressOf PrimarySortCombo_SelectedValueChanged
    End Sub

    Friend ReadOnly Property sortByFields() As ArrayList
        Get
            Return _sortOrderValues
        End Get
    End Property

    ''' <summary>
    ''' Splits a sort condition at its last space. For example, "Order Date DESC" selects field
    ''' "Order Date" and checks the descending button. Any direction other than ASC (in any case)
    ''' counts as descending.
    ''' </summary>
    Private Sub FillSortCondition(ByVal sortbys As String, ByRef comboBox As System.Windows.Forms.ComboBox, ByRef checkboxAsc As System.Windows.Forms.RadioButton, ByRef checkboxDesc As System.Windows.Forms.RadioButton)

        _isUpdating = True
        If sortbys <> "" Then

            Dim lastSpaceLoc As Integer = sortbys.LastIndexOf(" ")
            If lastSpaceLoc > -1 Then
                Dim fieldName As String = sortbys.Substring(0, lastSpaceLoc)
                Dim direction As String = sortbys.Substring(lastSpaceLoc + 1)

                ' The selection is cleared before matching, so an earlier field is not kept if no
                ' item is selected by value.
                comboBox.SelectedIndex = -1
                ComponentHelpers.SelectItemByValue(comboBox, fieldName, False)
                If StringUtils.InvariantLCase(direction) = StringUtils.InvariantLCase("ASC") Then
                    checkboxAsc.Checked = True
                Else
                    checkboxDesc.Checked = True
                End If

            Else
                ' If there is no space, the whole string is the field name and the order is
                ' ascending. If no item matches exactly, the result is -1 and nothing is selected.
                comboBox.SelectedIndex = comboBox.FindStringExact(sortbys)
                checkboxAsc.Checked = True
            End If
        Else
            ' An empty condition selects the first field, ascending. An empty combo is left
            ' unchanged.
            If comboBox.Items.Count > 0 Then
                comboBox.SelectedIndex = 0
                checkboxAsc.Checked = True
            End If
        End If
        _isUpdating = False
    End Sub

End Class
End Namespace
