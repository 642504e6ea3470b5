Namespace DesignerUI
    Partial Class ButtonsTabPage
        Partial Class ButtonDragItem
            ''' <summary>
            ''' None of these fields has an initializer, so the strings start as Nothing and
            ''' _canDrop as False.
            ''' </summary>
            Private _tableName As String
            Private _tableCode As String
            Private _buttonSpec As PageDesignerPanel.ButtonInfo
            Private _canDrop As Boolean
            Private _buttonCode As String
        End Class
    End Class
End Namespace
