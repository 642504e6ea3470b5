Namespace DesignerUI
    Partial Friend Class ColumnFilterTabPage
        Inherits System.Windows.Forms.TabPage

        Friend WithEvents trFields As System.Windows.Forms.TreeView

        Friend _selectedField As PageDesignerPanel

        Friend Sub New()
            MyBase.New()

            Me.InitializeComponent()
        End Sub

        ''' <summary>
        ''' Returns _selectedField, which FieldsTree sets.
        ''' </summary>
        Friend ReadOnly Property DesignerPanel() As PageDesignerPanel
            Get
                Return Me._selectedField
            End Get
        End Property

        ''' <summary>
        ''' The panel is stored before FillListOfEdits runs, so reads of DesignerPanel during the
        ''' fill return the new panel.
        ''' </summary>
        Friend Sub FieldsTree(ByVal panel As PageDesignerPanel)
            Me._selectedField = panel

            Me.FillListOfEdits()
        End Sub
    End Class
End Namespace
