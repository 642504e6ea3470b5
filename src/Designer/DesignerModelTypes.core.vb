Namespace Designer

    Partial Public Class PanelTemplate

        ''' <summary>A panel of one record: "Add One Record", "Edit One Record", "Show One Record".</summary>
        Public ReadOnly Property IsRecordPanel() As Boolean
            Get
                Return PanelType.EndsWith("One Record", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        ''' <summary>A panel of a table's records: "Show Multiple Records", "Edit Multiple Records".</summary>
        Public ReadOnly Property IsTablePanel() As Boolean
            Get
                Return IsTable
            End Get
        End Property

    End Class

End Namespace
