Namespace Designer.SchemaManagement

    ''' <summary>The status reports of the schema and page builders.</summary>
    Public Class StatusMessage

        ''' <summary>
        ''' Receives one status message, as a listener of MessageHub.StatusMessage (a
        ''' SectionHandler) does.
        ''' </summary>
        Public Delegate Sub ReportStatusCallBack(ByVal sender As Object, ByVal e As StatusMessageEventArgs)

    End Class

End Namespace
