' Runs a dialog built on TagBinderBase that lists consumers. On load it initializes its controls,
' then builds a "Consumers" table whose rows LoadConsumers fills. A component definition is held
' in DefinitionValue behind a private property.
Namespace DesignerUI
Partial Friend Class ConsumerSearchDialog
    Inherits TagBinderBase

    Friend DefinitionValue As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Property Definition() As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
        Get
            Return DefinitionValue
        End Get
        Set(ByVal value As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition)
            DefinitionValue = value
        End Set
    End Property

    ''' <summary>
    ''' The table has a single String column, "Consumer Name", which must exist before LoadConsumers
    ''' adds rows.
    ''' </summary>
    Private Function CreateConsumersTable() As DataTable
        Dim table As DataTable = New DataTable("Consumers")
        table.Columns.Add(New DataColumn("Consumer Name", GetType(String)))
        LoadConsumers(table)
        Return table
    End Function

    ''' <summary>
    ''' Controls are initialized before the consumers table is built.
    ''' </summary>
    Private Sub ConsumerSearchDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeControls()
        CreateConsumersTable()
    End Sub
End Class
End Namespace
