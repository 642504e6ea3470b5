' Editor panel on TagBinderBase that fills an operator combo box with a fixed set of filter
' operators and can turn its consumers list into a one-column DataTable. CreateConsumerTable adds
' the column, then hands the table to AddConsumerTableRows, which adds one row per listed item.
Namespace DesignerUI

    Partial Class FilterEditor
        Inherits TagBinderBase

#Region "Fields"

        Friend IsBound As Boolean
        Friend FilterName As String
        Friend Definition2 As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition

#End Region

#Region " Constructors "

        ''' <summary>
        ''' InitializeComponent must run first, since the consumers list it creates is read when the
        ''' consumer table is built.
        ''' </summary>
        Friend Sub New()
            Me.InitializeComponent()
        End Sub

#End Region

#Region "Private properties"

        Private Property Definition() As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
            Get
                Return Definition2
            End Get
            Set(ByVal value As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition)
                Definition2 = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' The column is added before AddConsumerTableRows runs, so each row can set "Consumer
        ''' Name"; an empty list gives a table with no rows.
        ''' </summary>
        Private Function CreateConsumerTable() As DataTable
            Dim consumerTable As DataTable = New DataTable("Consumers")
            Dim column As DataColumn

            column = New DataColumn( _
                    "Consumer Name", GetType(System.String))
            consumerTable.Columns.Add(column)

            '
            '       add all the potentialConsumers and their options into the consumerTable
            '
            Me.AddConsumerTableRows(consumerTable)

            CreateConsumerTable = consumerTable

        End Function

        ''' <summary>
        ''' Shadows hides the base member rather than overriding it, so a call through a
        ''' TagBinderBase reference reaches the base version. Each pair is a display text and a
        ''' stored token: symbols for comparisons, upper-case words for text matches.
        ''' </summary>
        Protected Shadows Sub PopulateOperators(ByVal fieldName As String, ByVal operatorCombo As System.Windows.Forms.ComboBox)
            Dim operators As ArrayList = New ArrayList(50)
            operators.Add(New NamedValue("is equal to", "="))
            operators.Add(New NamedValue("is not equal to", "<>"))
            operators.Add(New NamedValue("is greater than", ">"))
            operators.Add(New NamedValue("is greater than or equal to", ">="))
            operators.Add(New NamedValue("is less than", "<"))
            operators.Add(New NamedValue("is less than or equal to", "<="))
            operators.Add(New NamedValue("contains", "CONTAINS"))
            operators.Add(New NamedValue("does not contain", "NOT_CONTAINS"))
            operators.Add(New NamedValue("starts with", "STARTS_WITH"))
            operators.Add(New NamedValue("does not start with", "NOT_STARTS_WITH"))
            operators.Add(New NamedValue("ends with", "ENDS_WITH"))
            operators.Add(New NamedValue("does not end with", "NOT_ENDS_WITH"))
            TagBinderBase.PopulateComboBox(fieldName, operators, operatorCombo, True, False, False)
        End Sub

        Private Sub OnEditorLoad(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        End Sub

        ''' <summary>One "Consumer Name" row for each consumer the editor lists.</summary>
        Private Sub AddConsumerTableRows(ByVal consumerTable As DataTable)
            For Each consumer As Object In Me.ConsumersListControl.Items
                Dim row As DataRow = consumerTable.NewRow()
                ' GetItemText gives the same text the list shows, which can differ from ToString
                ' when a display member is set.
                row("Consumer Name") = Me.ConsumersListControl.GetItemText(consumer)
                consumerTable.Rows.Add(row)
            Next
        End Sub

    End Class

End Namespace
