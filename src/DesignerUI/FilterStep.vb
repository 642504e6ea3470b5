Option Strict Off
Option Explicit On

Namespace DesignerUI

    ''' <summary>
    ''' The table wizard's Filters step: one row per chosen column, with a box that puts a filter
    ''' above the table for the column and a box that lets the table be sorted on it. The choices
    ''' are kept in the dialog's FilterList and SortList, and written to the panel's record by
    ''' UpdateFilterInfo and UpdateSortInfo.
    ''' </summary>
    Public Class FilterStep
        Inherits PageBuilderBaseWizardStep

        ''' <summary>
        ''' Vertical step between rows: a row's boxes sit at y and its label at y + 4, starting at y
        ''' = 4, so the third row starts at 4 + 2 * 22 = 48.
        ''' </summary>
        Private Const RowHeight As Integer = 22

        ''' <summary>
        ''' The scrolling panel holding the rows; PopulateFieldPanel empties and refills it each
        ''' time the step is shown.
        ''' </summary>
        Private ReadOnly _rows As New Panel()
        ''' <summary>
        ''' True while PopulateFieldPanel sets the boxes' Checked state, so the CheckedChanged
        ''' handlers ignore those changes and do not add or remove list entries.
        ''' </summary>
        Private _populating As Boolean

        Public Sub New()
            MyBase.New()
            _rows.Dock = DockStyle.Fill
            _rows.AutoScroll = True
            _rows.Name = "pnlFieldRows"
            Controls.Add(_rows)
            ' BringToFront puts the panel at the front of the z-order, so it is docked after the
            ' step's other docked controls and fills only the space they leave.
            _rows.BringToFront()
        End Sub

        ''' <summary>
        ''' Rebuilding on every show keeps the rows in step with the dialog's current columns,
        ''' filter list and sort list.
        ''' </summary>
        Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
            MyBase.OnShowStep(e)
            PopulateFieldPanel()
            CurrentWizard.FinishEnabled = True
        End Sub

        ''' <summary>
        ''' Rebuilds the rows from the dialog's columns; each box shows whether the column is in
        ''' the filter (above the table) or sort list.
        ''' </summary>
        Public Sub PopulateFieldPanel()
            _populating = True
            Try
                ' Disposing a control removes it from the panel's Controls, so index 0 is always
                ' the next child and the loop stops once the panel is empty.
                While _rows.Controls.Count > 0
                    _rows.Controls(0).Dispose()
                End While
                Dim y As Integer = 4
                For Each colDef As Designer.AliasColumnDefinition In PageBuilderWizardDialog.Instance.ColumnDefs
                    Dim tableName As String = TableOf(colDef)
                    Dim fieldName As String = colDef.DisplayName

                    Dim filterBox As New CheckBox()
                    filterBox.Text = "Filter"
                    filterBox.Location = New System.Drawing.Point(4, y)
                    filterBox.Width = 60
                    ' Only an above-table filter ticks the box; a filter of another format for the
                    ' same column leaves it unticked.
                    filterBox.Checked = IndexOfFilter(tableName, fieldName) >= 0
                    ' Tag holds {table or alias, field}, the key both handlers use to find list
                    ' entries; the sort box shares this same array.
                    filterBox.Tag = New String() {tableName, fieldName}
                    AddHandler filterBox.CheckedChanged, AddressOf FilterBox_CheckedChanged

                    Dim sortBox As New CheckBox()
                    sortBox.Text = "Sort"
                    sortBox.Location = New System.Drawing.Point(68, y)
                    sortBox.Width = 56
                    ' A column whose type isSortable rejects gets a disabled box, which still
                    ' shows as ticked if SortList already holds the column.
                    sortBox.Enabled = Designer.AppWizardUtils.isSortable(colDef.Type)
                    sortBox.Checked = IndexOfSort(tableName, fieldName) >= 0
                    sortBox.Tag = filterBox.Tag
                    AddHandler sortBox.CheckedChanged, AddressOf SortBox_CheckedChanged

                    Dim label As New Label()
                    label.Text = tableName & "." & fieldName
                    label.Location = New System.Drawing.Point(128, y + 4)
                    label.AutoSize = True

                    _rows.Controls.Add(filterBox)
                    _rows.Controls.Add(sortBox)
                    _rows.Controls.Add(label)
                    y += RowHeight
                Next
            Finally
                _populating = False
            End Try
        End Sub

        ''' <summary>The columns filtered above the table.</summary>
        Public Function GetAboveTableFilteredColumnsList() As ArrayList
            ' The result keeps the FilterList order and skips filters with no format or a format
            ' other than AboveTable.
            Dim result As New ArrayList()
            For Each f As FilterObject In PageBuilderWizardDialog.Instance.FilterList
                If IsAboveTable(f) Then result.Add(f)
            Next
            Return result
        End Function

        ''' <summary>Gives the panel's record a filter above the table for every filtered column.</summary>
        Public Sub UpdateFilterInfo()
            For Each f As FilterObject In GetAboveTableFilteredColumnsList()
                ' With several tables or a named query, the filter goes on the query and the field
                ' is written as table.field (for example Orders.Total); otherwise it goes on the
                ' table itself.
                If UsesQuery() Then
                    PageBuilderWizardDialog.Instance.Record.CreateFilter(PageBuilderWizardDialog.Instance.QueryName, f.TableName & "." & f.FieldName, PageBuilder.FilterInfo.FilterFormatType.AboveTable)
                Else
                    PageBuilderWizardDialog.Instance.Record.CreateFilter(f.TableName, f.FieldName, PageBuilder.FilterInfo.FilterFormatType.AboveTable)
                End If
            Next
        End Sub

        ''' <summary>Makes the heading of every sorted column a sort link of the panel's record, and of every other column plain text.</summary>
        Public Sub UpdateSortInfo()
            ' Every column gets a field label, sorted or not, so a column missing from SortList
            ' still gets a plain heading.
            For Each colDef As Designer.AliasColumnDefinition In PageBuilderWizardDialog.Instance.ColumnDefs
                Dim sorted As Boolean = IndexOfSort(TableOf(colDef), colDef.DisplayName) >= 0
                If UsesQuery() Then
                    PageBuilderWizardDialog.Instance.Record.CreateFieldLabel(PageBuilderWizardDialog.Instance.QueryName, TableOf(colDef) & "." & colDef.DisplayName, sorted)
                Else
                    PageBuilderWizardDialog.Instance.Record.CreateFieldLabel(TableOf(colDef), colDef.DisplayName, sorted)
                End If
            Next
        End Sub

        Private Sub FilterBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            If _populating Then Return
            Dim names() As String = CType(CType(sender, CheckBox).Tag, String())
            ' Adds only when no above-table filter exists for the column and removes only one that
            ' does, so at most one such filter per column comes from these boxes.
            Dim index As Integer = IndexOfFilter(names(0), names(1))
            If CType(sender, CheckBox).Checked Then
                If index < 0 Then PageBuilderWizardDialog.Instance.AddFilter(New FilterObject(names(0), names(1), PageBuilder.FilterInfo.FilterFormatType.AboveTable))
            ElseIf index >= 0 Then
                PageBuilderWizardDialog.Instance.FilterList.RemoveAt(index)
            End If
        End Sub

        Private Sub SortBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            If _populating Then Return
            Dim names() As String = CType(CType(sender, CheckBox).Tag, String())
            ' A sort entry matches on table and field alone, so unticking removes the first entry
            ' for the column, whatever its other settings.
            Dim index As Integer = IndexOfSort(names(0), names(1))
            If CType(sender, CheckBox).Checked Then
                If index < 0 Then PageBuilderWizardDialog.Instance.AddSort(New SortObject(names(0), names(1), True))
            ElseIf index >= 0 Then
                PageBuilderWizardDialog.Instance.SortList.RemoveAt(index)
            End If
        End Sub

        ''' <summary>The alias the column is chosen under when several tables are used, else its table.</summary>
        Private Shared Function TableOf(ByVal colDef As Designer.AliasColumnDefinition) As String
            ' With two tables and a column chosen under alias O, the rows and lists use O; with
            ' one table, or an empty alias, the table's own name is used.
            If PageBuilderWizardDialog.Instance.MultipleTablesUsed() AndAlso colDef.AliasName <> "" Then Return colDef.AliasName
            Return colDef.TableDef.TableName
        End Function

        Private Shared Function UsesQuery() As Boolean
            ' The same test decides in UpdateFilterInfo and UpdateSortInfo whether entries go on
            ' the query or on the table.
            Return PageBuilderWizardDialog.Instance.MultipleTablesUsed() OrElse PageBuilderWizardDialog.Instance.QueryName <> ""
        End Function

        Private Shared Function IsAboveTable(ByVal f As FilterObject) As Boolean
            ' A filter without a format never counts as above the table.
            Return f.Format IsNot Nothing AndAlso f.Format.Equals(PageBuilder.FilterInfo.FilterFormatType.AboveTable)
        End Function

        ''' <summary>
        ''' Returns the first matching index, or -1; names compare without case, so "orders"."Total"
        ''' matches "ORDERS"."total".
        ''' </summary>
        Private Shared Function IndexOfFilter(ByVal tableName As String, ByVal fieldName As String) As Integer
            Dim list As ArrayList = PageBuilderWizardDialog.Instance.FilterList
            For i As Integer = 0 To list.Count - 1
                Dim f As FilterObject = CType(list(i), FilterObject)
                If IsAboveTable(f) AndAlso SameName(f.TableName, tableName) AndAlso SameName(f.FieldName, fieldName) Then Return i
            Next
            Return -1
        End Function

        Private Shared Function IndexOfSort(ByVal tableName As String, ByVal fieldName As String) As Integer
            Dim list As ArrayList = PageBuilderWizardDialog.Instance.SortList
            For i As Integer = 0 To list.Count - 1
                Dim s As SortObject = CType(list(i), SortObject)
                If SameName(s.TableName, tableName) AndAlso SameName(s.FieldName, fieldName) Then Return i
            Next
            Return -1
        End Function

        Private Shared Function SameName(ByVal a As String, ByVal b As String) As Boolean
            ' Ordinal and case-insensitive; two Nothing values count as equal, while Nothing and
            ' any string do not.
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

    End Class

End Namespace
