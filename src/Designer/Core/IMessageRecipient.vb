Namespace Designer

    ''' <summary>What shows the messages of the documentation generator.</summary>
    Friend Interface IMessageRecipient
        Sub DisplayStatusMessage(ByVal message As String)
        Sub DisplayErrorMessage(ByVal message As String)
    End Interface

End Namespace
