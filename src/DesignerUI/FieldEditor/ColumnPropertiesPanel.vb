' Shows one column of a table for a schema migration and keeps a note on what the migration does
' to it. The constructor builds the designer controls and then has LoadColumn fill in the caption,
' the group title and the note, and decide whether the relink panel appears. Changes reads and
' replaces that note. Each edit in the name, width or default fields calls
' SchemaHelpers.ResetState.
#Region " Imports "

Imports GalvaVik.Designer.Schema

#End Region

Namespace DesignerUI.FieldEditor

    Partial Friend Class ColumnPropertiesPanel

        Friend Action As Migration2.MigrationAction
        Friend Caption As String
        Friend Note As String = ""

        Friend Sub New(ByVal tableInfo As GalvaVik.Designer.DesignerOptions, ByVal column As ColumnDefinition, _
                       ByVal columnInDatabase As ColumnDefinition, ByVal columnAction As Migration2.MigrationAction)
            InitializeComponent()
            ' InitializeComponent has to run first, because LoadColumn writes to designer controls
            ' that exist only after it.
            LoadColumn(tableInfo, column, columnInDatabase, columnAction)
        End Sub

        ''' <summary>
        ''' Shows the column (the database's one when the definition has none, as for a deleted
        ''' column) under its table; relinking is offered only when the database column carries
        ''' another name. The note tells what the migration does to the column.
        ''' </summary>
        Private Sub LoadColumn(ByVal tableInfo As GalvaVik.Designer.DesignerOptions, ByVal column As ColumnDefinition, _
                               ByVal columnInDatabase As ColumnDefinition, ByVal columnAction As Migration2.MigrationAction)
            ' At least one of the two definitions must be non-null, since the caption is read from
            ' whichever one is chosen here.
            Dim shown As ColumnDefinition = If(column, columnInDatabase)
            Action = columnAction
            Caption = shown.DisplayName
            DisplayNameField.Text = Caption
            ColumnGroup.Text = tableInfo.TableName & "." & Caption
            ' For example, with "CustName" defined and "CustomerName" in the database the panel
            ' shows; if either side is Nothing it stays hidden.
            RelinkPanelHost.Visible = column IsNot Nothing AndAlso columnInDatabase IsNot Nothing AndAlso _
                                      columnInDatabase.DisplayName <> column.DisplayName
            ' The enum's member name comes first, so a Delete of column "Price" gives "Delete:
            ' Price".
            Note = columnAction.ToString() & ": " & Caption
        End Sub

        Friend Property Changes() As String
            Get
                Return Note
            End Get
            Set(ByVal Value As String)
                Note = Value
            End Set
        End Property

        ''' <summary>
        ''' Each keystroke in these fields raises TextChanged, so ResetState runs once per edit and
        ''' not once per save.
        ''' </summary>
        Private Sub DisplayNameField_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DisplayNameField.TextChanged
            SchemaHelpers.ResetState()
        End Sub

        Private Sub MaximumWidthField_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MaximumWidthField.TextChanged
            SchemaHelpers.ResetState()
        End Sub

        Private Sub DefaultValueField_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DefaultValueField.TextChanged
            SchemaHelpers.ResetState()
        End Sub

    End Class

End Namespace
