Namespace DesignerUI
    Partial Class PanelsTabPage
        Partial Class PanelDragItem
            ''' <summary>
            ''' State of one drag: the panel types of the drop target and the dropped panel as
            ''' strings, the names involved, panel info, a schema column and whether dropping is
            ''' allowed.
            ''' </summary>
            Private m_panelWhereToDropType As String
            Private m_panelBeingDroppedType As String
            Private m_tableName As String
            Private m_aspxFileName As String
            Private m_codeName As String
            Private m_htmlFormDisplayOptions As PageDesignerPanel.PanelInfo
            Private m_fKey As GalvaVik.Designer.Schema.ColumnInfo
            Private m_CanDrop As Boolean
        End Class
    End Class
End Namespace
