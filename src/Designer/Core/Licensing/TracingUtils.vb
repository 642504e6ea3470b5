Namespace Designer.Logging

    ''' <summary>
    ''' Trace of what the designer does (wizard steps, command-line actions), written to the
    ''' trace listeners of the program.
    ''' </summary>
    Friend NotInheritable Class TracingUtils

        Private Sub New()
        End Sub

        Friend Const Category As String = "GalvaVik Designer"

        Friend Shared Sub LogTracingMessage(ByVal message As String, ByVal isError As Boolean)
            If isError Then
                Trace.TraceError(message)
            Else
                Trace.WriteLine(message, Category)
            End If
        End Sub

    End Class

End Namespace
