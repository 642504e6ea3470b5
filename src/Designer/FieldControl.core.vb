Namespace Designer

Partial Public Class FieldValueControl

    ''' <summary>
    ''' Fills the control for one column of gridObj's panel: the settings of fieldValueControlNew
    ''' first (when given; the Name set before is kept), then the column's field name and type, the panel's name and table, and
    ''' the next index among alreadyAddedFields, to which the field name is added. With
    ''' initDefaultAlignment a number column is aligned right and any other left.
    ''' </summary>
    Friend Sub CopyFrom(ByVal column As Schema.ColumnDefinition, ByVal gridObj As PanelControl, _
                        ByVal fieldValueControlNew As FieldValueControl, ByRef alreadyAddedFields As ArrayList, _
                        ByVal initDefaultAlignment As Boolean)
        Dim ownName As String = Me.Name
        CopyFrom(fieldValueControlNew)
        Me.Name = ownName
        Me.FieldName = column.FieldName
        Me.FieldColumnType = column.Type
        Me.ParentName = gridObj.Name
        Me.TableName = gridObj.TableName
        If alreadyAddedFields Is Nothing Then
            alreadyAddedFields = New ArrayList()
        End If
        Me.Index = alreadyAddedFields.Count
        alreadyAddedFields.Add(column.FieldName)
        If initDefaultAlignment Then
            If String.Equals(column.Type, "Number", StringComparison.OrdinalIgnoreCase) Then
                Me.DefaultAlignment = "Right"
            Else
                Me.DefaultAlignment = "Left"
            End If
        End If
    End Sub

End Class

End Namespace
