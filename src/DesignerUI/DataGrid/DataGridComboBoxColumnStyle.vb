Namespace DesignerUI.DataGrid

    ''' <summary>
    ''' A data grid column whose cells are edited with a drop-down list: the list shows one column of
    ''' a table and the cell takes the value of another column of the chosen row.
    ''' </summary>
    Public Class DataGridComboBoxColumnStyle
        Inherits System.Windows.Forms.DataGridTextBoxColumn

        Private ReadOnly _comboBox As New System.Windows.Forms.ComboBox
        Private _editing As Boolean

        Public Sub New(ByVal table As DataTable, ByVal displayColumn As Integer, ByVal valueColumn As Integer)
            MyBase.New()
            _comboBox.DropDownStyle = ComboBoxStyle.DropDownList
            _comboBox.Visible = False
            ' The list lies on no form until a cell is edited: a binding context of its own lets it
            ' take its table (and the table it is given again) at once.
            _comboBox.BindingContext = New BindingContext()
            _comboBox.DataSource = table
            _comboBox.DisplayMember = table.Columns(displayColumn).ColumnName
            _comboBox.ValueMember = table.Columns(valueColumn).ColumnName
            AddHandler _comboBox.SelectionChangeCommitted, AddressOf ComboBox_SelectionChangeCommitted
        End Sub

        ' A choice in the list is an edit of the cell, as typing is: on the grid's new row it adds the row.
        Private Sub ComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs)
            If _editing Then ColumnStartedEditing(_comboBox)
        End Sub

        Public ReadOnly Property ComboBox() As System.Windows.Forms.ComboBox
            Get
                Return _comboBox
            End Get
        End Property

        ''' <summary>Puts the drop-down list over the cell, on the cell's value.</summary>
        Protected Overloads Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As Rectangle, ByVal [readOnly] As Boolean, ByVal displayText As String, ByVal cellIsVisible As Boolean)
            MyBase.Edit(source, rowNum, bounds, [readOnly], displayText, cellIsVisible)
            If [readOnly] OrElse Not cellIsVisible Then Return
            Me.TextBox.Visible = False
            _comboBox.Parent = Me.TextBox.Parent
            _comboBox.Bounds = bounds
            Dim value As Object = GetColumnValueAtRow(source, rowNum)
            If IsDBNull(value) OrElse IsNothing(value) Then
                _comboBox.SelectedIndex = -1
            Else
                _comboBox.SelectedValue = value
            End If
            _comboBox.Visible = True
            _comboBox.BringToFront()
            _comboBox.Focus()
            _editing = True
        End Sub

        ''' <summary>Writes the chosen row's value into the cell and hides the list.</summary>
        Protected Overrides Function Commit(ByVal dataSource As CurrencyManager, ByVal rowNum As Integer) As Boolean
            If _editing Then
                _editing = False
                _comboBox.Visible = False
                ' The value goes to the row itself: the text box only takes typed text as an edit.
                If Not IsNothing(_comboBox.SelectedValue) Then
                    Me.TextBox.Text = CStr(_comboBox.SelectedValue)
                    ' A choice on the grid's new-row line makes the row.
                    If rowNum >= dataSource.Count Then dataSource.AddNew()
                    SetColumnValueAtRow(dataSource, rowNum, _comboBox.SelectedValue)
                    Return True
                End If
            End If
            Return MyBase.Commit(dataSource, rowNum)
        End Function

    End Class

End Namespace
