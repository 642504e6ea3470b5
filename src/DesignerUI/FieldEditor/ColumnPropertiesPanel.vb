#Region " Imports "

Imports GalvaVik.Designer.Schema

#End Region

Namespace DesignerUI.FieldEditor

    Partial Friend Class ColumnPropertiesPanel

        Friend Action As Migration2.MigrationAction
        Friend Caption As String
        Friend Note As String = ""

        Friend Sub New(ByVal tableInfo As DesignerOptions, ByVal column As ColumnDefinition, _
                       ByVal columnInDatabase As ColumnDefinition, ByVal columnAction As Migration2.MigrationAction)
            InitializeComponent()
            ' LoadColumn runs after InitializeComponent, so the designer-created fields already
            ' exist when it is called.
            LoadColumn(tableInfo, column, columnInDatabase, columnAction)
        End Sub

        Friend Property Changes() As String
            Get
                Return Note
            End Get
            Set(ByVal Value As String)
                Note = Value
            End Set
        End Property

        Private Sub DisplayNameField_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DisplayNameField.TextChanged
            ' Edits to the display name, width and default value fields all go through this same
            ' shared ResetState call.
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
