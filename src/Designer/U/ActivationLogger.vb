Namespace Designer.U

    ''' <summary>
    ''' Records what the user did (help pages opened, activation choices) and the errors reported,
    ''' one line each, to the trace listeners. Nothing is sent anywhere.
    ''' </summary>
    Friend Class ActivationLogger

        Friend Const Category As String = "GalvaVik.Designer"

        ''' <summary>Records an entry; isError marks an error report.</summary>
        Friend Shared Sub V(ByVal entry As String, ByVal isError As Boolean)
            Dim line As String = DateTime.Now.ToString("s") & " " & If(isError, "Error: ", "") & entry
            If isError Then
                Trace.TraceError(line)
            Else
                Trace.WriteLine(line, Category)
            End If
        End Sub

        ''' <summary>Records a user action such as "Activate:Buy".</summary>
        Friend Shared Sub LogAction(ByVal action As String, ByVal isError As Boolean)
            V("Action " & action, isError)
        End Sub

    End Class

End Namespace
