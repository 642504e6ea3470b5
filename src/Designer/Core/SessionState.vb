Namespace Designer

    ''' <summary>
    ''' Values kept for the length of a designer session (the open application's directory,
    ''' name and namespace, the last pages and tree nodes shown, ...), by name. A value set to
    ''' Nothing is gone.
    ''' </summary>
    Friend NotInheritable Class SessionState
        Private Shared ReadOnly _items As New Hashtable(StringComparer.OrdinalIgnoreCase)

        Private Sub New()
        End Sub

        Friend Shared Property Item(ByVal key As String) As Object
            Get
                SyncLock _items
                    Return _items(key)
                End SyncLock
            End Get
            Set(ByVal value As Object)
                SyncLock _items
                    If value Is Nothing Then
                        _items.Remove(key)
                    Else
                        _items(key) = value
                    End If
                End SyncLock
            End Set
        End Property

        ''' <summary>
        ''' The value as text; "" when there is none.
        ''' </summary>
        Friend Shared Function ItemAsString(ByVal key As String) As String
            Dim value As Object = Item(key)
            If value Is Nothing Then Return ""
            Return value.ToString()
        End Function

        ''' <summary>
        ''' True only for a stored True (or text that reads as True); False when there is none.
        ''' </summary>
        Friend Shared Function ItemAsBoolean(ByVal key As String) As Boolean
            Dim value As Object = Item(key)
            If value Is Nothing Then Return False
            If TypeOf value Is Boolean Then Return CBool(value)
            Dim result As Boolean
            Return Boolean.TryParse(value.ToString(), result) AndAlso result
        End Function

        Friend Shared Sub Remove(ByVal key As String)
            Item(key) = Nothing
        End Sub
    End Class

End Namespace
