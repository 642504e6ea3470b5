Namespace Designer

    ''' <summary>The MSDN-style help documenter, reporting its progress and failures to a message recipient.</summary>
    Friend Class DesignerMsdnDocumentor
        Inherits NDoc.Documenter.Msdn.MsdnDocumenter

        Friend Property MessageRecipient As DocumentationMessageRecipient

        ''' <summary>
        ''' On failure, the exception's message goes to the recipient as an error. Throw then
        ''' rethrows the same exception, so the final status message is sent only after a successful
        ''' build.
        ''' </summary>
        Public Overrides Sub Build(ByVal project As NDoc.Core.Project)
            Report("Building the help files.", False)
            Try
                MyBase.Build(project)
            Catch ex As Exception
                Report(ex.Message, True)
                Throw
            End Try
            Report("The help files are built.", False)
        End Sub

        Private Sub Report(ByVal message As String, ByVal isError As Boolean)
            ' Without a recipient, messages are dropped and Build behaves just like the base
            ' documenter.
            If MessageRecipient Is Nothing Then Return
            If isError Then
                MessageRecipient.DisplayErrorMessage(message)
            Else
                MessageRecipient.DisplayStatusMessage(message)
            End If
        End Sub

    End Class

End Namespace
