''' <summary>
''' Gathers the pieces of one column update: a name/value pair given to the constructor and returned
''' by GetUpdateColumnName and GetUpdateColumnValue, plus parallel lists of column names and values.
''' AddColumn appends to both lists together, so index i in each describes the same column and
''' GetColumnCount is the number of pairs. GetColumnPair builds a new two-element list, name first
''' then value. An index outside 0 to GetColumnCount - 1 makes ArrayList throw.
''' </summary>
Friend Class ColumnUpdateSet
    Friend Const ServerChoice As Integer = 0
    Friend Const DatabaseChoice As Integer = 1

    Friend UpdateColumnName As String
    Friend UpdateColumnValue As String
    Friend ColumnNames As System.Collections.ArrayList
    Friend ColumnValues As System.Collections.ArrayList

    Friend Sub New(ByVal whereColumnName As String, ByVal whereColumnValue As String)
        ColumnNames = New System.Collections.ArrayList
        ColumnValues = New System.Collections.ArrayList
        UpdateColumnName = whereColumnName
        UpdateColumnValue = whereColumnValue
    End Sub

    Friend Sub AddColumn(ByVal columnName As String, ByVal columnValue As String)
        ColumnNames.Add(columnName)
        ColumnValues.Add(columnValue)
    End Sub

    Friend Function GetColumnCount() As Integer
        Return ColumnNames.Count

    End Function

    Friend Function GetUpdateColumnName() As String
        Return UpdateColumnName
    End Function

    Friend Function GetUpdateColumnValue() As String
        Return UpdateColumnValue
    End Function

    Friend Function GetColumnPair(ByVal itemNumber As Integer) As ArrayList
        Dim item As ArrayList
        item = New ArrayList
        item.Add(ColumnNames.Item(itemNumber))
        item.Add(ColumnValues.Item(itemNumber))
        Return item
    End Function
End Class
