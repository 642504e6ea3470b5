' Event data for a collection change: a pending flag, an Add or Remove action, and the affected
' items.
Namespace DesignerUI
Friend Class CollectionChangeArgs
    Inherits EventArgs

    Friend IsPending As Boolean = False
    Friend Action2 As ChangeAction = ChangeAction.Add
    ''' <summary>
    ''' Starts empty with capacity 5; ChangedItems returns this same list, so callers fill it in
    ''' place.
    ''' </summary>
    Friend Items As New ArrayList(5)

    Friend Property Pending() As Boolean
        Get
            Return IsPending
        End Get
        Set(ByVal value As Boolean)
            IsPending = value
        End Set
    End Property

    Friend Property Action() As ChangeAction
        Get
            Return Action2
        End Get
        Set(ByVal value As ChangeAction)
            Action2 = value
        End Set
    End Property

    Friend ReadOnly Property ChangedItems() As ArrayList
        Get
            Return Items
        End Get
    End Property

    Public Enum ChangeAction As Integer
        Add = 0
        Remove = 1
    End Enum

End Class
End Namespace
