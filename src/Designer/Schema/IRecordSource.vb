' Declares the contract for a row source: row access, an initialization lifecycle and a connection
' check.
Namespace Designer.Schema
    Interface IRecordSource

        Function HasRows() As Boolean

        Function GetRows() As ArrayList

        Function GetTable() As DataTable

        Function IsEmpty() As Boolean

        Sub Initialize()

        Function IsInitialized() As Boolean

        Sub Uninitialize()

        ''' <summary>
        ''' The message is passed ByRef so the check can hand back text along with its result.
        ''' </summary>
        Function ConnectionOK(ByRef message As String) As Boolean

        Function GetServerProductName() As String

    End Interface
End Namespace
