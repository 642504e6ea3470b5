Partial Class FieldPropertiesForm

    ''' <summary>Receives the status text a long schema read reports (see Schema.ApplicationDataCache.Reporter).</summary>
    Friend Delegate Sub StatusReporter(ByVal message As String)

End Class
