Namespace DesignerUI.DataGrid

    ''' <summary>
    ''' The pages grid of the page security step, whose columns are formattable text columns.
    ''' </summary>
    Friend Class FormattableDataGrid
        Inherits DesignerUI.SecurityWizardGrids.PagesGridControl
    End Class

    ''' <summary>
    ''' A text column that knows its position in its table style.
    ''' </summary>
    Friend Class DataGridFormattableTextBoxColumn
        Inherits System.Windows.Forms.DataGridTextBoxColumn

        Friend ReadOnly ColumnIndex As Integer

        Friend Sub New(ByVal columnIndex As Integer)
            Me.ColumnIndex = columnIndex
        End Sub

    End Class

End Namespace

Namespace DesignerUI

    Friend Class SecurityWizardGrids

        ''' <summary>
        ''' The pages grid of the role-based security wizard.
        ''' </summary>
        Friend Class PagesGridControl
            Inherits System.Windows.Forms.DataGrid
        End Class

    End Class

End Namespace
