''' <summary>
''' Values the designer keeps for the whole run under a key, shared by all its parts (including
''' code called across application domains). A key never set reads as Nothing.
''' </summary>
Friend NotInheritable Class ApplicationState

    Private Shared ReadOnly Values As Hashtable = Hashtable.Synchronized(New Hashtable(StringComparer.OrdinalIgnoreCase))

    Private Sub New()
    End Sub

    Friend Shared Property Item(ByVal key As String) As Object
        Get
            Return Values(key)
        End Get
        Set(ByVal value As Object)
            Values(key) = value
        End Set
    End Property

End Class
