''' <summary>
''' Stores a code and a connection name set once by the constructor, plus an enabled flag that
''' starts False until SetEnabled changes it. The getters return the stored fields as they are.
''' Because the fields are Friend, other code in the assembly can also change them directly.
''' </summary>
Friend Class ConnectionInfo

#Region "Initialization"
    Friend Sub New(ByVal code As String, ByVal conName As String)

        CodeValue = code

        ConnectionNameValue = conName

    End Sub
#End Region

#Region "Properties"

    Friend Function GetCode() As String
        Return CodeValue
    End Function

    Friend Function GetConnectionName() As String
        Return ConnectionNameValue
    End Function


    Friend Function IsEnabled() As Boolean
        Return EnabledFlag
    End Function

    Friend Sub SetEnabled(ByVal flag As Boolean)
        EnabledFlag = flag
    End Sub

#End Region

#Region "Data Members"

    Friend CodeValue As String = Nothing
    Friend ConnectionNameValue As String = Nothing
    Friend EnabledFlag As Boolean = False

#End Region
End Class
