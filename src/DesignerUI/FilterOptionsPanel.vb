' A wizard step that lets the user choose, for each field row, whether the field can be filtered
' above the table, filtered above its column, or sorted. An enable check box switches the content
' panel and the row panel on or off together. Three "all" check boxes push their state into every
' FilterRowPanel through CheckAllRows and SetChecked. Each change made through these handlers sets
' _hasChanges. ApplyTableFilterButtons separately rebuilds a table control's list of filter
' buttons shown above the table, taken from a list of filter controls.
Imports GalvaVik.Designer

Namespace DesignerUI
Partial Friend Class FilterOptionsPanel

    Friend _columnStates As System.Collections.Hashtable
    Friend Const DefaultRowCount As Integer = 25
    Friend Const FieldRowPrefix As String = "FieldRow"
    Friend _isInitialized As Boolean
    Friend _currentIndex As Integer
    Friend _pageSize As Integer
    Friend _rowCount As Integer
    Friend _columnCount As Integer
    Friend _isDirty As Boolean

    Friend _columnFilters As Hashtable
    Friend _hasChanges As Boolean
    Friend _sortStates As Hashtable
    Friend _rowItems As Hashtable

    Friend Sub New()

        MyBase.New()

        _pageSize = 10
        _currentIndex = 0
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        _rowItems = New Hashtable()
        _columnFilters = New Hashtable()

        _columnStates = New Hashtable()

        _sortStates = New Hashtable()

        'Add any initialization after the InitializeComponent() call 
        InitializeUI()

        ' These handlers are attached only after InitializeUI runs. As a result, clearing the
        ' three "all" boxes there does not run CheckAllRows or set _hasChanges.
        AddHandler _enableStepCheckBox.CheckedChanged, AddressOf EnableStepCheckBox_CheckedChanged
        AddHandler _sortableAllCheckBox.CheckedChanged, AddressOf SortableAllCheckBox_CheckedChanged
        AddHandler _filterableAllTableCheckBox.CheckedChanged, AddressOf FilterableAllTableCheckBox_CheckedChanged
        AddHandler _filterableAllColumnCheckBox.CheckedChanged, AddressOf FilterableAllColumnCheckBox_CheckedChanged

    End Sub

    Friend Property RowItems() As Hashtable
        Get
            Return _rowItems
        End Get
        Set(ByVal Value As Hashtable)
            _rowItems = Value
        End Set
    End Property

    Friend Property ColumnFilters() As Hashtable
        Get
            Return _columnFilters
        End Get
        Set(ByVal Value As Hashtable)
            _columnFilters = Value
        End Set
    End Property

    Friend Property ColumnStates() As Hashtable
        Get
            Return _columnStates
        End Get
        Set(ByVal Value As Hashtable)
            _columnStates = Value
        End Set
    End Property

    ' Update AboveTableFilterButtonConsumers property of Table control which will list filters above table
    Friend Sub ApplyTableFilterButtons(ByVal tableControl As PanelControl, ByVal filterControlArray As ArrayList)
        Dim control As FilterControl
        ' The consumer list is emptied first, so each call rebuilds it from filterControlArray
        ' alone. An empty array leaves the list empty.
        tableControl.AbvTblFilterButtonConsumers = ""

        ' The typed loop variable makes For Each convert each element to FilterControl. An element
        ' that is not a FilterControl raises InvalidCastException.
        For Each control In filterControlArray
            ' Only controls whose format is AboveTable and whose style is TextBox or ListBox are
            ' added. The comparisons are case-sensitive, so a style of "DropDown" or "textbox" is
            ' skipped.
            If control.Format.ToString().Equals("AboveTable") = True Then
                If (control.FilterStyle.Equals("TextBox") OrElse control.FilterStyle.Equals("ListBox")) Then
                    PageDesignerHelpers.AddFilterButtonConsumer(tableControl, control.Name)
                End If
            End If

        Next
    End Sub

    Friend Sub PrepareLayout()
    End Sub

    Friend Sub RefreshLayout()
    End Sub

    ''' <summary>
    ''' A single field row. It stores the table-filter, column-filter and sort keys, and it owns the
    ''' three check boxes that SetChecked addresses by key.
    ''' </summary>
    Private Class FilterRowPanel
        Inherits Panel

        Friend _tableFilterKey As String
        Friend _columnFilterKey As String
        Friend _sortKey As String

        Friend Property filterableTextTable() As String
            Get
                Return _tableFilterKey
            End Get
            Set(ByVal Value As String)
                _tableFilterKey = Value
            End Set
        End Property

        Friend Property filterableTextColumn() As String
            Get
                Return _columnFilterKey
            End Get
            Set(ByVal Value As String)
                _columnFilterKey = Value
            End Set
        End Property

        Friend Property sortableText() As String
            Get
                Return _sortKey
            End Get
            Set(ByVal Value As String)
                _sortKey = Value
            End Set
        End Property

        Private WithEvents _filterLabel As Label

        Private WithEvents _filterableTableCheckBox As CheckBox

        Private WithEvents _filterableColumnCheckBox As CheckBox

        Private WithEvents _sortableCheckBox As CheckBox

        Friend _owner As FilterOptionsPanel

        Friend Const StandardHeight As Integer = 25
        Friend Const FilterableAboveTableKey As String = "FilterableAboveTable"
        Friend Const FilterableAboveColumnKey As String = "FilterableAboveColumn"
        Friend Const SortableKey As String = "Sortable"
        Friend Const CompactHeight As Integer = 15
        Friend Const TallHeight As Integer = 25
        Friend Const PanelWidth As Integer = 262
        Friend Const LeftMargin As Integer = 10
        Friend Const LabelHeight As Integer = 24
        Friend Const CheckBoxTop As Integer = 109
        Friend Const ControlWidth As Integer = 194
        Friend Const TopMargin As Integer = 10

        ''' <summary>
        ''' Maps one of the three key constants to a check box; any other key matches nothing. A
        ''' disabled box keeps its state, so an "all" box does not override rows where that option
        ''' is unavailable.
        ''' </summary>
        Friend Sub SetChecked(ByVal key As String, ByVal value As Boolean)
            Dim box As CheckBox = Nothing
            Select Case key
                Case FilterableAboveTableKey : box = _filterableTableCheckBox
                Case FilterableAboveColumnKey : box = _filterableColumnCheckBox
                Case SortableKey : box = _sortableCheckBox
            End Select
            If box IsNot Nothing AndAlso box.Enabled Then
                box.Checked = value
            End If
        End Sub

    End Class

    ''' <summary>
    ''' The step starts switched off: its content follows the enable check box, and the three
    ''' "all" boxes start cleared.
    ''' </summary>
    Private Sub InitializeUI()
        _sortableAllCheckBox.Checked = False
        _filterableAllTableCheckBox.Checked = False
        _filterableAllColumnCheckBox.Checked = False
        _contentPanel.Enabled = _enableStepCheckBox.Checked
        _fieldRowsPanel.Enabled = _enableStepCheckBox.Checked
        _isInitialized = True
    End Sub

    Private Sub EnableStepCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Disabling _fieldRowsPanel also makes the Enabled property of its child controls report
        ' false. With the step off, SetChecked therefore skips every box, and the "all" boxes
        ' change no rows.
        _contentPanel.Enabled = _enableStepCheckBox.Checked
        _fieldRowsPanel.Enabled = _enableStepCheckBox.Checked
        _hasChanges = True
    End Sub

    Private Sub SortableAllCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        CheckAllRows(FilterRowPanel.SortableKey, _sortableAllCheckBox.Checked)
    End Sub

    Private Sub FilterableAllTableCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        CheckAllRows(FilterRowPanel.FilterableAboveTableKey, _filterableAllTableCheckBox.Checked)
    End Sub

    Private Sub FilterableAllColumnCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        CheckAllRows(FilterRowPanel.FilterableAboveColumnKey, _filterableAllColumnCheckBox.Checked)
    End Sub

    ''' <summary>Sets the named check box (by its key) of every field row.</summary>
    Private Sub CheckAllRows(ByVal key As String, ByVal value As Boolean)
        ' Only direct children of _fieldRowsPanel that are FilterRowPanel are visited, and other
        ' controls are skipped. _hasChanges is set even when there are no rows.
        For Each row As Control In _fieldRowsPanel.Controls
            If TypeOf row Is FilterRowPanel Then
                CType(row, FilterRowPanel).SetChecked(key, value)
            End If
        Next
        _hasChanges = True
    End Sub

End Class
End Namespace
