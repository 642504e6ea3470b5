' A tab page whose tree lists the columns of a page designer panel, with a text box filter and a
' drop-down list filter under each column. FieldsTree stores the panel and rebuilds the tree at
' once, and DesignerPanel returns that same stored panel. Each leaf's Tag carries the drag item
' that describes its filter.
Namespace DesignerUI
    Partial Friend Class ColumnFilterTabPage
        Inherits System.Windows.Forms.TabPage

        Friend WithEvents trFields As System.Windows.Forms.TreeView

        ''' <summary>
        ''' Set by FieldsTree and read back by DesignerPanel; while it is Nothing the tree stays
        ''' empty.
        ''' </summary>
        Friend _selectedField As PageDesignerPanel

        Friend Sub New()
            MyBase.New()

            Me.InitializeComponent()
        End Sub

        Friend ReadOnly Property DesignerPanel() As PageDesignerPanel
            Get
                Return Me._selectedField
            End Get
        End Property

        Friend Sub FieldsTree(ByVal panel As PageDesignerPanel)
            Me._selectedField = panel

            Me.FillListOfEdits()
        End Sub

        ''' <summary>
        ''' One node per column of the panel, with a text box filter and a drop-down list filter
        ''' below it; their tags are named after the column. Without a panel the tree stays empty.
        ''' </summary>
        Private Sub FillListOfEdits()
            ' EndUpdate sits in Finally, so drawing resumes even after the early Return or an
            ' exception.
            trFields.BeginUpdate()
            Try
                ' Clearing comes before the Nothing check, so switching to no panel still removes
                ' the old columns.
                trFields.Nodes.Clear()
                If _selectedField Is Nothing OrElse _selectedField.ControlItems Is Nothing Then Return
                For Each column As GalvaVik.Designer.InternalNamedTable In _selectedField.ControlItems
                    ' Both drag items of a column share this one ColumnInfo.
                    Dim table As New GalvaVik.Designer.ColumnInfo()
                    table.ColumnName = column.FieldName
                    table.DisplayName = column.DisplayName
                    table.[Alias] = column.TableAliasName

                    Dim columnNode As TreeNode = trFields.Nodes.Add(column.DisplayName)
                    For Each controlType As String In New String() {"TextBox", "DropDownList"}
                        Dim item As New ColumnFilterDragItem(column.DisplayName, controlType, column.FieldName, table, True)
                        ' For a column named Price the names are PriceFilter, PriceFilter2,
                        ' PriceFilterLabel and PriceFilterButton, the same for both control types.
                        item.FilterField = column.FieldName & "Filter"
                        item.SecondFilterName = column.FieldName & "Filter2"
                        item.LabelName = column.FieldName & "FilterLabel"
                        item.ButtonName = column.FieldName & "FilterButton"
                        Dim node As TreeNode = columnNode.Nodes.Add(controlType)
                        node.Tag = item
                    Next
                Next
            Finally
                trFields.EndUpdate()
            End Try
        End Sub

        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.trFields = New System.Windows.Forms.TreeView()
            Me.SuspendLayout()
            '
            'trFields
            '
            Me.trFields.Name = "trFields"
            Me.trFields.Location = New System.Drawing.Point(8, 8)
            Me.trFields.Size = New System.Drawing.Size(320, 96)
            Me.trFields.TabIndex = 0
            Me.Controls.Add(Me.trFields)
            '
            'ColumnFilterTabPage
            '
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 120)
            Me.Name = "ColumnFilterTabPage"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
