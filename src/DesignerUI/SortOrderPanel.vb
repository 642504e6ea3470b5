' Lets the user pick a primary and a secondary sort column, each with a direction, and stores them
' in the Shared list that sortByFields exposes. On creation, both combo boxes are filled from the
' wizard's columns and the saved entries are shown. After that, every combo or radio change writes
' both entries back through UpdateSortOrder. Changing one combo refills the other without the
' chosen column. _isUpdating is raised while code fills or selects items, so the change events
' this causes neither refill lists nor rewrite the saved sorts.
Imports BaseClasses.Utils
Imports GalvaVik.Designer

Namespace DesignerUI
Partial Friend Class SortOrderPanel

    Friend _sortItems As System.Collections.Hashtable
    Friend _isUpdating As Boolean
    ''' <summary>
    ''' Shared, so every SortOrderPanel reads and writes the same list, and the values persist from
    ''' one panel to the next.
    ''' </summary>
    Friend Shared _sortOrderValues As New System.Collections.ArrayList()

    Friend Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call 
        InitializeUI()

        ' Handlers are attached after InitializeUI, so none of them runs during the initial fill
        ' and selection.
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

    Private Sub FillSortCondition(ByVal sortbys As String, ByRef comboBox As System.Windows.Forms.ComboBox, ByRef checkboxAsc As System.Windows.Forms.RadioButton, ByRef checkboxDesc As System.Windows.Forms.RadioButton)

        _isUpdating = True
        If sortbys <> "" Then

            ' The text is split at its last space, so a field name containing spaces keeps them.
            ' For example, "Order Date DESC" gives the field "Order Date" and the direction
            ' "DESC". Any direction other than asc, in any case, selects descending.
            Dim lastSpaceLoc As Integer = sortbys.LastIndexOf(" ")
            If lastSpaceLoc > -1 Then
                Dim fieldName As String = sortbys.Substring(0, lastSpaceLoc)
                Dim direction As String = sortbys.Substring(lastSpaceLoc + 1)

                ' The earlier selection is dropped before matching by value.
                comboBox.SelectedIndex = -1
                ComponentHelpers.SelectItemByValue(comboBox, fieldName, False)
                If StringUtils.InvariantLCase(direction) = StringUtils.InvariantLCase("ASC") Then
                    checkboxAsc.Checked = True
                Else
                    checkboxDesc.Checked = True
                End If

            Else
                ' Text without a space is treated as a bare column name and matched by display
                ' text, with the direction set to ascending. FindStringExact returns -1 when
                ' nothing matches, which leaves no item selected.
                comboBox.SelectedIndex = comboBox.FindStringExact(sortbys)
                checkboxAsc.Checked = True
            End If
        Else
            ' When there is no saved sort, the first item is selected with ascending. After
            ' PopulateSortCombo, that first item is the "<Please Select>" placeholder.
            If comboBox.Items.Count > 0 Then
                comboBox.SelectedIndex = 0
                checkboxAsc.Checked = True
            End If
        End If
        _isUpdating = False
    End Sub


    ''' <summary>
    ''' Fills both lists with the wizard's columns ("alias.column", or the column alone when it has
    ''' no alias) and shows the saved sorts: sortByFields holds the default sort first and the
    ''' secondary sort second, each as "column ASC" or "column DESC".
    ''' </summary>
    Private Sub InitializeUI()
        _sortItems = New System.Collections.Hashtable()
        PopulateSortCombo(_primarySortCombo, Nothing)
        PopulateSortCombo(_secondarySortCombo, Nothing)
        FillSortCondition(SavedSort(0), _primarySortCombo, _sortByAscendingButton, _sortByDescendingButton)
        FillSortCondition(SavedSort(1), _secondarySortCombo, _alwaysSortByAscendingButton, _alwaysSortByDescendingButton)
    End Sub

    Private Function SavedSort(ByVal index As Integer) As String
        ' A missing entry reads as "". For example, a list with one entry gives "" for index 1.
        If _sortOrderValues.Count > index Then
            Return CStr(_sortOrderValues(index))
        End If
        Return ""
    End Function

    ''' <summary>Refills the list with the wizard's columns, leaving out exceptValue (the other list's choice).</summary>
    Private Sub PopulateSortCombo(ByVal combo As System.Windows.Forms.ComboBox, ByVal exceptValue As String)
        _isUpdating = True
        ' The current choice is captured before Clear and reselected by value afterwards, so a
        ' refill keeps the user's pick if it is still listed.
        Dim selected As System.Web.UI.WebControls.ListItem = TryCast(combo.SelectedItem, System.Web.UI.WebControls.ListItem)
        combo.Items.Clear()
        ' The placeholder's value is "", which SortCondition treats as no sort.
        combo.Items.Add(New System.Web.UI.WebControls.ListItem("<Please Select>", ""))
        If PanelWizardDialog.Instance IsNot Nothing AndAlso PanelWizardDialog.Instance.ColumnDefinitions IsNot Nothing Then
            For Each column As GalvaVik.Designer.ColumnInfo In PanelWizardDialog.Instance.ColumnDefinitions
                Dim value As String = column.Caption
                ' A column with alias "c" and caption "Name" is listed as "c.Name". A column
                ' without an alias is listed as just "Name".
                If column.[Alias] <> "" Then
                    value = column.[Alias] & "." & column.Caption
                End If
                If value <> exceptValue Then
                    combo.Items.Add(New System.Web.UI.WebControls.ListItem(value, value))
                    ' Maps each listed value to its column. Entries are overwritten but never
                    ' removed across refills.
                    _sortItems(value) = column
                End If
            Next
        End If
        If selected IsNot Nothing Then
            ComponentHelpers.SelectItemByValue(combo, selected.Value, False)
        End If
        _isUpdating = False
    End Sub

    ''' <summary>Writes the two sorts back into sortByFields ("" for a list left at its placeholder).</summary>
    Private Sub UpdateSortOrder()
        ' Skipped while code is filling or selecting, so a half-built selection is not written
        ' back.
        If _isUpdating Then
            Return
        End If
        ' Both positions are always rewritten, so after any user change the list holds exactly two
        ' entries: index 0 is the primary sort and index 1 the secondary.
        _sortOrderValues.Clear()
        _sortOrderValues.Add(SortCondition(_primarySortCombo, _sortByAscendingButton))
        _sortOrderValues.Add(SortCondition(_secondarySortCombo, _alwaysSortByAscendingButton))
    End Sub

    ''' <summary>
    ''' For example, "c.Name" with ascending checked gives "c.Name ASC", and otherwise "c.Name
    ''' DESC". This is the same format FillSortCondition parses.
    ''' </summary>
    Private Shared Function SortCondition(ByVal combo As System.Windows.Forms.ComboBox, ByVal ascending As System.Windows.Forms.RadioButton) As String
        Dim item As System.Web.UI.WebControls.ListItem = TryCast(combo.SelectedItem, System.Web.UI.WebControls.ListItem)
        If item Is Nothing OrElse item.Value = "" Then
            Return ""
        End If
        If ascending.Checked Then
            Return item.Value & " ASC"
        End If
        Return item.Value & " DESC"
    End Function

    Private Sub AlwaysSortByDescendingButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Both radios are set explicitly before saving, so the Checked state that SortCondition
        ' reads matches the click.
        _alwaysSortByAscendingButton.Checked = False
        _alwaysSortByDescendingButton.Checked = True
        UpdateSortOrder()
    End Sub

    Private Sub AlwaysSortByAscendingButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        _alwaysSortByAscendingButton.Checked = True
        _alwaysSortByDescendingButton.Checked = False
        UpdateSortOrder()
    End Sub

    Private Sub SortByDescendingButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        _sortByAscendingButton.Checked = False
        _sortByDescendingButton.Checked = True
        UpdateSortOrder()
    End Sub

    Private Sub SortByAscendingButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        _sortByAscendingButton.Checked = True
        _sortByDescendingButton.Checked = False
        UpdateSortOrder()
    End Sub

    ''' <summary>One column cannot be both sorts: each list leaves out the other's choice.</summary>
    Private Sub SecondarySortCombo_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        If _isUpdating Then
            Return
        End If
        ' The primary list is rebuilt without the secondary list's choice, and then both sorts are
        ' saved.
        PopulateSortCombo(_primarySortCombo, SortValue(_secondarySortCombo))
        UpdateSortOrder()
    End Sub

    Private Sub PrimarySortCombo_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        If _isUpdating Then
            Return
        End If
        PopulateSortCombo(_secondarySortCombo, SortValue(_primarySortCombo))
        UpdateSortOrder()
    End Sub

    Private Shared Function SortValue(ByVal combo As System.Windows.Forms.ComboBox) As String
        Dim item As System.Web.UI.WebControls.ListItem = TryCast(combo.SelectedItem, System.Web.UI.WebControls.ListItem)
        If item Is Nothing Then
            ' Nothing is returned when no item is selected. In PopulateSortCombo's string
            ' comparison, VB treats Nothing as equal to "".
            Return Nothing
        End If
        Return item.Value
    End Function

End Class
End Namespace
