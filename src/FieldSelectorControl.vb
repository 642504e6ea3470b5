' User control that fills a field combo box with column names. Each Friend load method sets a wait
' cursor and suspends layout, builds options from the table chosen in the connection group,
' refills the combo, then restores the cursor. LoadConnections also adds other connections'
' tables. ReloadOnLoad decides whether columns are read from the database again first.
Partial Class FieldSelectorControl
    Inherits System.Windows.Forms.UserControl

#Region " Member Variables "
    ''' <summary>
    ''' Always item 0 of the combo, used as both text and value, so index 0 means no field is
    ''' chosen.
    ''' </summary>
    Friend Const NoFieldSelectedText As String = "<Please select a field>"
    ''' <summary>
    ''' Passed as the reload argument on every fill. It is True by default, so columns are read
    ''' again unless a caller turns it off.
    ''' </summary>
    Friend ReloadOnLoadFlag As Boolean = True

    ''' <summary>
    ''' Saved by TccfShowCursor for TccfHideCursor to restore. Calls must alternate, or a second
    ''' show would save the wait cursor itself.
    ''' </summary>
    Friend PreviousCursorField As System.Windows.Forms.Cursor

    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Friend Property ReloadOnLoad() As Boolean
        Get
            Return ReloadOnLoadFlag
        End Get
        Set(ByVal value As Boolean)
            ReloadOnLoadFlag = value
        End Set
    End Property

    Private Sub TccfShowCursor()
        PreviousCursorField = Me.Cursor
        Me.Cursor = Cursors.WaitCursor
        ' Paired with ResumeLayout in TccfHideCursor, so the combo is refilled without a layout
        ' pass per item.
        Me.SuspendLayout()
    End Sub
    Private Sub TccfHideCursor()
        Me.Cursor = PreviousCursorField
        Me.ResumeLayout()
    End Sub

    'populate items in combobox based on arraylist.
    Private Sub TccfPopulateComboBox(ByVal fieldList As ArrayList, ByVal fldControl As GalvaVik.Designer.DropDownTooltipComboBox, Optional ByVal excludeSystemField As Boolean = False)
        fldControl.Items.Clear()
        Dim newItem As New ListItem2(NoFieldSelectedText, NoFieldSelectedText, Nothing)
        Dim newItemIndex As Integer = fldControl.Items.Add(newItem)

        If fieldList.Count > 0 Then
            ' Sorts the caller's list in place, using the options' own comparison.
            fieldList.Sort()
            Dim field As GalvaVik.Designer.SelectOption
            For Each field In fieldList
                If Not excludeSystemField AndAlso GalvaVik.Designer.DesignerOptions.IsDisplayableField(field.Display) Then
                    ' The display text serves as both the text and the value of the item.
                    fldControl.Items.Add(New ListItem2(field.Display, field.Display, Nothing))
                End If
            Next
        End If
        ' Auto-selects a lone field. One displayable option leaves the placeholder plus that
        ' option, so index 1 is chosen. If that option is not displayable, only the placeholder
        ' remains and index 0 stays.
        If fieldList.Count = 1 AndAlso fldControl.Items.Count > 1 Then
            newItemIndex = 1
        End If
        fldControl.SelectedIndex = newItemIndex
    End Sub

    ''' <summary>
    ''' The fields of the table chosen in the connection group, one option per column name; reload
    ''' reads the columns from the database again first.
    ''' </summary>
    Private Function AllFields(ByVal reload As Boolean) As ArrayList
        If reload Then
            ' Calls the table group's selection-changed handler with False so that its Fields list
            ' is refreshed before it is read below.
            DatabaseGroupTableField.OnCmbTable_SelectedIndexChanged(False)
        End If
        Dim options As New ArrayList
        For Each fieldName As String In DatabaseGroupTableField.Fields
            options.Add(New GalvaVik.Designer.SelectOption(fieldName, fieldName))
        Next
        Return options
    End Function

    ''' <summary>
    ''' AllFields, then the columns of the tables tableFields gives for each connection (by
    ''' connection name: one table name or a list of them; without tableFields, every table of
    ''' the connection), shown as "Table.Column". A table whose columns cannot be read adds nothing.
    ''' </summary>
    Private Function allFieldsFromConnectionsAndTables(ByVal reload As Boolean, ByVal dbConnections() As BaseClasses.Configuration.DatabaseConnection, ByVal tableFields As Hashtable) As ArrayList
        Dim options As ArrayList = AllFields(reload)
        ' Without connections, only the current table's fields are offered.
        If dbConnections Is Nothing Then Return options

        For Each connection As BaseClasses.Configuration.DatabaseConnection In dbConnections
            Dim tables As Object
            If tableFields Is Nothing Then
                tables = GalvaVik.Designer.SchemaLookup.GetTableNames(connection)
            Else
                ' A connection missing from the map yields Nothing, which fits neither branch
                ' below and adds no tables.
                tables = tableFields(connection.ConnectionName)
            End If
            Dim tableNames As New ArrayList
            If TypeOf tables Is String Then
                tableNames.Add(tables)
            ElseIf TypeOf tables Is ICollection Then
                tableNames.AddRange(CType(tables, ICollection))
            End If

            ' Each entry must be a String. Any other element fails the cast in this loop.
            For Each tableName As String In tableNames
                Dim columns As GalvaVik.Designer.ColumnInfo() = GalvaVik.Designer.SchemaLookup.GetColumns(tableName, connection)
                If columns Is Nothing Then Continue For
                For Each column As GalvaVik.Designer.ColumnInfo In columns
                    ' For example, table Orders with column Id gives "Orders.Id".
                    options.Add(New GalvaVik.Designer.SelectOption(column.ColumnName, tableName & "." & column.ColumnName))
                Next
            Next
        Next
        Return options
    End Function

    Friend Sub ReloadFields()
        TccfShowCursor()
        TccfPopulateComboBox(AllFields(ReloadOnLoadFlag), FieldSelectorComboBoxField)
        TccfHideCursor()
    End Sub

    Friend Sub LoadConnections(ByVal dbConnections() As BaseClasses.Configuration.DatabaseConnection, ByVal tableFields As Hashtable)
        TccfShowCursor()
        TccfPopulateComboBox(allFieldsFromConnectionsAndTables(ReloadOnLoadFlag, dbConnections, tableFields), FieldSelectorComboBoxField)
        TccfHideCursor()
    End Sub

    Friend Sub SelectFieldItems(ByVal fieldName As ListItem2, _
                        ByVal labelText As ListItem2)
        TccfShowCursor()
        ' Fills the combo just as ReloadFields does.
        TccfPopulateComboBox(AllFields(ReloadOnLoadFlag), FieldSelectorComboBoxField)
        TccfHideCursor()
    End Sub

    Friend Sub SelectFieldItemsWithList(ByVal fieldName As ListItem2, _
                        ByVal labelText As ListItem2, ByVal sortByFields As ArrayList)
        TccfShowCursor()
        TccfPopulateComboBox(AllFields(ReloadOnLoadFlag), FieldSelectorComboBoxField)
        TccfHideCursor()
    End Sub

#End Region

End Class
