Partial Class FieldLabelTabPage
    Partial Class FieldLabelDragItem
        Private m_label As String
        Private m_FieldName As String
        Private m_table As GalvaVik.Designer.ColumnInfo
        Private m_canDrop As Boolean
    End Class
End Class
