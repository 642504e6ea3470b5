' Lets the user pick a primary and a secondary sort column, each with a direction, for the page
' the wizard is building. InitializeUI fills both combo boxes with the sortable columns of every
' table in the wizard dialog's table collection. The first time it runs, it also selects the
' values from the dialog's stored sort strings. It then rebuilds each list without the column
' chosen in the other list. The selection handlers keep that exclusion up to date, and
' _supressSelectionChanged mutes them while code refills or selects. UpdateOrderByInfo writes the
' choices back to the dialog's record as "column ASC" or "column DESC".
Option Strict On
Option Explicit On 
Imports GalvaVik.Designer

Namespace DesignerUI
Partial Public Class OrderByStep
    Inherits PageBuilderBaseWizardStep

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitializeUI()
    End Sub

    ''' <summary>
    ''' Runs InitializeUI every time the step is shown, so the lists follow the current tables; once
    ''' IsInitialized is set, the stored sort strings are not parsed again and PopulateSortList
    ''' keeps the user's selections.
    ''' </summary>
    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)

        MyBase.OnShowStep(e)
        InitializeUI()

        cmbSortOrder.Focus()

    End Sub

    Public Sub InitializeUI()

        Try

            ' The Finally block restores the cursor even if filling the lists fails.
            CurrentWizard.Cursor = Cursors.WaitCursor

            Me.SuspendLayout()

            ' Fills the primary list with nothing excluded, so the stored column can be found and
            ' selected by ParseSortBySpec.
            PopulateSortByList(Nothing)

            If Not IsInitialized Then
                ParseSortBySpec( _
                    PageBuilderWizardDialog.Instance.DefaultSortOrder, _
                    Me.cmbSortOrder, _
                    Me.rbtnSortByAscending, _
                    Me.rbtnSortByDescending)
            End If

            PopulateSecondarySortByList(Nothing)

            If Not IsInitialized Then
                ParseSortBySpec( _
                    PageBuilderWizardDialog.Instance.SecondarySortOrder, _
                    Me.cmbSecondarySortOrder, _
                    Me.rbtnAlwaysSortByAscending, _
                    Me.rbtnAlwaysSortByDescending)
            End If

            ' Once both selections are known, each list is rebuilt without the other's value; with
            ' primary "o.Date" and secondary "o.Id", the primary list loses "o.Id" and the
            ' secondary list loses "o.Date".
            Dim litem As System.Web.UI.WebControls.ListItem
            litem = DirectCast(cmbSecondarySortOrder.SelectedItem, System.Web.UI.WebControls.ListItem)

            If (Not litem Is Nothing) Then
                PopulateSortByList(litem.Value)
            End If

            litem = DirectCast(cmbSortOrder.SelectedItem, System.Web.UI.WebControls.ListItem)

            If (Not litem Is Nothing) Then
                PopulateSecondarySortByList(litem.Value)
            End If

            CurrentWizard.FinishEnabled = True

            Me.ResumeLayout(True)

        Catch ex As Exception
            DesignerUtilities2.ShowMessage(Me, "Application Wizard", ex.Message)
        Finally
            CurrentWizard.Cursor = Cursors.Default
        End Try

        ' This is set after the Try block, so a caught error still marks the step as initialized
        ' and the stored specs are not parsed again.
        IsInitialized = True

    End Sub

    Private Sub PopulateSortByList(ByVal exceptForString As String)
        PopulateSortList(Me.cmbSortOrder, exceptForString)
    End Sub

    Private Sub PopulateSecondarySortByList(ByVal exceptForString As String)
        PopulateSortList(Me.cmbSecondarySortOrder, exceptForString)
    End Sub

    ''' <summary>
    ''' True while code changes a list's items or selection, so the SelectedValueChanged handlers do
    ''' not rebuild the other list partway through.
    ''' </summary>
    Private _supressSelectionChanged As Boolean
    ''' <summary>
    ''' Maps each sort string to its AliasColumnDefinition; the first definition added for a string
    ''' is kept.
    ''' </summary>
    Private _sortColumList As Hashtable
    ''' <summary>
    ''' Rebuilds one combo box from the column definitions and reselects the value it held before,
    ''' if that value is still in the list; exceptForString leaves out one entry.
    ''' </summary>
    Private Sub PopulateSortList(ByVal sortList As System.Windows.Forms.ComboBox, ByVal exceptForString As String)

        _supressSelectionChanged = True

        If (_sortColumList Is Nothing) Then
            _sortColumList = New Hashtable()
        End If

        ' First save the selected item's value.
        Dim selectedItem As String = BinderUtils.GetSelectedItemValue(sortList)

        sortList.Items.Clear()
        sortList.Sorted = True

        ' The placeholder's value is empty, which UpdateOrderByInfo treats as no sort.
        sortList.Items.Add(New System.Web.UI.WebControls.ListItem("<Please Select>", ""))

        Dim dbt As DatabaseTable

        For Each dbt In CurrentWizardDialog.DBTables.Values

            Dim tableDef As SchemaManagement.XmlTableDefinition = _
                GetLinkedOrUnlinkedTableDef(dbt.TableName, CurrentWizardDialog.CurrentDBConnection)

            If (Not tableDef Is Nothing) Then

                For Each col As SchemaManagement.ColumnDefinition In tableDef.GetColumns

                    Dim aliasColDef As New AliasColumnDefinition(col)

                    ' With several tables in use, columns are prefixed with the table alias;
                    ' otherwise only virtual-table columns get their table alias name, so alias
                    ' "o" and column "Total" give "o.Total", and a plain column gives just
                    ' "Total".
                    If (PageBuilderWizardDialog.Instance.MultipleTablesUsed) Then
                        aliasColDef.AliasName = dbt.TableAlias
                    ElseIf (col.TableDef.Type = Definition.TABLETYPES.VIRTUAL) Then
                        aliasColDef.AliasName = col.TableAliasName
                    End If

                    If AppWizardUtils.isSortable(aliasColDef.Type) Then
                        Dim sortString As String = ""
                        If (aliasColDef.AliasName <> "") Then
                            sortString = aliasColDef.AliasName + "." + aliasColDef.DisplayName
                        Else
                            sortString = aliasColDef.DisplayName
                        End If

                        ' The exclusion is an exact, case-sensitive string match; Nothing adds
                        ' every sortable column.
                        If exceptForString Is Nothing OrElse _
                            exceptForString <> sortString Then
                            sortList.Items.Add(New System.Web.UI.WebControls.ListItem(sortString, sortString))

                            ' A sort string produced by several tables keeps only its first
                            ' definition in the map.
                            If Not _sortColumList.ContainsKey(sortString) Then
                                _sortColumList.Add(sortString, aliasColDef)
                            End If
                        End If

                    End If

                Next 'col as Column
            End If
        Next 'dbt as DatabaseTable

        ' Now restore the selected item
        BinderUtils.SetSelectedItemValue(sortList, selectedItem, False)

        _supressSelectionChanged = False

    End Sub

    ''' <summary>
    ''' Reads a spec of the form "column direction" into a combo box and a radio-button pair; an
    ''' empty spec selects the first item, ascending.
    ''' </summary>
    Private Sub ParseSortBySpec(ByVal sortSpec As String, _
        ByRef fieldList As ComboBox, _
        ByRef ascendingRadioButton As RadioButton, _
        ByRef descendingRadioButton As RadioButton)

        _supressSelectionChanged = True

        If sortSpec <> "" Then

            ' Splitting at the last space keeps spaces in the column name: "o.Order Date DESC"
            ' gives column "o.Order Date" and direction "DESC".
            Dim index As Integer = sortSpec.LastIndexOf(" ")

            If index > -1 Then
                Dim sortBy As String = sortSpec.Substring(0, index)
                Dim orderString As String = sortSpec.Substring(index + 1)

                ' Clears any earlier selection before looking up the column.
                fieldList.SelectedIndex = -1

                BinderUtils.SetSelectedItemValue(fieldList, sortBy, False)

                ' Only "asc" (in any case) checks ascending; any other word checks descending.
                If BaseClasses.Utils.StringUtils.InvariantLCase(orderString) = _
                    BaseClasses.Utils.StringUtils.InvariantLCase("ASC") Then
                    ascendingRadioButton.Checked = True
                Else
                    descendingRadioButton.Checked = True
                End If
            Else
                ' With no space, the whole spec is matched against item text and ascending is
                ' assumed; FindStringExact gives -1 when nothing matches, which leaves the list
                ' with no selection.
                fieldList.SelectedIndex = fieldList.FindStringExact(sortSpec)
                ascendingRadioButton.Checked = True
            End If

        Else
            If fieldList.Items.Count > 0 Then
                fieldList.SelectedIndex = 0
                ascendingRadioButton.Checked = True
            End If
        End If

        _supressSelectionChanged = False

    End Sub

    ''' <summary>
    ''' Builds the same "column ASC|DESC" form that ParseSortBySpec reads; the placeholder's empty
    ''' value stores an empty string.
    ''' </summary>
    Public Sub UpdateOrderByInfo()

        If (BinderUtils.GetSelectedItemValue(cmbSortOrder) <> "") Then
            DirectCast(PageBuilderWizardDialog.Instance.Record, PageBuilder.RecordInfo).DefaultSortOrder = BinderUtils.GetSelectedItemValue(cmbSortOrder) + _
            " " + CType(IIf(Me.rbtnSortByAscending.Checked, "ASC", "DESC"), String)
        Else
            DirectCast(PageBuilderWizardDialog.Instance.Record, PageBuilder.RecordInfo).DefaultSortOrder = ""
        End If

        If (BinderUtils.GetSelectedItemValue(cmbSecondarySortOrder) <> "") Then
            DirectCast(PageBuilderWizardDialog.Instance.Record, PageBuilder.RecordInfo).SecondarySortOrder = BinderUtils.GetSelectedItemValue(cmbSecondarySortOrder) + _
            " " + CType(IIf(Me.rbtnAlwaysSortByAscending.Checked, "ASC", "DESC"), String)
        Else
            DirectCast(PageBuilderWizardDialog.Instance.Record, PageBuilder.RecordInfo).SecondarySortOrder = ""
        End If

    End Sub


    ''' <summary>
    ''' Each handler sets both buttons of its pair directly, so exactly one button in each pair ends
    ''' up checked.
    ''' </summary>
    Private Sub rbtnSortByAscending_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnSortByAscending.Click
        Me.rbtnSortByAscending.Checked = True
        Me.rbtnSortByDescending.Checked = False
    End Sub

    Private Sub rbtnSortByDescending_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnSortByDescending.Click
        Me.rbtnSortByAscending.Checked = False
        Me.rbtnSortByDescending.Checked = True
    End Sub

    Private Sub rbtnAlwaysSortByAscending_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnAlwaysSortByAscending.Click
        Me.rbtnAlwaysSortByAscending.Checked = True
        Me.rbtnAlwaysSortByDescending.Checked = False
    End Sub

    Private Sub rbtnAlwaysSortByDescending_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnAlwaysSortByDescending.Click
        Me.rbtnAlwaysSortByAscending.Checked = False
        Me.rbtnAlwaysSortByDescending.Checked = True
    End Sub

    ''' <summary>
    ''' Passes the chosen item's Text, which equals its value for column items, as the exclusion for
    ''' the secondary list; choosing the placeholder excludes no column.
    ''' </summary>
    Private Sub cmbSortOrder_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSortOrder.SelectedValueChanged
        If (Not _supressSelectionChanged) Then
            PopulateSecondarySortByList(DirectCast(cmbSortOrder.SelectedItem, System.Web.UI.WebControls.ListItem).Text)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the primary handler; the refill sets the suppress flag, so the other list's handler
    ''' does not fire back.
    ''' </summary>
    Private Sub cmbSecondarySortOrder_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSecondarySortOrder.SelectedValueChanged
        If (Not _supressSelectionChanged) Then
            PopulateSortByList(DirectCast(cmbSecondarySortOrder.SelectedItem, System.Web.UI.WebControls.ListItem).Text)
        End If
    End Sub

End Class ' OrderByStep

End Namespace
