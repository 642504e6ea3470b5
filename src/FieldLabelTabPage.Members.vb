Partial Class FieldLabelTabPage
    Partial Class FieldLabelDragItem
        Private m_label As String
        Private m_FieldName As String
        Private m_table As GalvaVik.Designer.ColumnInfo
        Private m_canDrop As Boolean

        ''' <summary>
        ''' Stores the four values as given, without checks: Nothing strings and a Nothing table are
        ''' kept, and canDrop is taken exactly as the caller passed it.
        ''' </summary>
        Friend Sub New(ByVal label As String, ByVal fieldName As String, ByVal table As GalvaVik.Designer.ColumnInfo, ByVal canDrop As Boolean)
            m_label = label
            m_FieldName = fieldName
            m_table = table
            m_canDrop = canDrop
        End Sub
    End Class
End Class
