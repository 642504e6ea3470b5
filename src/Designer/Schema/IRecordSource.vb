Namespace Designer.Schema
    ''' <summary>
    ''' HasRows and IsEmpty are separate members, and this interface does not tie one to the other.
    ''' </summary>
    Interface IRecordSource

        Function HasRows() As Boolean

        Function GetRows() As ArrayList

        Function GetTable() As DataTable

        Function IsEmpty() As Boolean

    End Interface
End Namespace
